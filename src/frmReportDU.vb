''' <summary>
''' Collects the options for the unit-price listing run by modReports.CargarListado_Unitarios.
''' Unlike the chapter listings, it needs both a non-empty budget and an open price base. Its range
''' combos list codes queried from that base by CargarCapitulosUnitarios, not budget chapters.
''' GuardarOpciones stores the scope itself in tipo_seleccion, capitulo_inicial and capitulo_final
''' as 1-based positions in that list. Load must fill the combos before Show, and GuardarOpciones
''' must run before Close, because the listing reads only the saved values.
''' </summary>
Public Class frmReportDU

    Private Sub frmReportDU_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Hidden until the checks pass, as in the other listing dialogs.
            Me.Visible = False
            modKernel.UpdateDataSetPMT()
            ' The shared listing number is set before either check, so it changes even when the
            ' dialog then closes.
            numero_listado = 6

            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            ' The chapters of this listing are the unit-price chapters of the price base.
            If db_pmt Is Nothing Then
                ' This check must come before CargarCapitulosUnitarios, which queries db_pmt.cnn
                ' straight away.
                MessageBox.Show("No hay ninguna base de precios abierta.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            ' Reached only when both checks pass; FormClosed re-enables the environment on every
            ' close path, including the early ones.
            modTools.DesactivarEntorno()
            rbTipo.Checked = (tipo_listado = "TIPO")
            frmReports.CargarOpcion(cbCantidades, "con_cantidades")
            frmReports.CargarOpcion(cbPrecios, "con_precios")
            frmReports.CargarOpcion(cbImportes, "con_importes")
            ' The combos are filled after the other options; the query's ORDER BY codigo sets the
            ' combo order that GuardarOpciones turns into positions.
            CargarCapitulosUnitarios()
            frmReports.CargarCabeceras(cbCab1, cbCab2, cbCab3)
            frmReports.CargarPie(tbFecha, tbPag)
            frmReports.CargarLogo(cbLogotipo)
            Me.Show()
        Catch ex As Exception
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportDU.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportDU_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    Private Sub GuardarOpciones()
        tipo_listado = If(rbTipo.Checked, "TIPO", "REAL")
        frmReports.GuardarOpcion(cbCantidades, "con_cantidades")
        frmReports.GuardarOpcion(cbPrecios, "con_precios")
        frmReports.GuardarOpcion(cbImportes, "con_importes")
        ' CargarListado_Unitarios walks capitulo_inicial to capitulo_final of the base's
        ' unit-price chapters, so "all" is the whole list.
        If rbCapitulos.Checked Then
            tipo_seleccion = "INTERVALO"
            ' A combo index starts at 0 and a listing position at 1, so choosing the second and
            ' fifth codes stores 2 and 5.
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        Else
            tipo_seleccion = "TODO"
            capitulo_inicial = 1
            ' With no codes loaded, Items.Count is 0 and the stored range is 1 to 0.
            capitulo_final = cbHasta.Items.Count
        End If
        frmReports.GuardarCabeceras(cbCab1, cbCab2, cbCab3)
        frmReports.GuardarPie(tbFecha, tbPag)
        frmReports.GuardarLogo(cbLogotipo)
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' The listing reads the options back from pmt and the globals.
        GuardarOpciones()
        Me.Close()
        ' The form is closed before CargarListado_Unitarios runs, so FormClosed has re-enabled the
        ' environment first.
        modReports.CargarListado_Unitarios()
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        ' The scope and options are stored on the way back too.
        GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Nothing is saved, so the globals keep the range from the last save.
        Me.Close()
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

    Private Sub rbCapitulos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCapitulos.CheckedChanged
        cbDesde.Enabled = rbCapitulos.Checked
        cbHasta.Enabled = rbCapitulos.Checked
    End Sub

    ''' <summary>
    ''' Same chapter query and order as CargarListado_Unitarios, so a combo index is the position
    ''' the listing reads.
    ''' </summary>
    Private Sub CargarCapitulosUnitarios()
        ' The stored mask uses * and ?, and they are turned into the LIKE wildcards % and _; for
        ' example, a mask of 01* becomes 01%. A missing mask gives an empty string and selects the
        ' query below.
        Dim mascara As String = db_pmt.GetOtrosDatos("mascara_unitarios", "").Replace("*", "%").Replace("?", "_")
        Dim cmd As OleDb.OleDbCommand
        If mascara <> "" Then
            ' OleDb binds ? parameters by position, so the @mascara name is only a label.
            cmd = New OleDb.OleDbCommand("SELECT codigo FROM Conceptos WHERE codigo LIKE ? ORDER BY codigo", db_pmt.cnn)
            cmd.Parameters.AddWithValue("@mascara", mascara)
        Else
            ' Without a mask, every concept whose tipo contains U is listed.
            cmd = New OleDb.OleDbCommand("SELECT codigo FROM Conceptos WHERE [tipo] LIKE '%U%' ORDER BY codigo", db_pmt.cnn)
        End If
        Dim ds As New DataSet
        Dim da As New OleDb.OleDbDataAdapter(cmd)
        ' Fill opens db_pmt.cnn when it is closed and closes it again afterwards.
        da.Fill(ds, "CapitulosUnitarios")
        For Each fila As DataRow In ds.Tables("CapitulosUnitarios").Rows
            cbDesde.Items.Add(fila("codigo").ToString)
            cbHasta.Items.Add(fila("codigo").ToString)
        Next
        ' With no codes, nothing is selected and the range option is disabled, which leaves only
        ' the whole list.
        If cbDesde.Items.Count > 0 Then
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        Else
            rbCapitulos.Enabled = False
        End If
        ' Both combos start disabled, and rbCapitulos_CheckedChanged enables them when the range
        ' option is checked.
        cbDesde.Enabled = False
        cbHasta.Enabled = False
    End Sub
End Class
