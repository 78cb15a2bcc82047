' Shows the certification lines of one partida in a two-row-header FlexGrid, with the grid laid
' out beside the main window's grid (frmGrid1) and navigated through it. InicializarFormatoRejilla
' sets the fixed captions and number formats and then calls ConfigurarAnchoColumnas for widths.
' VistaCertificaciones later fills the concept-dependent header cells and one row per position.
' SubirNivel, VerAnterior and VerSiguiente commit any pending edit first, then hand control back
' to frmGrid1 or drive its row navigation.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGridC
    Inherits System.Windows.Forms.Form

    Friend WithEvents FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flpSubirNivel As System.Windows.Forms.FlowLayoutPanel

    ''' <summary>
    ''' The partida and its child concept are both loaded by VistaCertificaciones and kept for the
    ''' rest of the form.
    ''' </summary>
    Private partida_actual As clsPartida
    Private concepto_hijo As clsConcepto
    ''' <summary>
    ''' Set to True only while VistaCertificaciones is writing cells, and back to False once the
    ''' fill succeeds.
    ''' </summary>
    Private cargando_datos As Boolean

    ''' <summary>
    ''' Row r of the grid always holds position r-1: rows 0 and 1 are headers, so position 1 sits in
    ''' row 2. Stored lines go at their own position, and every gap gets a placeholder row with idx
    ''' 0. fila_final asks for placeholders up to position fila_final-1. The row count leaves one
    ''' blank row after the last numbered position.
    ''' </summary>
    Public Sub VistaCertificaciones(ByVal idPartida As Long, ByVal fila_final As Integer)
        Try
            Dim num_lineas As Integer
            Dim cadena As String
            Dim codigo_concepto As String
            Dim idx As Integer
            Dim DRV As DataRowView
            Dim col_idx As Integer
            Dim max As Integer
            Dim linea_certificada As clsLineasCertificacion
            Dim pos_ini As Integer
            Dim pos_fin As Integer
            Dim p As Integer
            Dim crg As CellRange
            Dim max_min, max_max, max_max_relleno As Integer

            partida_actual = pmt.Partida(idPartida)

            Dim idConcepto As Long = partida_actual.GetDataLong("hijo")
            concepto_hijo = pmt.Concepto(idConcepto)
            codigo_concepto = concepto_hijo.GetDataCodigo
            Me.Text = " Lineas de certificación de la partida " & codigo_concepto
            AñadirNodoGoto(idConcepto)

            ' Each header caption is written to a range spanning rows 0 and 1 of its column, which
            ' merging shows as a single cell.
            col_idx = FlexGrid.Cols("descripcion").Index
            crg = FlexGrid.GetCellRange(0, col_idx, 1, col_idx)
            crg.Data = "Texto descriptivo" & vbNewLine & concepto_hijo.GetDataUnidades & " " & concepto_hijo.GetDataTextoCorto

            col_idx = FlexGrid.Cols("parcial").Index
            crg = FlexGrid.GetCellRange(0, col_idx, 1, col_idx)
            crg.Data = "Cantidad Cert." & vbNewLine & Format(partida_actual.GetDataDecimal("cant_cert"), "N" & decDS)

            ' The flag is raised before any row is touched so the whole fill is covered.
            cargando_datos = True

            linea_certificada = partida_actual.LineasCertificacion

            FlexGrid.Rows.Count = 2
            num_lineas = linea_certificada.numeroLineas
            If num_lineas = 0 Then
                If rellenar_vacios Then
                    FlexGrid.Rows.Count = 3
                    ' Grows the grid one row at a time until the last row reaches the visible
                    ' bottom, to measure how many rows fit. For example, stopping at 21 rows gives
                    ' 19 after the subtraction, so max_min = 16 and placeholders run up to
                    ' position 16.
                    Do While FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom < FlexGrid.Height - 5
                        FlexGrid.Rows.Count = FlexGrid.Rows.Count + 1
                    Loop
                    FlexGrid.Rows.Count = FlexGrid.Rows.Count - 2
                    max_min = FlexGrid.Rows.Count - 3
                Else
                    FlexGrid.Rows.Count = 4
                End If

                ' With no lines, the grid starts with a single empty line at position 1, and
                ' numbering resumes from row 3.
                FlexGrid.SetData(2, "idx", 0)
                FlexGrid.SetData(2, "posicion", 1)
                idx = 3
            Else
                ' The highest position is read from the view's last row, so the view's order
                ' decides the grid size.
                max_max = CInt(linea_certificada.data_view(num_lineas - 1).Item("posicion"))
                If rellenar_vacios Then
                    FlexGrid.Rows.Count = 3
                    Do While FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom < FlexGrid.Height - 5
                        FlexGrid.Rows.Count = FlexGrid.Rows.Count + 1
                    Loop
                    FlexGrid.Rows.Count = FlexGrid.Rows.Count - 2
                    max_min = FlexGrid.Rows.Count - 3

                    ' The count covers whichever is largest: the visible area, the last stored
                    ' line, or fila_final.
                    FlexGrid.Rows.Count = Math.Max(max_min, Math.Max(max_max, fila_final - 1)) + 3
                Else
                    FlexGrid.Rows.Count = Math.Max(max_max, fila_final - 1) + 3
                End If

                idx = 2

                For max = 0 To num_lineas - 1
                    DRV = linea_certificada.data_view(max)
                    ' Fills the gap before this line. For example, with idx = 2 and posicion 3,
                    ' positions 1 and 2 go to rows 2 and 3, and the line itself goes to row 4.
                    pos_ini = idx - 1
                    pos_fin = CInt(DRV("posicion")) - 1
                    For p = pos_ini To pos_fin
                        FlexGrid.SetData(idx, "idx", 0)
                        FlexGrid.SetData(idx, "posicion", p)
                        idx += 1
                    Next
                    FlexGrid.SetData(idx, "idx", DRV("idx"))
                    FlexGrid.SetData(idx, "posicion", DRV("posicion"))
                    FlexGrid.SetData(idx, "descripcion", DRV("descripcion"))

                    cadena = DRV("ud").ToString
                    ' Zero measurements stay blank instead of showing 0.
                    If TDec(cadena) <> 0 Then
                        FlexGrid.SetData(idx, "ud", cadena)
                    End If

                    cadena = DRV("longitud").ToString
                    If TDec(cadena) <> 0 Then
                        FlexGrid.SetData(idx, "longitud", cadena)
                    End If

                    cadena = DRV("anchura").ToString
                    If TDec(cadena) <> 0 Then
                        FlexGrid.SetData(idx, "anchura", cadena)
                    End If

                    cadena = DRV("altura").ToString
                    If TDec(cadena) <> 0 Then
                        FlexGrid.SetData(idx, "altura", cadena)
                    End If

                    cadena = DRV("parcial").ToString
                    If TDec(cadena) <> 0 Then
                        FlexGrid.SetData(idx, "parcial", cadena)
                    End If

                    cadena = DRV("tipo").ToString
                    If cadena = "3" Then
                        Call CambiarEstiloFila(idx, "CustomStyle1")
                    End If

                    cadena = DRV("modificado").ToString
                    ' The modificado value only counts when num_cert is positive and the field is
                    ' non-empty. Otherwise -1 keeps both comparisons below false, assuming
                    ' num_cert is not negative.
                    If num_cert > 0 And cadena <> "" Then
                        max_max_relleno = CInt(cadena)
                    Else
                        max_max_relleno = -1
                    End If

                    cadena = DRV("tipo").ToString
                    If cadena = "3" Then
                        ' tipo 3 rows get CustomStyle3 when modificado is at least num_cert, and
                        ' CustomStyle1 otherwise. Other rows get CustomStyle2 only in the first
                        ' case.
                        If max_max_relleno >= num_cert Then
                            Call CambiarEstiloFila(idx, "CustomStyle3")
                        Else
                            Call CambiarEstiloFila(idx, "CustomStyle1")
                        End If
                    Else
                        If max_max_relleno >= num_cert Then
                            Call CambiarEstiloFila(idx, "CustomStyle2")
                        End If
                    End If

                    idx += 1
                Next

                ' Trailing placeholders continue from the last line up to position fila_final-1.
                ' The loop is empty when the lines already reach that far.
                pos_ini = idx - 1
                pos_fin = fila_final - 1

                For p = pos_ini To pos_fin
                    FlexGrid.SetData(idx, "idx", 0)
                    FlexGrid.SetData(idx, "posicion", p)
                    idx += 1
                Next
            End If

            ' Placeholders then continue to the measured max_min. In the no-line case, this starts
            ' at position 2 from row 3.
            If rellenar_vacios Then
                pos_ini = idx - 1
                pos_fin = max_min

                For p = pos_ini To pos_fin
                    FlexGrid.SetData(idx, "idx", 0)
                    FlexGrid.SetData(idx, "posicion", p)
                    idx += 1
                Next
            End If

            FlexGrid.Refresh()

            cargando_datos = False
        Catch ex As Exception
            ' Errors go to the log with the form and method names, and the rest of the fill is
            ' skipped.
            AddLogReload("frmGridC", "VistaCertificaciones", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Must run before VistaCertificaciones, which looks up columns by name and relies on the
    ''' merged two-row header set here. The ud, dimension and parcial columns take their decimal
    ''' places from decDN, decDD and decDS. parcial is read-only and drawn in maroon.
    ''' </summary>
    Public Sub InicializarFormatoRejilla()
        Try
            FlexGrid.Top = 0
            FlexGrid.Left = 0
            FlexGrid.Width = Me.Width - 5
            FlexGrid.Height = Me.Height

            FlexGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
            FlexGrid.Rows(0).AllowMerging = True

            FlexGrid.Styles.Editor.Border.Style = BorderStyleEnum.Inset
            FlexGrid.Cols(0).AllowMerging = True
            FlexGrid.Cols(0).Width = 20

            Dim col_idx As Integer
            Dim crg As CellRange

            ' Column 0's two header cells are merged into one blank caption.
            crg = FlexGrid.GetCellRange(0, 0, 1, 0)
            crg.Data = " "

            FlexGrid.Cols("posicion").AllowMerging = True
            FlexGrid.Cols("posicion").Width = 30
            col_idx = FlexGrid.Cols("posicion").Index
            crg = FlexGrid.GetCellRange(0, col_idx, 1, col_idx)
            crg.Data = "Id"

            FlexGrid.Cols("descripcion").AllowMerging = True

            FlexGrid.Cols("ud").AllowMerging = True
            FlexGrid.Cols("ud").Format = "N" & decDN
            col_idx = FlexGrid.Cols("ud").Index
            crg = FlexGrid.GetCellRange(0, col_idx, 1, col_idx)
            crg.Data = "Ud"

            FlexGrid.Cols("longitud").AllowMerging = True
            FlexGrid.Cols("longitud").Format = "N" & decDD
            col_idx = FlexGrid.Cols("longitud").Index
            crg = FlexGrid.GetCellRange(0, col_idx, 1, col_idx)
            crg.Data = "Longitud"

            FlexGrid.Cols("anchura").AllowMerging = True
            FlexGrid.Cols("anchura").Format = "N" & decDD
            col_idx = FlexGrid.Cols("anchura").Index
            crg = FlexGrid.GetCellRange(0, col_idx, 1, col_idx)
            crg.Data = "Anchura"

            FlexGrid.Cols("altura").AllowMerging = True
            FlexGrid.Cols("altura").Format = "N" & decDD
            col_idx = FlexGrid.Cols("altura").Index
            crg = FlexGrid.GetCellRange(0, col_idx, 1, col_idx)
            crg.Data = "Altura"

            FlexGrid.Cols("parcial").AllowMerging = True
            FlexGrid.Cols("parcial").AllowEditing = False
            FlexGrid.Cols("parcial").Format = "N" & decDS
            FlexGrid.Cols("parcial").Style.ForeColor = Color.Maroon

            ConfigurarAnchoColumnas()
        Catch ex As Exception
            AddLogReload("frmGridC", "InicializarFormatoRejilla", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the narrow set of widths when the form is less than half the width of frmMain, and the
    ''' wide set otherwise. Each width comes from a stored setting whose key ends in 2 for the
    ''' narrow layout. The default string shown is used when no setting exists and is converted by
    ''' TInt.
    ''' </summary>
    Public Sub ConfigurarAnchoColumnas()
        Try
            If Me.Width < frmMain.Width / 2 Then
                FlexGrid.Cols("descripcion").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CC2", "154"))
                FlexGrid.Cols("ud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CU2", "35"))
                FlexGrid.Cols("longitud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CL2", "50"))
                FlexGrid.Cols("anchura").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CA2", "50"))
                FlexGrid.Cols("altura").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CR2", "50"))
                FlexGrid.Cols("parcial").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CT2", "82"))
            Else
                FlexGrid.Cols("descripcion").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CC", "300"))
                FlexGrid.Cols("ud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CU", "55"))
                FlexGrid.Cols("longitud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CL", "80"))
                FlexGrid.Cols("anchura").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CA", "80"))
                FlexGrid.Cols("altura").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CR", "80"))
                FlexGrid.Cols("parcial").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_CT", "90"))
            End If
            ' The panel holding the up-level button is placed so it overlaps the last 30 pixels of
            ' the descripcion column, and so it follows that column's width.
            flpSubirNivel.Left = FlexGrid.Cols("descripcion").Left + FlexGrid.Cols("descripcion").WidthDisplay - 30
            ' Changing the height and restoring it fires the form's resize handling without
            ' leaving any net change in size.
            Me.Height += 1
            Me.Height -= 1
        Catch ex As Exception
            AddLogReload("frmGridC", "ConfigurarAnchoColumnas", ex.Message)
        End Try
    End Sub

    Private Sub btSubir_Click(sender As System.Object, e As System.EventArgs) Handles btSubir.Click
        SubirNivel()
    End Sub

    ''' <summary>
    ''' The grid's pending edit is committed before anything closes. The form is restored from
    ''' maximized before closing. frmGrid2 and frmGridM are closed only if open, then focus returns
    ''' to frmGrid1 with its rows deselected.
    ''' </summary>
    Public Sub SubirNivel()
        FlexGrid.FinishEditing()

        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        End If

        If isOpen("frmGrid2") Then frmGrid2.Close()
        If isOpen("frmGridM") Then frmGridM.Close()
        Me.Close()
        frmGrid1.DeseleccionarFilas()
        frmGrid1.Focus()
        frmAA.ActualizarAdjuntos("")
    End Sub

    ''' <summary>
    ''' frmGrid1 is given a selected row (its current one, if none is selected) and its codigo
    ''' column before its previous-partida method runs. Focus then comes back to this grid.
    ''' </summary>
    Public Sub VerAnterior()
        FlexGrid.FinishEditing()
        If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then
            frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.Row).Selected = True
        End If
        frmGrid1.FlexGrid.Col = frmGrid1.FlexGrid.Cols("codigo").Index
        frmGrid1.VerAnteriorPartida()
        FlexGrid.Focus()
    End Sub

    ''' <summary>
    ''' Mirrors VerAnterior but calls frmGrid1's next-partida method, with the same selection and
    ''' column setup first.
    ''' </summary>
    Public Sub VerSiguiente()
        FlexGrid.FinishEditing()
        If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then
            frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.Row).Selected = True
        End If
        frmGrid1.FlexGrid.Col = frmGrid1.FlexGrid.Cols("codigo").Index
        frmGrid1.VerSiguientePartida()
        FlexGrid.Focus()
    End Sub
End Class
