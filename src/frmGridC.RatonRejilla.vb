' Handles mouse selection on the certification-lines grid and the actions of its context menu.
' MouseDown decides what a click means: a click on the header rows, a row-header selection
' extended with Shift or Ctrl, or a right-click that sets up the context menu. MouseMove extends
' the row selection while seleccionando_filas is set, and MouseUp clears that flag. Data rows
' start at index 2, and the last grid row acts as an entry row. Clicking its header calls
' AñadirRegistro, and selection, deletion and sums leave it out. Insert and delete update the
' stored positions and then renumber the "posicion" column so that grid row r shows r-1.
Imports BrateTo.modVarTypes
Imports BrateTo.modTools

Partial Public Class frmGridC
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuOpcionesRejillaTipo3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaTipo0 As System.Windows.Forms.ToolStripMenuItem

#Region "Variables privadas"
    ''' <summary>
    ''' fila_sel is the row the drag selection last reached, and fila_add is the row under the
    ''' cursor during MouseMove. MouseDown sets fila_sel and MouseMove moves it along.
    ''' </summary>
    Private fila_sel, fila_add As Integer
#End Region

#Region "FlexGrid"
    Private Sub FlexGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseDown
        Try
            Dim i As Integer
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                ' Without Ctrl the old selection is cleared first. With Ctrl, the clicks below
                ' toggle rows into the selection that is already there.
                If Not My.Computer.Keyboard.CtrlKeyDown Then
                    Call DeseleccionarFilas() : Call DeseleccionarColumnas()
                End If
                ' Rows 0 and 1 are headers. A click left of "idx" selects everything, and the
                ' method exits before any row-selection logic runs.
                If e.Y < FlexGrid.Rows(2).Top Then
                    click_out = True
                    If e.X < FlexGrid.Cols.Item("idx").Left Then Call SeleccionarTodo()
                    Exit Sub
                ElseIf e.Y > FlexGrid.Rows(FlexGrid.BottomRow).Bottom Then
                    click_out = True
                ElseIf e.X < FlexGrid.Cols.Item("descripcion").Left Then
                    seleccionando_filas = True : fila_sel = FlexGrid.Row
                    ' Shift marks every row in the grid's Selection range, then moves fila_sel to
                    ' the end opposite the clicked row. For example, with range 5..9 and row 5
                    ' clicked, rows 5 to 9 are selected and fila_sel becomes 9.
                    If My.Computer.Keyboard.ShiftKeyDown Then
                        Dim top, bottom, x As Integer
                        top = FlexGrid.Selection.TopRow
                        bottom = FlexGrid.Selection.BottomRow
                        For x = top To bottom
                            FlexGrid.Rows(x).Selected = True
                        Next
                        If fila_sel = top Then fila_sel = bottom Else fila_sel = top
                    Else
                        If My.Computer.Keyboard.CtrlKeyDown Then
                            Dim row As C1.Win.C1FlexGrid.Row : row = FlexGrid.Rows(fila_sel)
                            row.Selected = Not row.Selected
                        Else
                            ' A click on the entry row's header adds a new record instead of
                            ' selecting that row.
                            If fila_sel = FlexGrid.Rows.Count - 1 Then AñadirRegistro() Else FlexGrid.Rows(fila_sel).Selected = True
                        End If
                    End If

                Else
                    ' Inside the data columns a row is toggled, and a drag started, only while
                    ' Ctrl is held.
                    If My.Computer.Keyboard.CtrlKeyDown Then
                        seleccionando_filas = True : fila_sel = FlexGrid.Row
                        FlexGrid.Rows(fila_sel).Selected = Not FlexGrid.Rows(fila_sel).Selected
                    End If
                End If

            ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                ' Right-clicks on the header rows do nothing.
                If e.Y < FlexGrid.Rows(2).Top Then Exit Sub

                Dim celda As Rectangle : celda = FlexGrid.GetCellRect(FlexGrid.Row, FlexGrid.Col)
                Dim alto_fila As Integer : alto_fila = celda.Height
                ' Estimates the row under the cursor by assuming every row has the current cell's
                ' height. With Rows(2).Top=40, height 20, e.Y=95 and TopRow=2, the result is
                ' 55\20+2 = 4. The estimate only guards the assignment from MouseRow below.
                Dim fila As Integer : fila = (e.Y - FlexGrid.Rows(2).Top) \ alto_fila + FlexGrid.TopRow
                If fila < FlexGrid.Rows.Count Then
                    FlexGrid.Row = FlexGrid.MouseRow
                End If

                ' Between "descripcion" and "parcial", the loop steps right from "descripcion"
                ' until a column's right edge passes the click, and that column becomes current.
                If e.X > FlexGrid.Cols.Item("descripcion").Left And _
                   e.X < FlexGrid.Cols.Item("parcial").Right Then
                    Dim col As Integer : col = FlexGrid.Cols.Item("descripcion").Index
                    While e.X > FlexGrid.Cols(col).Right
                        col = col + 1
                    End While
                    FlexGrid.Col = col
                End If

                ' If the clicked row was not already selected, the selection is cleared so the
                ' menu acts on that row alone. Otherwise the multi-selection is kept and only the
                ' entry row is dropped from it.
                If Not FlexGrid.Rows.Item(FlexGrid.Row).Selected Then DeseleccionarFilas() Else FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False

                If e.X < FlexGrid.Cols.Item("descripcion").Left Then FlexGrid.Rows(FlexGrid.Row).Selected = True
                ' With nothing selected, the current row is selected, unless it is the entry row.
                If FlexGrid.Rows.Selected.Count = 0 Then
                    If FlexGrid.Row <> FlexGrid.Rows.Count - 1 Then FlexGrid.Rows(FlexGrid.Row).Selected = True
                End If

                ' The line-type options are enabled only for a single selected row and a nonzero
                ' id_linea_actual. Their check marks show whether the line's "tipo" is
                ' ETipoLinea.Formula (Tipo3 checked) or anything else (Tipo0 checked).
                If FlexGrid.Rows.Selected.Count > 1 Or id_linea_actual = 0 Then
                    mnuOpcionesRejillaTipo0.Enabled = False
                    mnuOpcionesRejillaTipo3.Enabled = False
                Else
                    mnuOpcionesRejillaTipo0.Enabled = True
                    mnuOpcionesRejillaTipo3.Enabled = True

                    Dim linea_actual As clsLineaC : linea_actual = pmt.LineaC(id_linea_actual)
                    If linea_actual.GetDataInteger("tipo") = ETipoLinea.Formula Then
                        mnuOpcionesRejillaTipo0.CheckState = CheckState.Unchecked
                        mnuOpcionesRejillaTipo3.CheckState = CheckState.Checked
                    Else
                        mnuOpcionesRejillaTipo0.CheckState = CheckState.Checked
                        mnuOpcionesRejillaTipo3.CheckState = CheckState.Unchecked
                    End If
                End If
            End If
        Catch ex As Exception
            Call AddLogReload("frmGridC", "FlexGrid_MouseDown", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' While dragging, each move onto a new row either selects that row or, if it is already
    ''' selected, deselects the row just left. With anchor 5, dragging to 6 selects 6, and moving
    ''' back to 5 deselects 6. Afterwards every row inside the grid's Selection range is marked
    ''' selected too.
    ''' </summary>
    Private Sub FlexGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseMove
        Try
            If seleccionando_filas Then
                fila_add = FlexGrid.MouseRow
                ' MouseRow is -1 when the cursor is not over a cell.
                If fila_add = -1 Then Exit Sub
                If fila_add <> fila_sel Then
                    If FlexGrid.Rows.Item(fila_add).Selected Then
                        FlexGrid.Rows(fila_sel).Selected = False
                    Else
                        FlexGrid.Rows(fila_add).Selected = True
                    End If
                    fila_sel = fila_add
                End If

                Dim i As Integer
                For i = 0 To FlexGrid.Rows.Count - 1
                    If FlexGrid.Selection.ContainsRow(i) Then FlexGrid.Rows(i).Selected = True
                Next

            End If
        Catch ex As Exception
            Call AddLogReload("frmGridC", "FlexGrid_MouseMove", ex.Message)
        End Try
    End Sub
    Private Sub FlexGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseUp
        Try
            seleccionando_filas = False
            ' Focuses this form when the main window's active MDI child, compared by name, is some
            ' other form.
            If frmMain.ActiveMdiChild.Name <> "frmGridC" Then Me.Focus()
        Catch ex As Exception
            Call AddLogReload("frmGridC", "FlexGrid_MouseUp", ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.RowColChange
        Try
            ' The row_actual test uses the value stored before this change, so changes that start
            ' from a header row are ignored.
            If cargando_datos Or insertando_fila_vacia Then Exit Sub
            If row_actual < 2 Then Exit Sub
            ' Columns up to and including "posicion" cannot be entered, so the cursor is sent back
            ' to the previous column.
            If FlexGrid.Col <= FlexGrid.Cols.Item("posicion").Index Then FlexGrid.Col = col_actual
            If row_actual <> FlexGrid.Row Then row_actual = FlexGrid.Row
            col_actual = FlexGrid.Col

            If row_actual > 1 And FlexGrid.Rows.Count > 2 Then
                ' Caches the line id and the displayed text of the new cell. id_linea_actual
                ' becomes -1 when there are no data rows.
                id_linea_actual = CLng(FlexGrid.GetData(row_actual, "idx"))
                texto_anterior = FlexGrid.GetDataDisplay(row_actual, col_actual)
            Else
                id_linea_actual = -1
            End If
            tmrEditOpen.Enabled = True

        Catch ex As Exception
            Call AddLogReload("frmGridC", "FlexGrid_RowColChange", ex.Message)
        End Try
    End Sub
    Private Sub FlexGrid_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.StartEdit
        Try
            ' While a cell editor is open, the main menu's Cut, Copy and Paste are disabled.
            editando_celda = True : frmMain.mnuEditCut.Enabled = False : frmMain.mnuEditCopy.Enabled = False : frmMain.mnuEditPaste.Enabled = False
        Catch ex As Exception
            Call AddLogReload("frmGridC", "FlexGrid_StartEdit", ex.Message)
        End Try
    End Sub

#End Region

#Region "Métodos públicos"

    ''' <summary>
    ''' Opens the editor on the current editable cell, filled with the text from the row above.
    ''' posicion 0 takes the text from row Count-2, which is the last row before the entry row.
    ''' posicion 1 is the first line, so it gets empty text.
    ''' </summary>
    Public Sub CogerTextoSuperior()
        Dim row, posicion As Integer, texto As String
        If Not FlexGrid.Cols.Item(FlexGrid.Col).AllowEditing Then Exit Sub

        posicion = CInt(FlexGrid.GetData(FlexGrid.Row, "posicion"))
        If posicion = 0 Then
            row = FlexGrid.Rows.Count - 2
            texto = FlexGrid.GetDataDisplay(row, FlexGrid.Col)
        ElseIf posicion > 1 Then
            texto = FlexGrid.GetDataDisplay(FlexGrid.Row - 1, FlexGrid.Col)
        Else
            texto = ""
        End If
        FlexGrid.StartEditing() : FlexGrid.Editor.Text = texto
    End Sub
    ''' <summary>
    ''' Saves pending line changes and registers a change before the stored positions from
    ''' row_insertar-1 onward are incremented. It then clears the cached dataset and adds the row.
    ''' Inserting at grid row 4 shifts positions from 3 upward, and rows 4 onward are renumbered 3,
    ''' 4, and so on.
    ''' </summary>
    Public Sub InsertarRegistro()
        Dim i, row_insertar As Integer
        row_insertar = FlexGrid.Row : Call DeseleccionarFilas() : pmt.UpdateDataSet("LineasCertificacion") : Call NuevoCambio("frmGridC")
        partida_actual.LineasCertificacion.IncrementarPosiciones(row_insertar - 1) : pmt.ClearDataSet("LineasCertificacion")
        Call AñadirRegistro()
        For i = row_insertar To FlexGrid.Rows.Count - 2
            FlexGrid.SetData(i, "posicion", i - 1)
        Next
        FlexGrid.Refresh()
    End Sub
    Public Sub EliminarSeleccion(ByVal preguntar As Boolean)
        Try
            ' Reloads partida_actual from pmt so the quantity written below goes to the current
            ' object.
            partida_actual = pmt.Partida(partida_actual.idx)
            Dim borrado As Boolean : borrado = True
            Dim cantidad_linea, suma As Decimal
            Dim row, row_actual As Integer
            Dim col, posicion, i As Integer
            Dim idx As Long

            ' The entry row is deselected so it is never counted or deleted.
            FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
            If FlexGrid.Rows.Selected.Count = 0 Then Exit Sub

            If FlexGrid.Rows.Selected.Count = 1 Then
                If FlexGrid.Row = FlexGrid.Rows.Count - 1 Then Exit Sub
                ' A confirmation is asked only when preguntar is true and the user setting
                ' confPreguntarSupr is "SI". Answering No leaves the grid untouched.
                If preguntar Then
                    If GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr") = "SI" Then
                        If MessageBox.Show("Va a eliminar un registro. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then borrado = False
                    End If
                End If
            Else
                If GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr") = "SI" Then
                    If preguntar Then
                        If MessageBox.Show("Va a eliminar " + FlexGrid.Rows.Selected.Count.ToString + " registros. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then borrado = False
                    End If
                End If
            End If

            If borrado Then
                frmMain.ActivarBarraProgreso()
                frmMain.Cursor = Cursors.WaitCursor
                Call NuevoCambio("frmGridC")

                col = FlexGrid.Col
                ' Walks bottom-up so that removing a row does not shift the indexes of rows still
                ' to visit. Saved lines (idx > 0) are deleted through Eliminar. Unsaved rows only
                ' decrement the positions after them.
                For row = FlexGrid.Rows.Count - 2 To 2 Step -1
                    If FlexGrid.Rows(row).Selected Then
                        ' The local row_actual ends at the topmost deleted index, which becomes
                        ' the current row afterwards and now holds the row that followed.
                        row_actual = row
                        idx = CLng(FlexGrid.GetData(row, "idx"))
                        If idx > 0 Then
                            Call pmt.LineaC(idx).Eliminar()
                        Else
                            partida_actual.LineasCertificacion.DecrementarPosiciones(row - 1)
                        End If
                        FlexGrid.Rows.Remove(row)
                    End If
                Next
                pmt.ClearDataSet("LineasCertificacion")

                For row = 2 To FlexGrid.Rows.Count - 2
                    posicion = row - 1
                    FlexGrid.SetData(row, "posicion", posicion)
                Next

                ' The item's "cant_cert" is reset to the sum of the remaining lines before the
                ' total is refreshed.
                cantidad_linea = partida_actual.LineasCertificacion.GetSuma
                partida_actual.SetDataCantidad("cant_cert", cantidad_linea)

                FlexGrid.Row = row_actual
                Call ActualizarTotal()
                frmMain.Cursor = Cursors.Default
                frmMain.DesactivarBarraProgreso()

            End If
            FlexGrid.Refresh() : FlexGrid.Focus()
        Catch ex As Exception
            ' On failure the cursor and progress bar are restored, because the normal path that
            ' resets them was skipped.
            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
            Call AddLogReload("frmGridC", "EliminarSeleccion", ex.Message)
        End Try
    End Sub

#End Region

#Region "MenuStrip1"
#Region "Menú Rejilla"
    Private Sub mnuOpcionesRejillaInsertar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpcionesRejillaInsertar.Click
        Try
            Dim row As Integer
            ' With several rows selected, the current row moves to the topmost selected row,
            ' scanning from row 2, so the new line goes above the selection.
            If FlexGrid.Rows.Selected.Count > 1 Then
                row = 2
                While Not FlexGrid.Rows.Item(row).Selected : row = row + 1 : End While
                FlexGrid.Row = row
            Else
                row = FlexGrid.Row
            End If
            Call InsertarRegistro()
        Catch ex As Exception
            Call AddLogReload("frmGridC", "mnuOpcionesRejillaInsertar_Click", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds "parcial" of the selected saved lines (idx &gt; 0) between row 2 and the last row
    ''' before the entry row, reading each value from the stored line. The unit comes from the
    ''' current row of frmGrid1.
    ''' </summary>
    Private Sub mnuOpcionesRejillaSuma_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpcionesRejillaSuma.Click
        Try
            Dim idx As Long
            Dim suma, valor As Decimal
            Dim formato, ud As String
            Dim row As Integer

            suma = 0
            For row = 2 To FlexGrid.Rows.Count - 2
                If FlexGrid.Rows.Item(row).Selected Then
                    idx = CLng(FlexGrid.GetData(row, "idx"))
                    If idx > 0 Then
                        valor = pmt.LineaC(idx).GetDataDecimal("parcial")
                        suma += valor
                    End If
                End If
            Next
            ud = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "ud")
            ' The pattern has decDS zero decimals. With decDS = 2, a sum of 1234.5 is shown with
            ' two decimals and grouped thousands.
            formato = "###,###,###,###,##0." + StrDup(decDS, "0")
            MessageBox.Show("Las líneas de certificación seleccionadas suman un total de: " + Format(suma, formato) + " " + ud, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Call AddLogReload("frmGridC", "mnuOpcionesRejillaSuma_Click", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads all lines of the current item ordered by "modificado" and reports one total per run of
    ''' equal "modificado" values. Values 1, 1, 2 with parcial 10, 5, 7 give "Certificación 1: 15"
    ''' and "Certificación 2: 7".
    ''' </summary>
    Private Sub mnuOpcionesRejillaVerResumen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaVerResumen.Click
        Try
            Dim idx_partida, idx As Long
            Dim suma As Decimal
            Dim sql, ud, codigo, formato, texto As String
            Dim cmd As OleDb.OleDbCommand
            Dim dv As DataView
            Dim da As OleDb.OleDbDataAdapter, ds As DataSet
            Dim modificado_actual, modificado_anterior, row As Integer

            idx_partida = partida_actual.GetDataLong("idx")
            sql = "SELECT * FROM LineasCertificacion WHERE ([partida]= " + idx_partida.ToString + ") ORDER BY modificado"
            cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            ds = New DataSet : da.Fill(ds, "LineasCertificacion")
            dv = New DataView(ds.Tables("LineasCertificacion"))

            modificado_anterior = 0
            ud = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "ud")
            codigo = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "codigo")
            formato = "###,###,###,###,##0." + StrDup(decDS, "0")

            texto = "Resumen de certificación de la partida " + codigo + ":" + vbNewLine + vbNewLine
            For row = 0 To dv.Count - 1
                idx = CLng(dv.Item(row).Item("idx"))
                If idx > 0 Then
                    modificado_actual = CInt(dv.Item(row).Item("modificado"))
                    If modificado_actual <> modificado_anterior Then
                        ' A group's total is written when the next group starts. The last group's
                        ' total is added after the loop, and an empty result still adds a zero
                        ' total.
                        If modificado_anterior > 0 Then texto += Format(suma, formato) + " " + ud + vbNewLine
                        ' Assigning Nothing to a Decimal resets the running sum to 0.
                        modificado_anterior = modificado_actual : suma = Nothing
                        texto += "Certificación " + modificado_actual.ToString + ": "
                    End If
                    Dim parcial As Decimal
                    parcial = pmt.LineaC(idx).GetDataDecimal("parcial")
                    suma += parcial
                End If
            Next
            texto += Format(suma, formato) + " " + ud + vbNewLine

            MessageBox.Show(texto)

        Catch ex As Exception
            Call AddLogReload("frmGridC", "mnuOpcionesRejillaSuma_Click", ex.Message)
        End Try
    End Sub
    Public Sub mnuOpcionesRejillaEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaEliminar.Click
        Try
            ' Deletes as the Delete key does rather than calling EliminarSeleccion directly.
            FlexGrid_KeyDown(FlexGrid, New KeyEventArgs(Keys.Delete))
        Catch ex As Exception
            Call AddLogReload("frmGridC", "mnuOpcionesRejillaEliminar_Click", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Cut, Copy and Paste delegate to Cortar, Copiar and Pegar. On failure they log the error and
    ''' show a generic message.
    ''' </summary>
    Private Sub mnuOpcionesRejillaCortar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaCortar.Click
        Try
            Cortar()
        Catch ex As Exception
            Call AddLog("frmGridC.mnuOpcionesRejillaPegar_Click: " + ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    Private Sub mnuOpcionesRejillaCopiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaCopiar.Click
        Try
            Copiar()
        Catch ex As Exception
            Call AddLog("frmGridC.mnuOpcionesRejillaPegar_Click: " + ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    Private Sub mnuOpcionesRejillaPegar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaPegar.Click
        Try
            Pegar()
        Catch ex As Exception
            Call AddLog("frmGridC.mnuOpcionesRejillaPegar_Click: " + ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
#End Region

#End Region

End Class
