' Works out the budget summary shown in the report form and keeps it in step with the user's
' choices. CargarCapitulos loads per-chapter real and tipo amounts, whole-budget totals and the
' totals of the grid's selected partidas into form fields. The radio buttons and the Desde/Hasta
' combos then choose which of these six base amounts ActualizarImportes uses, and
' ActualizarImportes cascades it through the general costs, discount, tax, extras and fees into
' the text boxes. Every handler returns early while isOpening is set. CargarCabeceras fills the
' header combos, and the placeholder text boxes call ColocarTextosNuevos on every edit.
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class frmReportRM
    Inherits System.Windows.Forms.Form

    'Datos generales del presupuesto

    'Datos seleccionados para el informe

    Sub ActualizarImportes()
        ' Every handler in this file checks the same isOpening flag before calling here, so
        ' nothing is computed or written to the text boxes while it is set.
        If isOpening Then Exit Sub

        ' Picks the base amount: real or tipo, crossed with all chapters, a chapter range or the
        ' grid selection. These six fields are filled by CargarCapitulos and the cbDesde/cbHasta
        ' handlers.
        If rbReal.Checked Then
            If rbTodos.Checked Then
                importeEjecucion = importeEjecucionTotalReal
            ElseIf rbCapitulos.Checked Then
                importeEjecucion = importeEjecucionCapitulosReal
            Else
                importeEjecucion = importeEjecucionSeleccionReal
            End If
        Else
            If rbTodos.Checked Then
                importeEjecucion = importeEjecucionTotalTipo
            ElseIf rbCapitulos.Checked Then
                importeEjecucion = importeEjecucionCapitulosTipo
            Else
                importeEjecucion = importeEjecucionSeleccionTipo
            End If
        End If
        ' Builds a format with decDC decimal places; for example, decDC = 2 gives "0.00", so
        ' 1234.5 shows as "1234.50".
        Dim fmt As String = "0." + StrDup(decDC, "0")
        tbImporteEjecucion.Text = Format(importeEjecucion, fmt)

        ' GG and BI are percentages of the base amount, each rounded on its own before summing.
        ' Example: base 1000, gg 13, bi 6 gives 130 and 60, so importeSuma is 1190.
        importeGG = RoundDec((gg * importeEjecucion) / 100, decDC)
        tbImporteGG.Text = Format(importeGG, fmt)
        importeBI = RoundDec((bi * importeEjecucion) / 100, decDC)
        tbImporteBI.Text = Format(importeBI, fmt)
        importeSuma = importeEjecucion + importeGG + importeBI

        ' baja is negated so the discount subtracts. With baja 10 on 1190 this gives -119, so
        ' importeDiferencia is 1071.
        importeBaja = RoundDec(((-1 * baja) * importeSuma) / 100, decDC)
        tbImporteBaja.Text = Format(importeBaja, fmt)
        importeDiferencia = importeSuma + importeBaja

        ' IC applies to the discounted amount: ic 21 on 1071 gives 224.91, so importeContrata is
        ' 1295.91 before extras.
        importeIC = RoundDec((ic * importeDiferencia) / 100, decDC)
        tbImporteIC.Text = Format(importeIC, fmt)
        importeContrata = importeDiferencia + importeIC

        ' Only the NPE/NDE totals are reset here; importeNP1, importeNP2, importeND1 and
        ' importeND2 keep their earlier values when their condition is not met. A "sobre PEM"
        ' percentage is taken on the base amount.
        importeNPE = 0
        importeNDE = 0
        If np1 <> 0 Then
            If cbANP1.Text = "sobre PEM" Then
                importeNP1 = RoundDec(np1 * importeEjecucion / 100, decDC)
                importeNPE += importeNP1
            End If
        End If
        If np2 <> 0 Then
            If cbANP2.Text = "sobre PEM" Then
                importeNP2 = RoundDec(np2 * importeEjecucion / 100, decDC)
                importeNPE += importeNP2
            End If
        End If
        tbImporteNPE.Text = Format(importeNPE, fmt)

        ' The nd values are treated as fixed amounts, not percentages; they are only rounded to
        ' decDC.
        If nd1 <> 0 Then
            If cbAND1.Text = "sobre PEM" Then
                importeND1 = RoundDec(nd1, decDC)
                importeNDE += importeND1
            End If
        End If
        If nd2 <> 0 Then
            If cbAND2.Text = "sobre PEM" Then
                importeND2 = RoundDec(nd2, decDC)
                importeNDE += importeND2
            End If
        End If
        tbImporteNDE.Text = Format(importeNDE, fmt)

        ' The PEM extras are added after IC, so IC is never charged on them.
        importeContrata += (importeNPE + importeNDE)
        tbImporteContrata.Text = Format(importeContrata, fmt)

        ' Each fee is a percentage of the base amount, and IH is a percentage of the three fees
        ' together. Example: base 1000 with hp 3, hdo 2, hdeo 1 gives 30 + 20 + 10 = 60; ih 21
        ' adds 12.6, so importeHonorarios is 72.6.
        importeHP = RoundDec((hp * importeEjecucion) / 100, decDC)
        tbImporteHP.Text = Format(importeHP, fmt)
        importeHDO = RoundDec((hdo * importeEjecucion) / 100, decDC)
        tbImporteHDO.Text = Format(importeHDO, fmt)
        importeHDEO = RoundDec((hdeo * importeEjecucion) / 100, decDC)
        tbImporteHDEO.Text = Format(importeHDEO, fmt)
        importeIH = RoundDec((ih * (importeHP + importeHDO + importeHDEO)) / 100, decDC)
        tbImporteIH.Text = Format(importeIH, fmt)
        importeHonorarios = importeHP + importeHDO + importeHDEO + importeIH

        importeTotal = importeContrata + importeHonorarios

        importeNPC = 0
        importeNDC = 0
        If np1 <> 0 Then
            If cbANP1.Text = "sobre PEC" Then
                importeNP1 = RoundDec(np1 * importeContrata / 100, decDC)
                importeNPC += importeNP1
            End If
        End If
        If np2 <> 0 Then
            If cbANP2.Text = "sobre PEC" Then
                importeNP2 = RoundDec(np2 * importeContrata / 100, decDC)
                importeNPC += importeNP2
            End If
        End If
        tbImporteNPC.Text = Format(importeNPC, fmt)
        If nd1 <> 0 Then
            If cbAND1.Text = "sobre PEC" Then
                importeND1 = RoundDec(nd1, decDC)
                importeNDC += importeND1
            End If
        End If
        If nd2 <> 0 Then
            If cbAND2.Text = "sobre PEC" Then
                importeND2 = RoundDec(nd2, decDC)
                importeNDC += importeND2
            End If
        End If
        tbImporteNDC.Text = Format(importeNDC, fmt)
        importeTotal += (importeNPC + importeNDC)
        tbImporteTotal.Text = Format(importeTotal, fmt)
    End Sub

    Private Sub cbPieDerecho_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbPieDerecho.KeyUp
        ' Only shows a notice. Nothing in the handler cancels the key or clears the combo's text.
        If e.Control And (e.KeyCode = Keys.C Or e.KeyCode = Keys.X Or e.KeyCode = Keys.V) Then
            MessageBox.Show("Para copiar o pegar utilice el botón derecho del ratón.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub cbPieIzquierdo_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbPieIzquierdo.KeyUp
        If e.Control And (e.KeyCode = Keys.C Or e.KeyCode = Keys.X Or e.KeyCode = Keys.V) Then
            MessageBox.Show("Para copiar o pegar utilice el botón derecho del ratón.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        Dim cadena As String
        ' Chr(13) + Chr(10) splits the tip into two lines. It is shown at a fixed offset on the
        ' form and hidden again by the MouseLeave handler below.
        cadena = "Si desea modificar los costes indirectos aplicados en la obra" + Chr(13) + Chr(10) + "diríjase a la 'Configuración del presupuesto' en el menú 'Archivo'."
        ToolTip1.Show(cadena, Me, 250, 100)
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        ToolTip1.Hide(Me)
    End Sub

    ''' <summary>
    ''' Each child of concept 0 is a chapter, and item i of both combos matches index i of both
    ''' amount arrays. The range sums rely on that alignment. Setting SelectedIndex to 0 below needs
    ''' at least one child row.
    ''' </summary>
    Private Sub CargarCapitulos()
        Dim d As clsDescomposicion, h As Long, c As clsConcepto
        d = pmt.Concepto(0).Descomposicion()
        Dim num_capitulos As Integer = d.numeroHijos()
        ReDim importe_tipo_capitulos(num_capitulos - 1)
        ReDim importe_real_capitulos(num_capitulos - 1)
        For i As Integer = 0 To num_capitulos - 1
            h = d.data_view(i).Item("hijo")
            c = pmt.Concepto(h)
            Dim cap As String = c.GetDataCodigo()
            cbDesde.Items.Add(cap)
            cbHasta.Items.Add(cap)
            importe_real_capitulos(i) = TDec(d.data_view(i).Item("imp_real").ToString)
            importe_tipo_capitulos(i) = TDec(d.data_view(i).Item("imp_tipo").ToString)
        Next
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        cbDesde.Enabled = False
        cbHasta.Enabled = False

        ' With a single chapter, a range can only equal the whole budget, so the range option is
        ' disabled.
        If cbDesde.Items.Count = 1 Then
            rbCapitulos.Enabled = False
        End If

        ' Selection is offered only when grid rows are selected and the grid path is the root "/"
        ' or ends at a concept with subchapters; in those cases it also becomes the checked
        ' option.
        If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then
            rbSeleccion.Enabled = False
        Else
            If ruta_grid1 = "/" Then
                rbSeleccion.Checked = True
            Else
                Dim fila As Long = GetLastNode(ruta_grid1)
                Dim c2 As clsConcepto = pmt.Concepto(fila)
                If c2.contieneSubcapitulos Then
                    rbSeleccion.Checked = True
                Else
                    rbSeleccion.Enabled = False
                End If
            End If
        End If

        importeEjecucionTotalReal = pmt.totalReal()
        importeEjecucionTotalTipo = pmt.totalTipo()

        Dim t As Decimal = 0
        Dim f As Decimal = 0

        ' The initial range covers every chapter, so the range sums start out equal to the sum of
        ' all chapter amounts.
        For i As Integer = cbDesde.SelectedIndex To cbHasta.SelectedIndex
            t += importe_real_capitulos(i)
        Next
        For i As Integer = cbDesde.SelectedIndex To cbHasta.SelectedIndex
            f += importe_tipo_capitulos(i)
        Next

        importeEjecucionCapitulosReal = t
        importeEjecucionCapitulosTipo = f

        If rbSeleccion.Enabled Then
            'Coger los datos de las partidas seleccionadas
            t = 0 : f = 0
            Dim p As clsPartida
            ' Clears the selection of the grid's last row in the grid itself. The loop also skips
            ' rows 0 and 1 and the last row. Rows whose idx is 0 or less contribute nothing; the
            ' others are read as partidas.
            frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.Rows.Count - 1).Selected = False
            For i As Integer = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                If frmGrid1.FlexGrid.Rows(i).Selected Then
                    h = frmGrid1.FlexGrid.GetData(i, "idx")
                    If h > 0 Then
                        p = pmt.Partida(h)
                        t += p.GetDataDecimal("imp_real")
                        f += p.GetDataDecimal("imp_tipo")
                    End If
                End If
            Next
            importeEjecucionSeleccionReal = t
            importeEjecucionSeleccionTipo = f
        End If
    End Sub

    ''' <summary>
    ''' Setting SelectedIndex can raise the combos' SelectedIndexChanged handlers, which recompute
    ''' the range sums before ActualizarImportes runs.
    ''' </summary>
    Private Sub rbTodos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTodos.Click
        If isOpening Then Exit Sub
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        cbDesde.Enabled = False
        cbHasta.Enabled = False

        ActualizarImportes()
    End Sub

    ''' <summary>
    ''' Resets to the full range and unlocks the combos, so the range sums again match all chapters
    ''' until the user narrows them.
    ''' </summary>
    Private Sub rbCapitulos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCapitulos.Click
        If isOpening Then Exit Sub
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        cbDesde.Enabled = True
        cbHasta.Enabled = True

        ActualizarImportes()
    End Sub

    Private Sub rbSeleccion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSeleccion.Click
        If isOpening Then Exit Sub
        ' Only the combo text is cleared. The stored range sums are left as they are because the
        ' selection amounts are used instead.
        cbDesde.Text = ""
        cbHasta.Text = ""
        cbDesde.Enabled = False
        cbHasta.Enabled = False

        ActualizarImportes()
    End Sub

    ''' <summary>
    ''' Real and tipo change only the branch chosen in ActualizarImportes; no sums are reloaded.
    ''' </summary>
    Private Sub rbReal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbReal.Click
        If isOpening Then Exit Sub
        ActualizarImportes()
    End Sub

    Private Sub rbTipo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTipo.Click
        If isOpening Then Exit Sub
        ActualizarImportes()
    End Sub

    Private Sub cbDesde_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDesde.SelectedIndexChanged
        ' Skips while either combo has no selection. If Desde comes after Hasta, the loops never
        ' run and both range sums become 0; for example, Desde 2 and Hasta 1 gives 0.
        If isOpening OrElse cbDesde.SelectedIndex < 0 OrElse cbHasta.SelectedIndex < 0 Then Exit Sub

        Dim t As Decimal = 0
        Dim f As Decimal = 0

        For i As Integer = cbDesde.SelectedIndex To cbHasta.SelectedIndex
            t += importe_real_capitulos(i)
        Next
        For i As Integer = cbDesde.SelectedIndex To cbHasta.SelectedIndex
            f += importe_tipo_capitulos(i)
        Next

        importeEjecucionCapitulosReal = t
        importeEjecucionCapitulosTipo = f

        ActualizarImportes()
    End Sub

    ''' <summary>
    ''' Same recomputation as cbDesde_SelectedIndexChanged, so a change in either end of the range
    ''' gives the same result.
    ''' </summary>
    Private Sub cbHasta_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbHasta.SelectedIndexChanged
        If isOpening OrElse cbDesde.SelectedIndex < 0 OrElse cbHasta.SelectedIndex < 0 Then Exit Sub

        Dim t As Decimal = 0
        Dim f As Decimal = 0

        For i As Integer = cbDesde.SelectedIndex To cbHasta.SelectedIndex
            t += importe_real_capitulos(i)
        Next
        For i As Integer = cbDesde.SelectedIndex To cbHasta.SelectedIndex
            f += importe_tipo_capitulos(i)
        Next

        importeEjecucionCapitulosReal = t
        importeEjecucionCapitulosTipo = f

        ActualizarImportes()

    End Sub

    ''' <summary>
    ''' Offers up to four saved header options for each of cbCab1 and cbCab2, read from the
    ''' "NORNEDOR"/"Variables" settings; empty values are not added.
    ''' </summary>
    Private Sub CargarCabeceras()
        Dim s As String = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
        If s <> "" Then
            cbCab1.Items.Add(s)
        End If
        s = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
        If s <> "" Then
            cbCab1.Items.Add(s)
        End If
        s = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
        If s <> "" Then
            cbCab1.Items.Add(s)
        End If
        s = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
        If s <> "" Then
            cbCab1.Items.Add(s)
        End If
        s = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
        If s <> "" Then
            cbCab2.Items.Add(s)
        End If
        s = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
        If s <> "" Then
            cbCab2.Items.Add(s)
        End If
        s = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
        If s <> "" Then
            cbCab2.Items.Add(s)
        End If
        s = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
        If s <> "" Then
            cbCab2.Items.Add(s)
        End If

        ' The stored header text is assigned as Text, so it may differ from every listed option.
        cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
        cbCab2.Text = pmt.GetOtrosDatos("cab2", "")

        ' cbCab3 always lists the budget title and shows the stored NombreCabecera instead when
        ' that value is not empty.
        cbCab3.Items.Add(pmt.titulo)
        If pmt.GetOtrosDatos("NombreCabecera", "") <> "" Then
            cbCab3.Text = pmt.GetOtrosDatos("NombreCabecera", "")
        Else
            cbCab3.Text = pmt.titulo
        End If
    End Sub

    ''' <summary>
    ''' Clears the box only when it still holds the placeholder, so typed values survive a return of
    ''' focus. The text colour is set to black either way.
    ''' </summary>
    Private Sub tbNuevoPorcentaje1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoPorcentaje1.GotFocus
        tbNuevoPorcentaje1.ForeColor = Color.Black
        If tbNuevoPorcentaje1.Text = "Nuevo porcentaje" Then
            tbNuevoPorcentaje1.Text = ""
        End If
    End Sub

    Private Sub tbNuevoDescuento1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoDescuento1.GotFocus
        tbNuevoDescuento1.ForeColor = Color.Black
        If tbNuevoDescuento1.Text = "Nuevo descuento" Then
            tbNuevoDescuento1.Text = ""
        End If
    End Sub

    Private Sub tbNuevoPorcentaje2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoPorcentaje2.GotFocus
        tbNuevoPorcentaje2.ForeColor = Color.Black
        If tbNuevoPorcentaje2.Text = "Nuevo porcentaje" Then
            tbNuevoPorcentaje2.Text = ""
        End If
    End Sub

    Private Sub tbNuevoDescuento2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoDescuento2.GotFocus
        tbNuevoDescuento2.ForeColor = Color.Black
        If tbNuevoDescuento2.Text = "Nuevo descuento" Then
            tbNuevoDescuento2.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' All four boxes call ColocarTextosNuevos on every text change, including when the GotFocus
    ''' handlers clear a placeholder.
    ''' </summary>
    Private Sub tbNuevoPorcentaje1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoPorcentaje1.TextChanged
        ColocarTextosNuevos()
    End Sub
    Private Sub tbNuevoDescuento1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoDescuento1.TextChanged
        ColocarTextosNuevos()
    End Sub
    Private Sub tbNuevoPorcentaje2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoPorcentaje2.TextChanged
        ColocarTextosNuevos()
    End Sub
    Private Sub tbNuevoDescuento2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoDescuento2.TextChanged
        ColocarTextosNuevos()
    End Sub
End Class
