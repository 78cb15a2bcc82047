' Handles mouse and context-menu work on the grid of measurement lines: selecting rows, moving the
' current cell, inserting, deleting and summing lines, and switching a line between normal and
' formula type. Data rows start at grid row 2, and the code treats the last row (Rows.Count - 1)
' as the "add" row. MouseDown sets fila_sel and seleccionando_filas, MouseMove extends the
' selection while that flag is set, and MouseUp clears it. RowColChange keeps row_actual,
' col_actual, id_linea_actual and texto_anterior current, and the menu handlers and type switches
' read them.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGridM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are declared WithEvents so that the Handles clauses below can bind to them; the
    ''' right-click branch of MouseDown sets their Enabled and CheckState.
    ''' </summary>
    Friend WithEvents mnuOpcionesRejillaTipo3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaTipo0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaFormula As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' fila_sel is the row last touched by a click or drag selection; fila_add is the row under the
    ''' pointer during a drag.
    ''' </summary>
    Private fila_sel, fila_add As Integer

    Private Sub FlexGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseDown
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                ' Without Ctrl, every left click first clears the previous selection, so only
                ' Ctrl-clicks add to an existing selection.
                If Not My.Computer.Keyboard.CtrlKeyDown Then
                    ' DESELECCIONAR FILAS Y COLUMNAS
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                End If
                ' Comprobar si se ha pulsado encima de una cabecera.
                If e.Y < FlexGrid.Rows(2).Top Then
                    ' A click above row 2 falls on the header area and is flagged as outside the
                    ' data; left of the idx column it selects everything instead.
                    click_out = True
                    ' Se ha pulsado junto a la flecha "cabecera".
                    If (e.X < FlexGrid.Cols("idx").Left) Then
                        ' Seleccionar todas.
                        SeleccionarTodo()
                    End If
                    ' Header clicks return before seleccionando_filas is set, so they never start
                    ' a drag selection.
                    Exit Sub
                ElseIf e.Y > FlexGrid.Rows(FlexGrid.BottomRow).Bottom Then
                    click_out = True
                    Exit Sub
                ElseIf e.X < FlexGrid.Cols("descripcion").Left Then
                    ' Se ha pulsado en un lateral.
                    seleccionando_filas = True
                    ' Seleccionar fila.
                    fila_sel = FlexGrid.Row
                    ' Shift extends the selection to the grid's Selection range, then moves
                    ' fila_sel to the end opposite the current row. For a range of rows 4 to 7
                    ' with current row 4, rows 4 to 7 are marked and fila_sel becomes 7.
                    If My.Computer.Keyboard.ShiftKeyDown Then
                        ' Selecciona las filas comprendidas entre la fila_sel
                        ' y a la que se hizo click.
                        Dim ini As Integer = FlexGrid.Selection.TopRow
                        Dim fin As Integer = FlexGrid.Selection.BottomRow
                        For i As Integer = ini To fin
                            FlexGrid.Rows(i).Selected = True
                        Next
                        If fila_sel = ini Then
                            fila_sel = fin
                        Else
                            fila_sel = ini
                        End If
                    ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                        ' Ctrl-click on the margin flips only this row's selected state and leaves
                        ' the others as they are.
                        Dim fila As RowCol
                        fila = FlexGrid.Rows(fila_sel)
                        fila.Selected = Not fila.Selected
                    ElseIf fila_sel = (FlexGrid.Rows.Count - 1) Then
                        ' Al hacer clic en la primera columna de la fila "añadir"
                        ' Añadir Registro.
                        AñadirRegistro()
                    Else

                        ' On the margin of an ordinary data row, a plain click selects just that
                        ' row, because the earlier clear already removed the others.
                        FlexGrid.Rows(fila_sel).Selected = True
                    End If
                ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                    ' Ctrl-click inside the data columns also toggles the whole row and starts a
                    ' drag selection.
                    seleccionando_filas = True
                    fila_sel = FlexGrid.Row
                    FlexGrid.Rows(fila_sel).Selected = Not FlexGrid.Rows(fila_sel).Selected
                End If

            ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                ' MOSTRAR EL MENÚ DE OPCIONES DE LA REJILLA.
                If e.Y < FlexGrid.Rows(2).Top Then
                    Exit Sub
                End If
                ' The current cell's height is used as the height of every row in the estimate
                ' below.
                Dim rect As Rectangle = FlexGrid.GetCellRect(FlexGrid.Row, FlexGrid.Col)
                Dim alto_fila As Integer = rect.Height
                ' j estimates the row under the pointer from the current cell's height. With e.Y
                ' 45 pixels below row 2 and 20-pixel rows, 45 \ 20 gives 2, plus TopRow. It
                ' only gates the use of MouseRow.
                Dim j As Integer = (e.Y - FlexGrid.Rows(2).Top) \ alto_fila + FlexGrid.TopRow
                ' If the estimate falls past the last row, for example when clicking under the
                ' grid, the current row stays where it was.
                If j < FlexGrid.Rows.Count Then FlexGrid.Row = FlexGrid.MouseRow
                ' Seleccionar un campo de datos "lateral".
                If e.X > FlexGrid.Cols("descripcion").Left And e.X < FlexGrid.Cols("parcial").Right Then
                    Dim j_col As Integer = FlexGrid.Cols("descripcion").Index
                    ' The loop walks right from descripcion until a column's right edge reaches
                    ' the pointer. The range check above makes parcial the last column it can
                    ' reach. With descripcion ending at 200 and the next column at 260, e.X = 230
                    ' stops one column past descripcion.
                    Do While e.X > FlexGrid.Cols(j_col).Right
                        j_col = j_col + 1
                    Loop
                    FlexGrid.Col = j_col
                End If
                ' Arreglo rejilla.
                If Not FlexGrid.Rows.Item(FlexGrid.Row).Selected Then
                    ' If the right-clicked row is not selected, the old selection is dropped so
                    ' the menu acts on this row. If it is selected, a multi-row selection is kept
                    ' but the add row is taken out of it.
                    DeseleccionarFilas()
                Else
                    FlexGrid.Rows.Item(FlexGrid.Rows.Count - 1).Selected = False
                End If
                ' Seleccionar la fila del partida para que no vuelva a 
                ' parpadear.
                If e.X < FlexGrid.Cols("descripcion").Left Then
                    FlexGrid.Rows(FlexGrid.Row).Selected = True
                End If

                ' This ensures at least one row is selected for the menu, unless the current row
                ' is the add row.
                If FlexGrid.Rows.Selected.Count = 0 Then
                    If FlexGrid.Row <> (FlexGrid.Rows.Count - 1) Then
                        FlexGrid.Rows(FlexGrid.Row).Selected = True
                    End If
                End If
                ' Activar opciones menú formulación y dimensiones.
                mnuOpcionesRejillaFormula.Enabled = FlexGrid.Rows.Selected.Count < 2
                ' The type options need exactly one line with a known id. The checked item mirrors
                ' the stored tipo: Tipo3 for a formula line and Tipo0 otherwise.
                If FlexGrid.Rows.Selected.Count > 1 Or id_linea_actual = 0 Then
                    mnuOpcionesRejillaTipo0.Enabled = False
                    mnuOpcionesRejillaTipo3.Enabled = False
                Else
                    mnuOpcionesRejillaTipo0.Enabled = True
                    mnuOpcionesRejillaTipo3.Enabled = True
                    Dim l As clsLineaM = pmt.LineaM(id_linea_actual)
                    If l.GetDataInteger("tipo") = ETipoLinea.Formula Then
                        mnuOpcionesRejillaTipo0.CheckState = CheckState.Unchecked
                        mnuOpcionesRejillaTipo3.CheckState = CheckState.Checked
                    Else
                        mnuOpcionesRejillaTipo0.CheckState = CheckState.Checked
                        mnuOpcionesRejillaTipo3.CheckState = CheckState.Unchecked
                    End If
                End If
            End If
        Catch ex As Exception
            ' Every handler here logs failures through AddLogReload with the form and method names
            ' instead of letting them propagate.
            AddLogReload("frmGridM", "FlexGrid_MouseDown", ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseMove
        Try
            ' Dragging only has an effect after MouseDown has started a row selection. MouseRow is
            ' -1 when the pointer is not over a row.
            If seleccionando_filas Then
                fila_add = FlexGrid.MouseRow
                If fila_add = -1 Then
                    Exit Sub
                Else
                    ' On entering a new row, an already selected row means the drag is moving
                    ' back, so the row just left is unselected; otherwise the new row is added.
                    ' For example, dragging 5 to 6 selects 6, and returning to 5 unselects 6.
                    If fila_add <> fila_sel Then
                        If FlexGrid.Rows(fila_add).Selected Then
                            FlexGrid.Rows(fila_sel).Selected = False
                        Else
                            FlexGrid.Rows(fila_add).Selected = True
                        End If
                        fila_sel = fila_add
                    End If
                    ' Any row inside the grid's own Selection range is also marked selected; this
                    ' loop only adds to the selection and never clears rows.
                    For i As Integer = 0 To (FlexGrid.Rows.Count - 1)
                        If FlexGrid.Selection.ContainsRow(i) Then
                            FlexGrid.Rows(i).Selected = True
                        End If
                    Next i
                End If
            End If
        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_MouseMove", ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseUp
        Try
            ' Releasing the button always ends the drag selection, whatever was clicked.
            seleccionando_filas = False
            ' If the main form's active MDI child is not named frmGridM, focus is pulled back to
            ' this form.
            If frmMain.ActiveMdiChild.Name <> "frmGridM" Then
                Me.Focus()
            End If
        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_MouseUp", ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.RowColChange
        Try
            ' No realizar cuando se recargan datos.
            If cargando_datos Or insertando_fila_vacia Then
                Exit Sub
            End If
            ' Comprobar si se ha cambiado de registro.
            If row_actual < 2 Then
                ' Si se encuentra sobre la capa de títulos o columnas, sale.
                Exit Sub
            End If
            ' The cursor cannot rest on posicion or any column to its left; it is sent back to the
            ' previously stored column.
            If FlexGrid.Col <= FlexGrid.Cols("posicion").Index Then
                ' No se permite situarse en las columnas anteriores a "posicion".
                FlexGrid.Col = col_actual
            End If
            If row_actual <> FlexGrid.Row Then
                ' Se ha cambiado la fila.
                row_actual = FlexGrid.Row
            End If
            ' col_actual is stored after the clamp, so it never points at posicion or the columns
            ' before it.
            col_actual = FlexGrid.Col
            ' Recoger el identificador del registro que se ha seleccionado.
            If row_actual > 1 And FlexGrid.Rows.Count > 2 Then
                ' id_linea_actual is taken from the idx column, and texto_anterior keeps the
                ' displayed text as it was before any edit. A grid with only its two header rows
                ' gives -1 instead.
                id_linea_actual = FlexGrid.GetData(row_actual, "idx")
                texto_anterior = FlexGrid.GetDataDisplay(row_actual, col_actual)
            Else
                id_linea_actual = -1
            End If
            ' After every accepted move, the timer tmrEditOpen is switched on.
            tmrEditOpen.Enabled = True
        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_RowColChange", ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.StartEdit
        Try
            ' The flag records that a cell editor is open. Cut, copy and paste in the main menu
            ' are disabled while it is open; they are not re-enabled here.
            editando_celda = True
            frmMain.mnuEditCut.Enabled = False
            frmMain.mnuEditCopy.Enabled = False
            frmMain.mnuEditPaste.Enabled = False
        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_StartEdit", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Abre el editor de la celda con el texto de la línea superior.
    ''' </summary>
    Public Sub CogerTextoSuperior()
        ' The text for the editor depends on the line's posicion. Posicion 0 copies from
        ' Rows.Count - 2, the last row above the add row. Posicion greater than 1 copies from the
        ' row just above, so a row at posicion 3 copies from the row before it. Posicion 1 has
        ' nothing above it and gets an empty string.
        Dim i_lin, p As Integer
        Dim t As String
        ' Read-only columns are left alone, so no editor opens on them.
        If Not FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
            Exit Sub
        End If
        p = FlexGrid.GetData(FlexGrid.Row, "posicion")
        If p = 0 Then
            ' En el cas de que l'editor vageus la Ultima linea.
            i_lin = FlexGrid.Rows.Count - 2
            t = FlexGrid.GetDataDisplay(i_lin, FlexGrid.Col)
        ElseIf p > 1 Then
            ' En el cas de que l'editor tengu una linia superior.
            t = FlexGrid.GetDataDisplay(FlexGrid.Row - 1, FlexGrid.Col)
        Else
            t = ""
        End If
        ' The editor is opened first and its text replaced afterwards. The copied value therefore
        ' reaches the cell only when the user commits the edit.
        FlexGrid.StartEditing()
        FlexGrid.Editor.Text = t
    End Sub

    Public Sub InsertarRegistro()
        Dim i_row, row As Integer
        ' Grid row and posicion differ by one: grid row 5 holds posicion 4, which is why i_row - 1
        ' is passed on.
        i_row = FlexGrid.Row
        DeseleccionarFilas()
        ' Pending grid edits are pushed to the data set before stored positions from this line
        ' downward are shifted up by one, and the cached set is then cleared.
        pmt.UpdateDataSet("LineasMedicion")
        NuevoCambio("frmGridM")
        partida_actual.LineasMedicion.IncrementarPosiciones(i_row - 1)
        pmt.ClearDataSet("LineasMedicion")

        ' Añadir registro.
        AñadirRegistro()
        ' Posiciones.
        For row = i_row To (FlexGrid.Rows.Count - 2)
            ' The grid copy of posicion is renumbered from the insertion row to the row just above
            ' the add row, as row minus one. Row 5 gets 4, row 6 gets 5, and so on.
            FlexGrid.SetData(row, "posicion", row - 1)
        Next row
        FlexGrid.Refresh()
    End Sub

    Public Sub EliminarSeleccion(ByVal preguntar As Boolean)
        Dim row_res As Integer
        Dim result As Decimal
        Dim col_sel As Integer
        Dim cont_filas As Boolean
        Dim idx As Long
        Dim i, i_pos, x As Integer

        Try
            ' partida_actual is fetched again from pmt by its own idx before any line is removed.
            partida_actual = pmt.Partida(partida_actual.idx)
            cont_filas = True
            ' The add row is always unselected first, so it can never be deleted.
            FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
            If FlexGrid.Rows.Selected.Count = 0 Then
                Exit Sub
            ElseIf (FlexGrid.Rows.Selected.Count = 1) Then
                ' Sólo una fila está seleccionada, y podría ser la agregar
                If FlexGrid.Row = (FlexGrid.Rows.Count - 1) Then
                    ' With a single selected row and the cursor on the add row, nothing is
                    ' deleted.
                    Exit Sub
                ElseIf preguntar Then
                    ' Miramos si el usuario quiere que se le pregunte al eliminar
                    If GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "") = "SI" Then
                        ' A confirmation appears only when the caller asks for it and the user
                        ' setting confPreguntarSupr reads "SI"; answering No cancels the whole
                        ' deletion.
                        If MessageBox.Show("Va a eliminar un registro. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            cont_filas = False
                        End If
                    End If
                End If
            Else
                If GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "") = "SI" Then
                    If preguntar Then
                        If MessageBox.Show("Va a eliminar " & FlexGrid.Rows.Selected.Count & " registros. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            cont_filas = False
                        End If
                    End If
                End If
            End If

            If cont_filas Then
                frmMain.ActivarBarraProgreso()
                frmMain.Cursor = Cursors.WaitCursor
                NuevoCambio("frmGridM")
                col_sel = FlexGrid.Col
                ' Empezar amb la última fila seleccionada, deixant la capçalera de la graella.
                For i = FlexGrid.Rows.Count - 2 To 2 Step -1
                    If FlexGrid.Rows(i).Selected Then
                        ' Because the loop runs downward, row_res ends as the topmost deleted row.
                        row_res = i
                        idx = FlexGrid.GetData(i, "idx")
                        ' A row with a stored id deletes its line. A row without one only shifts
                        ' the stored positions below it down by one.
                        If idx > 0 Then
                            pmt.LineaM(idx).Eliminar()
                        Else
                            partida_actual.LineasMedicion.DecrementarPosiciones(i - 1)
                        End If
                        FlexGrid.Rows.Remove(i)
                    End If
                Next i
                pmt.ClearDataSet("LineasMedicion")
                ' After removal, posicion is renumbered as grid row minus one, so the lines keep a
                ' continuous sequence starting at 1.
                For i_pos = 2 To FlexGrid.Rows.Count - 2
                    x = i_pos - 1
                    FlexGrid.SetData(i_pos, "posicion", x)
                Next i_pos

                ' Actualizar valor grid principal.
                result = partida_actual.LineasMedicion.GetSuma
                ' The item's cant_real is recomputed from the sum of its remaining measurement
                ' lines.
                partida_actual.SetDataCantidad("cant_real", result)

                ' The cursor goes to the topmost deleted index, which now holds the line that
                ' followed it. After deleting rows 4 and 6, the old row 5 becomes row 4 and is
                ' selected.
                FlexGrid.Row = row_res
                ActualizarTotal()
                frmMain.Cursor = Cursors.Default
                frmMain.DesactivarBarraProgreso()
            End If
            FlexGrid.Refresh()
            FlexGrid.Focus()
        Catch ex As Exception
            ' The wait cursor and progress bar are reset on failure too, so the main form is not
            ' left looking busy.
            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
            AddLogReload("frmGridM", "EliminarSeleccion", ex.Message)
        End Try
    End Sub

    Private Sub mnuOpcionesRejillaInsertar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaInsertar.Click
        Dim i As Integer
        Try
            ' With several rows selected, the new line goes at the first unselected row counting
            ' from row 2. For example, if rows 2 to 4 are selected, the line is inserted at row 5.
            If FlexGrid.Rows.Selected.Count > 1 Then
                i = 2
                Do While FlexGrid.Rows(i).Selected
                    i = i + 1
                Loop
                FlexGrid.Row = i
            Else
                i = FlexGrid.Row
            End If
            InsertarRegistro()
        Catch ex As Exception
            AddLogReload("frmGridM", "mnuOpcionesRejillaInsertar_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Calcular suma de las lineas seleccionadas.
    ''' </summary>
    Private Sub mnuOpcionesRejillaSuma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaSuma.Click
        ' Only data rows (2 to Rows.Count - 2) that are selected and have a stored id are counted.
        ' The parcial value is read from the stored line, not from the grid cell.
        Dim result As Decimal
        Dim i_row As Integer
        Dim ud As String
        Dim formato As String
        Dim idx As Long
        Dim valor As Decimal

        Try
            result = 0
            ' Recorremos las lineas seleccionadas, y las sumamos
            For i_row = 2 To FlexGrid.Rows.Count - 2
                If FlexGrid.Rows(i_row).Selected Then
                    idx = FlexGrid.GetData(i_row, "idx")
                    If idx > 0 Then
                        valor = pmt.LineaM(idx).GetDataDecimal("parcial")
                        result = result + valor
                    End If
                End If
            Next i_row

            ' Mostramos un mensaje con la informacion
            ud = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "ud")
            ' The number of decimals comes from decDS. With decDS = 2, a total of 1234.5 shows as
            ' 1,234.50 when the culture uses a comma to group digits.
            formato = "###,###,###,###,##0." & StrDup(decDS, "0")
            ' The unit shown is read from the current row of frmGrid1's grid, not from this grid.
            MessageBox.Show("Las líneas de medición seleccionadas suman un total de: " & Format(result, formato) & " " & ud, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            AddLogReload("frmGridM", "mnuOpcionesRejillaSuma_Click", ex.Message)
        End Try
    End Sub

    Public Sub mnuOpcionesRejillaEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaEliminar.Click
        Try
            ' The menu reuses the Delete key path.
            FlexGrid_KeyDown(FlexGrid, New KeyEventArgs(Keys.Delete))
        Catch ex As Exception
            AddLogReload("frmGridM", "mnuOpcionesRejillaEliminar_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The cut, copy and paste handlers log with AddLog and show a generic message, unlike the
    ''' handlers above that use AddLogReload.
    ''' </summary>
    Private Sub mnuOpcionesRejillaCortar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaCortar.Click
        Try
            Cortar()
        Catch ex As Exception
            AddLog("frmGridM.mnuOpcionesRejillaCortar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuOpcionesRejillaCopiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaCopiar.Click
        Try
            Copiar()
        Catch ex As Exception
            AddLog("frmGridM.mnuOpcionesRejillaCopiar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuOpcionesRejillaPegar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaPegar.Click
        Try
            Pegar()
        Catch ex As Exception
            AddLog("frmGridM.mnuOpcionesRejillaPegar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Canvia el tipo a normal a les linies.
    ''' </summary>
    Private Sub mnuOpcionesRejillaTipo0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaTipo0.Click
        ' A formula line becomes normal by dropping the first character of its stored description,
        ' the "=" that Tipo3 adds. For example, "=2*3" becomes "2*3".
        Dim texto As String
        Try
            ' Nothing happens without a current line, or if the line is already normal.
            If id_linea_actual = 0 Then Exit Sub
            Dim l As clsLineaM = pmt.LineaM(id_linea_actual)
            If l.GetDataInteger("tipo") = ETipoLinea.Normal Then Exit Sub
            NuevoCambio("frmGridM")
            texto_anterior = l.GetDataString("descripcion")
            texto = texto_anterior.Substring(1)
            FlexGrid.SetData(row_actual, "descripcion", texto)
            ' col_actual is pointed at descripcion so that ActualizarCampo writes the new text to
            ' that field. texto_anterior keeps the stored text as it was before the change.
            col_actual = FlexGrid.Cols("descripcion").Index
            ActualizarCampo(texto)
        Catch ex As Exception
            AddLogReload("frmGridM", "mnuOpcionesRejillaTipo0_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Canvia el tipo d'informe a les linies.
    ''' </summary>
    Private Sub mnuOpcionesRejillaTipo3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaTipo3.Click
        ' A line becomes a formula by putting "=" in front of its stored description, so "2*3"
        ' becomes "=2*3". The tipo value itself is not written here; only the new text goes
        ' through ActualizarCampo.
        Dim texto As String
        Try
            If id_linea_actual = 0 Then Exit Sub
            Dim l As clsLineaM = pmt.LineaM(id_linea_actual)
            ' Nothing happens if the line is already a formula, so the prefix is never doubled by
            ' this handler.
            If l.GetDataInteger("tipo") = ETipoLinea.Formula Then Exit Sub
            NuevoCambio("frmGridM")
            texto_anterior = l.GetDataString("descripcion")
            texto = "=" & texto_anterior
            FlexGrid.SetData(row_actual, "descripcion", texto)
            col_actual = FlexGrid.Cols("descripcion").Index
            ActualizarCampo(texto)
        Catch ex As Exception
            AddLogReload("frmGridM", "mnuOpcionesRejillaTipo3_Click", ex.Message)
        End Try
    End Sub
End Class
