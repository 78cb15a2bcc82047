' Maps keystrokes on the FlexGrid of frmGridM to cursor moves, row-selection changes, cell
' clearing and calls to other form routines. FlexGrid_KeyDown handles keys while no cell editor is
' open. It branches first on Shift, then on Ctrl, then on plain keys. FlexGrid_KeyDownEdit repeats
' the Tab and Enter wrapping while the editor is open. FlexGrid_LeaveEdit rewrites numeric editor
' text when editing ends. All three handlers share the form fields row_actual, col_actual,
' editando_celda and resolucion_inferior, and they treat rows 2 up to Rows.Count - 2 as the rows
' that can be selected.
#Region " Imports "
Imports C1.Win.C1FlexGrid
Imports BrateTo.modTools

#End Region

Partial Public Class frmGridM
    Inherits System.Windows.Forms.Form

#Region " Declaraciones "

#End Region

#Region " Eventos Flexgrid"

    ''' <summary>
    ''' Any key this handler does not mark as Handled still gets the grid's own processing
    ''' afterwards, so several branches only adjust selection or scrolling and then let the grid
    ''' move the cursor.
    ''' </summary>
    Private Sub FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyDown
        Try

            ' Shift is tested before Ctrl, so Shift+Ctrl combinations follow the Shift rules. With
            ' Shift held, arrow and page keys are taken over only when some rows are already
            ' selected; otherwise the grid handles them as usual.
            If My.Computer.Keyboard.ShiftKeyDown Then
                If e.KeyCode = Keys.Tab Then
                    ' Shift+Tab on the descripcion column wraps to the parcial column of the
                    ' previous row. Row 2 stays put because rows below 2 are never targets.
                    If FlexGrid.Col = FlexGrid.Cols("descripcion").Index Then
                        e.Handled = True
                        If FlexGrid.Row > 2 Then
                            FlexGrid.Row = FlexGrid.Row - 1
                            FlexGrid.Col = FlexGrid.Cols("parcial").Index
                        End If
                    End If
                Else
                    ' In this block row_actual is the anchor row. Row selection is kept as one
                    ' contiguous run that includes the anchor, and the loops never touch rows 0, 1
                    ' or the last row.
                    If FlexGrid.Rows.Selected.Count > 0 Then
                        If e.KeyCode = Keys.Up Then
                            e.Handled = True
                            ' Walks down from the anchor through selected rows to find how far the
                            ' selection reaches below it.
                            Dim i As Integer = row_actual
                            While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                                i += 1
                            End While
                            ' i now holds the lowest selected row at or below the anchor. If it
                            ' equals the anchor, nothing below is selected, so Up grows the run
                            ' upward; otherwise Up shrinks it from the bottom.
                            i -= 1
                            'si la fila activa es la última de las que hay seleccionadas hay que deseleccionarlas excepto la inicial
                            If i = row_actual Then
                                i = row_actual
                                'omitir la fila 1 si está seleccionada
                                While i > 1 And FlexGrid.Rows(i).Selected
                                    i -= 1
                                End While
                                'si la fila de más arriba
                                If i > 1 Then
                                    ' i is the first unselected row above the run, or 1 if the run
                                    ' already reaches row 2. Example: anchor 5 with rows 4 and 5
                                    ' selected gives i = 3, so row 3 is added, row 2 is cleared,
                                    ' and rows 6 and up are cleared, leaving rows 3 to 5.
                                    FlexGrid.Rows(i).Selected = True
                                    i -= 1
                                    While i > 1
                                        FlexGrid.Rows(i).Selected = False
                                        i -= 1
                                    End While
                                    i = row_actual + 1
                                    While i < FlexGrid.Rows.Count - 1
                                        FlexGrid.Rows(i).Selected = False
                                        i += 1
                                    End While
                                End If
                            Else
                                ' Shrinks from the bottom by clearing the lowest selected row and
                                ' everything below it. Example: anchor 5 with rows 5, 6 and 7
                                ' selected gives i = 7, so rows 5 and 6 remain once the rows above
                                ' the anchor are cleared as well.
                                While i < FlexGrid.Rows.Count - 1
                                    FlexGrid.Rows(i).Selected = False
                                    i += 1
                                End While
                                Dim ultima_seleccionada As Integer = row_actual - 1
                                i = 2
                                While i <= ultima_seleccionada
                                    FlexGrid.Rows(i).Selected = False
                                    i += 1
                                End While
                            End If
                        ElseIf e.KeyCode = Keys.Down Then
                            e.Handled = True
                            ' Mirror of Shift+Up. It walks up from the row above the anchor, so
                            ' after the +1 step i is the topmost selected row, or the anchor
                            ' itself when nothing above it is selected.
                            Dim i As Integer = row_actual - 1
                            While i > 1 And FlexGrid.Rows(i).Selected
                                i -= 1
                            End While
                            i += 1
                            'si la fila activa es la última de las que hay seleccionadas hay que deseleccionarlas excepto la inicial
                            If i = row_actual Then
                                i = row_actual
                                While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                                    i += 1
                                End While

                                ' The last grid row is never added, so at the bottom of the grid
                                ' Down stops growing the run.
                                If i < FlexGrid.Rows.Count - 1 Then FlexGrid.Rows(i).Selected = True
                                i += 1
                                While i < FlexGrid.Rows.Count - 1
                                    FlexGrid.Rows(i).Selected = False
                                    i += 1
                                End While

                                'deseleccionar todas para dejar sólo la última de las que hay seleccionadas
                                i = 2
                                ' Clears everything above the anchor, so after growing downward
                                ' the run starts exactly at row_actual.
                                Dim ultima_seleccionada As Integer = row_actual - 1
                                While i <= ultima_seleccionada
                                    FlexGrid.Rows(i).Selected = False
                                    i += 1
                                End While
                            Else
                                'deseleccionar todas para dejar sólo la última de las que hay seleccionadas
                                Dim primera_seleccionada As Integer = i
                                ' Shrinks from the top by clearing rows 2 up to the topmost
                                ' selected row. Example: anchor 5 with rows 3, 4 and 5 selected
                                ' gives i = 3, leaving rows 4 and 5.
                                i = 2
                                While i <= primera_seleccionada
                                    FlexGrid.Rows(i).Selected = False
                                    i += 1
                                End While
                                i = row_actual + 1
                                While i < FlexGrid.Rows.Count - 1
                                    FlexGrid.Rows(i).Selected = False
                                    i += 1
                                End While
                            End If
                        ElseIf e.KeyCode = Keys.PageUp Then
                            ' Shift+PageUp selects every row from row 2 down to the anchor and
                            ' clears everything below it.
                            Dim i As Integer
                            For i = 2 To row_actual
                                FlexGrid.Rows(i).Selected = True
                            Next i
                            For i = row_actual + 1 To FlexGrid.Rows.Count - 2
                                FlexGrid.Rows(i).Selected = False
                            Next i
                        ElseIf e.KeyCode = Keys.PageDown Then
                            ' Shift+PageDown selects from the anchor to the second-to-last row and
                            ' clears everything above the anchor.
                            Dim i As Integer
                            For i = 2 To row_actual - 1
                                FlexGrid.Rows(i).Selected = False
                            Next i
                            For i = row_actual To FlexGrid.Rows.Count - 2
                                FlexGrid.Rows(i).Selected = True
                            Next i
                        End If
                    End If
                End If
            ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                ' Ctrl+Delete is swallowed so the grid does nothing with it.
                If e.KeyCode = Keys.Delete Then
                    e.Handled = True
                ElseIf e.KeyCode = Keys.Up Then
                    e.Handled = True
                    ' Unlike the Shift branch, Ctrl+Up first forces the anchor row selected, so it
                    ' works with no existing selection. The rest repeats the Shift+Up rules.
                    FlexGrid.Rows(row_actual).Selected = True
                    Dim i As Integer = row_actual
                    While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                        i += 1
                    End While
                    i -= 1
                    'si la fila activa es la última de las que hay seleccionadas hay que deseleccionarlas excepto la inicial
                    If i = row_actual Then
                        i = row_actual
                        While i > 1 And FlexGrid.Rows(i).Selected
                            i -= 1
                        End While
                        'si la fila de más arriba
                        If i > 1 Then
                            FlexGrid.Rows(i).Selected = True
                            i -= 1
                            While i > 1
                                FlexGrid.Rows(i).Selected = False
                                i -= 1
                            End While
                            i = row_actual + 1
                            While i < FlexGrid.Rows.Count - 1
                                FlexGrid.Rows(i).Selected = False
                                i += 1
                            End While
                        End If
                    Else
                        While i < FlexGrid.Rows.Count - 1
                            FlexGrid.Rows(i).Selected = False
                            i += 1
                        End While
                        For i = 2 To row_actual - 1
                            FlexGrid.Rows(i).Selected = False
                        Next i
                    End If
                ElseIf e.KeyCode = Keys.Down Then
                    e.Handled = True
                    ' Ctrl+Down also forces the anchor selected first, then repeats the Shift+Down
                    ' grow-or-shrink rules.
                    FlexGrid.Rows(row_actual).Selected = True
                    Dim i As Integer = row_actual - 1
                    While i > 1 And FlexGrid.Rows(i).Selected
                        i -= 1
                    End While
                    i += 1
                    'si la fila activa es la última de las que hay seleccionadas hay que deseleccionarlas excepto la inicial
                    If i = row_actual Then
                        i = row_actual
                        While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                            i += 1
                        End While
                        If i < FlexGrid.Rows.Count - 1 Then FlexGrid.Rows(i).Selected = True
                        i += 1
                        While i < FlexGrid.Rows.Count - 1
                            FlexGrid.Rows(i).Selected = False
                            i += 1
                        End While

                        'deseleccionar todas para dejar sólo la última de las que hay seleccionadas
                        For i = 2 To row_actual - 1
                            FlexGrid.Rows(i).Selected = False
                        Next i
                    Else
                        'deseleccionar todas para dejar sólo la última de las que hay seleccionadas
                        Dim primera_seleccionada As Integer = i
                        For i = 2 To primera_seleccionada
                            FlexGrid.Rows(i).Selected = False
                        Next i
                        For i = row_actual + 1 To FlexGrid.Rows.Count - 2
                            FlexGrid.Rows(i).Selected = False
                        Next i
                    End If
                ElseIf e.KeyCode = Keys.PageUp Then
                    ' The Ctrl page keys set the same selections as the Shift versions, and they
                    ' also mark the key handled.
                    e.Handled = True
                    Dim i As Integer
                    For i = 2 To row_actual
                        FlexGrid.Rows(i).Selected = True
                    Next i
                    For i = row_actual + 1 To FlexGrid.Rows.Count - 2
                        FlexGrid.Rows(i).Selected = False
                    Next i
                ElseIf e.KeyCode = Keys.PageDown Then
                    e.Handled = True
                    Dim i As Integer
                    For i = 2 To row_actual - 1
                        FlexGrid.Rows(i).Selected = False
                    Next i
                    For i = row_actual To FlexGrid.Rows.Count - 2
                        FlexGrid.Rows(i).Selected = True
                    Next i
                End If
            Else
                If e.KeyCode = Keys.Tab Then
                    ' Any plain Tab first drops row and column selections, so range operations
                    ' only apply to selections made with Shift or Ctrl.
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                    ' Tab out of the altura column wraps to the ud column of the next row. On the
                    ' last row the grid's own Tab handling applies.
                    If FlexGrid.Col = FlexGrid.Cols("altura").Index Then
                        If FlexGrid.Row < FlexGrid.Rows.Count - 1 Then
                            e.Handled = True
                            FlexGrid.Row = FlexGrid.Row + 1
                            FlexGrid.Col = FlexGrid.Cols("ud").Index
                        End If
                    End If
                ElseIf e.KeyCode = Keys.Enter Then
                    e.Handled = True
                    ' Enter is turned into a Tab so it follows the same column order and wrapping
                    ' rules.
                    SendKeys.Send("{Tab}")
                ElseIf e.KeyCode = Keys.Delete Then
                    ' With no whole rows selected, Delete clears the contents of each editable,
                    ' visible cell in the current cell range. With rows selected, it hands the job
                    ' to EliminarSeleccion.
                    If FlexGrid.Rows.Selected.Count = 0 Then
                        'no hay selección: borrar sólo esta casilla
                        modUndo.NuevoCambio("frmGridM")
                        ' The range is captured before the loop because the loop moves Row and
                        ' Col. The undo point is registered once, before any cell is cleared.
                        Dim selec As CellRange = FlexGrid.Selection
                        Dim i, j As Integer
                        For i = selec.r1 To selec.r2
                            FlexGrid.Row = i
                            For j = selec.c1 To selec.c2
                                If FlexGrid.Cols(j).Visible And FlexGrid.Cols(j).AllowEditing Then
                                    FlexGrid.Col = j
                                    ' ActualizarCampo takes no cell coordinates, which is why the
                                    ' loop moves the cursor onto each cell before calling it.
                                    ActualizarCampo("")
                                End If
                            Next
                        Next
                        ' Puts the cursor back on the top-left cell of the range that was cleared.
                        FlexGrid.Row = selec.r1
                        FlexGrid.Col = selec.c1
                    Else
                        EliminarSeleccion(True)
                    End If

                ElseIf e.KeyCode = Keys.Home Then
                    e.Handled = True
                    ' Home jumps to the descripcion column of the current row.
                    FlexGrid.Col = FlexGrid.Cols("descripcion").Index
                ElseIf e.KeyCode = Keys.Left Then
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                    ' Left from descripcion wraps to the previous row and sends End to reach that
                    ' row's far end. Row 2 does not wrap.
                    If FlexGrid.Col = FlexGrid.Cols("descripcion").Index Then
                        e.Handled = True
                        If FlexGrid.Row > 2 Then
                            FlexGrid.Row = FlexGrid.Row - 1
                            SendKeys.Send("{End}")
                        End If
                    End If
                ElseIf e.KeyCode = Keys.Right Then
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                    ' Right from parcial wraps to descripcion on the next row. The last row does
                    ' not wrap.
                    If FlexGrid.Col = FlexGrid.Cols("parcial").Index Then
                        If FlexGrid.Row < FlexGrid.Rows.Count - 1 Then
                            e.Handled = True
                            FlexGrid.Row = FlexGrid.Row + 1
                            FlexGrid.Col = FlexGrid.Cols("descripcion").Index
                        End If
                    End If
                ElseIf e.KeyCode = Keys.Down Then
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                    ' When the cursor is two rows above the bottom visible row, the grid scrolls
                    ' one row before the grid moves the cursor down, keeping a margin below it.
                    ' This scrolling is skipped when resolucion_inferior is set.
                    If FlexGrid.Row = FlexGrid.BottomRow - 2 Then
                        If Not resolucion_inferior Then 'ver más abajo
                            FlexGrid.TopRow = FlexGrid.TopRow + 1
                        End If
                    End If

                ElseIf e.KeyCode = Keys.Up Then
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                    ' Same margin going up: when the cursor is on the row just under TopRow and
                    ' above row 2, the view scrolls up one row.
                    If FlexGrid.Row = FlexGrid.TopRow + 1 Then
                        If FlexGrid.Row > 2 Then
                            If Not resolucion_inferior Then 'ver más arriba
                                FlexGrid.TopRow = FlexGrid.TopRow - 1
                            End If
                        End If
                    End If

                ElseIf e.KeyCode = Keys.F2 Or e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Back Then
                    ' F2, F4 and Backspace open the editor only on columns that allow editing.
                    If FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
                        FlexGrid.StartEditing()
                    End If
                ElseIf e.KeyCode = Keys.F9 Then
                    SubirNivel()
                ElseIf e.KeyCode = Keys.F10 Then
                    ' F10 is marked handled and has no other action here.
                    e.Handled = True
                ElseIf e.KeyCode = Keys.F11 Then
                    VerAnterior()
                ElseIf e.KeyCode = Keys.F12 Then
                    VerSiguiente()
                End If
            End If
        Catch ex As Exception
            ' Errors are logged with the form and handler name rather than raised, so a failing
            ' key leaves the grid as it was when the error occurred.
            AddLogReload("frmGridM", "FlexGrid_KeyDown", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' While a cell editor is open, the grid raises KeyDownEdit instead of KeyDown, so Tab and
    ''' Enter wrapping is repeated here to behave the same during editing.
    ''' </summary>
    Private Sub FlexGrid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles FlexGrid.KeyDownEdit
        Try
            ' Only plain Tab wraps from altura to ud. Shift+Tab inside the editor gets the grid's
            ' default handling.
            If e.KeyCode = Keys.Tab And Not My.Computer.Keyboard.ShiftKeyDown Then
                If FlexGrid.Col = FlexGrid.Cols("altura").Index Then
                    If FlexGrid.Row < FlexGrid.Rows.Count - 1 Then
                        e.Handled = True
                        FlexGrid.Row = FlexGrid.Row + 1
                        FlexGrid.Col = FlexGrid.Cols("ud").Index
                    End If
                End If
            ElseIf e.KeyCode = Keys.Enter Then
                e.Handled = True
                SendKeys.Send("{Tab}")
            End If
        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_KeyDownEdit", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the editor closes, before the grid takes the value.
    ''' </summary>
    Private Sub FlexGrid_LeaveEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.LeaveEdit
        Try
            'formatear decimal en campo editor leaveEdit
            If col_actual > FlexGrid.Cols("descripcion").Index Then
                ' Only columns to the right of descripcion are normalized, judged by col_actual
                ' rather than FlexGrid.Col. Empty text is left empty instead of being converted.
                If Not IsNothing(FlexGrid.Editor) Then
                    If FlexGrid.Editor.Text <> "" Then
                        ' The editor text is replaced by the string form of the decimal that TDec
                        ' returns, so the grid receives that rewritten value.
                        FlexGrid.Editor.Text = TDec(FlexGrid.Editor.Text).ToString
                    End If
                End If
            End If
        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_LeaveEdit", ex.Message)
        Finally
            ' Reset the edit flag and re-enable cut, copy and paste once the editor closes, even
            ' if TDec throws.
            editando_celda = False
            frmMain.mnuEditCut.Enabled = True
            frmMain.mnuEditCopy.Enabled = True
            frmMain.mnuEditPaste.Enabled = True
        End Try
    End Sub

#End Region

End Class
