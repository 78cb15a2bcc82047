' Handles the keyboard for the FlexGrid on this form. Plain keys move the cursor between fixed
' named columns and wrap onto the next or previous row, Delete clears cells or removes selected
' rows, and function keys call navigation routines. With Shift or Ctrl held, Up, Down, PageUp and
' PageDown grow or shrink a block of whole-row selection around the anchor row in row_actual.
' KeyDownEdit repeats the Tab and Enter rules while a cell editor is open, and LeaveEdit reformats
' the edited text and turns the edit menu items back on. Row 2 is the first data row throughout,
' and the range loops stop before the grid's last row.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGridC
    Inherits System.Windows.Forms.Form

#Region "Teclas y clicks"
    ''' <summary>
    ''' Modifiers are read from My.Computer.Keyboard, not from e.Modifiers. Shift is tested first,
    ''' so Shift+Ctrl falls into the Shift branch.
    ''' </summary>
    Private Sub FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyDown
        Try
            If My.Computer.Keyboard.ShiftKeyDown Then
                If e.KeyCode = Keys.Tab Then
                    ' Shift+Tab on descripcion, the first editing column, consumes the key and
                    ' wraps to the parcial column of the previous row. On row 2 the cursor stays
                    ' where it is.
                    If FlexGrid.Col = FlexGrid.Cols("descripcion").Index Then
                        e.Handled = True
                        If FlexGrid.Row > 2 Then
                            FlexGrid.Row = FlexGrid.Row - 1
                            FlexGrid.Col = FlexGrid.Cols("parcial").Index
                        End If
                    End If
                ElseIf FlexGrid.Rows.Selected.Count > 0 Then
                    ' Up first walks down from the anchor to find the bottom of the contiguous
                    ' selected block. Example: anchor 5 with rows 5 to 8 selected walks i to 9,
                    ' then steps back to 8. Since 8 differs from 5, the Else branch clears row 8
                    ' and below plus rows 2 to 4, which leaves 5 to 7.
                    If e.KeyCode = Keys.Up Then
                        e.Handled = True
                        Dim i As Integer = row_actual
                        Do While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                            i = i + 1
                        Loop
                        i = i - 1
                        ' The block does not reach below the anchor, so Up grows it upward
                        ' instead. With rows 3 to 5 selected and anchor 5, the walk stops at
                        ' unselected row 2, which is then selected, giving 2 to 5. Rows above the
                        ' new top and below the anchor are cleared so the block stays contiguous.
                        ' If the walk reaches row 1, the block already starts at row 2 and nothing
                        ' changes.
                        If i = row_actual Then
                            i = row_actual
                            Do While i > 1 And FlexGrid.Rows(i).Selected
                                i = i - 1
                            Loop
                            If i > 1 Then
                                FlexGrid.Rows(i).Selected = True
                                i = i - 1
                                Do While i > 1
                                    FlexGrid.Rows(i).Selected = False
                                    i = i - 1
                                Loop
                                i = row_actual + 1
                                Do While i < FlexGrid.Rows.Count - 1
                                    FlexGrid.Rows(i).Selected = False
                                    i = i + 1
                                Loop
                            End If
                        Else
                            ' The block is shrunk from the bottom. Clearing from i downward drops
                            ' its lowest row, and rows 2 to row_actual - 1 are cleared as well.
                            Do While i < FlexGrid.Rows.Count - 1
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            Loop
                            For j As Integer = 2 To row_actual - 1
                                FlexGrid.Rows(j).Selected = False
                            Next
                        End If
                    ElseIf e.KeyCode = Keys.Down Then
                        ' Down mirrors Up. The walk above the anchor finds the top of the block;
                        ' if the block starts at the anchor it grows down by one row, otherwise
                        ' its top row is dropped. Example: anchor 5 with rows 3 to 5 selected
                        ' gives i = 3, so rows 2 to 3 are cleared, rows below 5 are cleared, and 4
                        ' to 5 remain.
                        e.Handled = True
                        Dim i As Integer = row_actual - 1
                        Do While i > 1 And FlexGrid.Rows(i).Selected
                            i = i - 1
                        Loop
                        i = i + 1
                        If i = row_actual Then
                            i = row_actual
                            Do While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                                i = i + 1
                            Loop
                            ' Downward growth stops before the grid's last row.
                            If i < FlexGrid.Rows.Count - 1 Then FlexGrid.Rows(i).Selected = True
                            i = i + 1
                            Do While i < FlexGrid.Rows.Count - 1
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            Loop
                            For j As Integer = 2 To row_actual - 1
                                FlexGrid.Rows(j).Selected = False
                            Next
                        Else
                            For j As Integer = 2 To i
                                FlexGrid.Rows(j).Selected = False
                            Next
                            i = row_actual + 1
                            Do While i < FlexGrid.Rows.Count - 1
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            Loop
                        End If
                    ElseIf e.KeyCode = Keys.PageUp Then
                        ' PageUp sets the block to run from row 2 down to the anchor. PageDown
                        ' sets it from the anchor to the row before the last. Rows on the other
                        ' side of the anchor are cleared.
                        For j As Integer = 2 To row_actual
                            FlexGrid.Rows(j).Selected = True
                        Next
                        For j As Integer = row_actual + 1 To FlexGrid.Rows.Count - 2
                            FlexGrid.Rows(j).Selected = False
                        Next
                    ElseIf e.KeyCode = Keys.PageDown Then
                        For j As Integer = 2 To row_actual - 1
                            FlexGrid.Rows(j).Selected = False
                        Next
                        For j As Integer = row_actual To FlexGrid.Rows.Count - 2
                            FlexGrid.Rows(j).Selected = True
                        Next
                    End If
                End If
            ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                ' Ctrl+Delete is swallowed, so the grid does nothing with it.
                If e.KeyCode = Keys.Delete Then
                    e.Handled = True
                ElseIf e.KeyCode = Keys.Up Then
                    e.Handled = True
                    ' Unlike Shift+Up, Ctrl+Up needs no existing row selection. The anchor row is
                    ' selected first, so the block search always starts on a selected row; the
                    ' rest is the Shift+Up algorithm.
                    FlexGrid.Rows(row_actual).Selected = True
                    Dim i As Integer = row_actual
                    Do While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                        i = i + 1
                    Loop
                    i = i - 1
                    If i = row_actual Then
                        i = row_actual
                        Do While i > 1 And FlexGrid.Rows(i).Selected
                            i = i - 1
                        Loop
                        If i > 1 Then
                            FlexGrid.Rows(i).Selected = True
                            i = i - 1
                            Do While i > 1
                                FlexGrid.Rows(i).Selected = False
                                i = i - 1
                            Loop
                            i = row_actual + 1
                            Do While i < FlexGrid.Rows.Count - 1
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            Loop
                        End If
                    Else
                        Do While i < FlexGrid.Rows.Count - 1
                            FlexGrid.Rows(i).Selected = False
                            i = i + 1
                        Loop
                        For j As Integer = 2 To row_actual - 1
                            FlexGrid.Rows(j).Selected = False
                        Next
                    End If
                ElseIf e.KeyCode = Keys.Down Then
                    e.Handled = True
                    ' Same as Shift+Down, again seeding the selection with the anchor. With
                    ' nothing else selected, a first Ctrl+Down selects the anchor and the row
                    ' below it.
                    FlexGrid.Rows(row_actual).Selected = True
                    Dim i As Integer = row_actual - 1
                    Do While i > 1 And FlexGrid.Rows(i).Selected
                        i = i - 1
                    Loop
                    i = i + 1
                    If i = row_actual Then
                        i = row_actual
                        Do While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                            i = i + 1
                        Loop
                        If i < FlexGrid.Rows.Count - 1 Then FlexGrid.Rows(i).Selected = True
                        i = i + 1
                        Do While i < FlexGrid.Rows.Count - 1
                            FlexGrid.Rows(i).Selected = False
                            i = i + 1
                        Loop
                        For j As Integer = 2 To row_actual - 1
                            FlexGrid.Rows(j).Selected = False
                        Next
                    Else
                        For j As Integer = 2 To i
                            FlexGrid.Rows(j).Selected = False
                        Next
                        i = row_actual + 1
                        Do While i < FlexGrid.Rows.Count - 1
                            FlexGrid.Rows(i).Selected = False
                            i = i + 1
                        Loop
                    End If
                ElseIf e.KeyCode = Keys.PageUp Then
                    ' These set the same ranges as the Shift forms, but also mark the key handled.
                    e.Handled = True
                    For j As Integer = 2 To row_actual
                        FlexGrid.Rows(j).Selected = True
                    Next
                    For j As Integer = row_actual + 1 To FlexGrid.Rows.Count - 2
                        FlexGrid.Rows(j).Selected = False
                    Next
                ElseIf e.KeyCode = Keys.PageDown Then
                    e.Handled = True
                    For j As Integer = 2 To row_actual - 1
                        FlexGrid.Rows(j).Selected = False
                    Next
                    For j As Integer = row_actual To FlexGrid.Rows.Count - 2
                        FlexGrid.Rows(j).Selected = True
                    Next
                End If
            Else
                ' Tab, Left, Right, Up and Down first drop any row or column selection, so a
                ' cursor move leaves no stale block behind. Tab from altura wraps to the ud column
                ' of the next row; on the last row the grid handles Tab itself.
                If e.KeyCode = Keys.Tab Then
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                    If FlexGrid.Col = FlexGrid.Cols("altura").Index Then
                        If FlexGrid.Row < FlexGrid.Rows.Count - 1 Then
                            e.Handled = True
                            FlexGrid.Row = FlexGrid.Row + 1
                            FlexGrid.Col = FlexGrid.Cols("ud").Index
                        End If
                    End If
                ElseIf e.KeyCode = Keys.Enter Then
                    ' Enter is re-sent as Tab, so it passes back through this handler and follows
                    ' the same wrap rule.
                    e.Handled = True
                    SendKeys.Send("{Tab}")
                ElseIf e.KeyCode = Keys.Delete Then 'Borra la selección de celdas
                    ' With no whole rows selected, Delete clears the selected cell range.
                    ' ActualizarCampo takes only the new value, so the cursor is moved onto each
                    ' visible, editable cell before the call, and hidden or read-only columns keep
                    ' their contents. NuevoCambio runs once before any cell is touched, and
                    ' afterwards the cursor returns to the range's top-left corner.
                    If FlexGrid.Rows.Selected.Count = 0 Then ' borra las celdas
                        NuevoCambio("frmGridC")
                        Dim clRange As CellRange = FlexGrid.Selection
                        For r As Integer = clRange.r1 To clRange.r2
                            FlexGrid.Row = r
                            For c As Integer = clRange.c1 To clRange.c2
                                If FlexGrid.Cols(c).Visible And FlexGrid.Cols(c).AllowEditing Then
                                    FlexGrid.Col = c
                                    ActualizarCampo("")
                                End If
                            Next
                        Next
                        FlexGrid.Row = clRange.r1
                        FlexGrid.Col = clRange.c1
                    Else
                        ' Whole rows are selected, so the rows themselves are handed to
                        ' EliminarSeleccion.
                        EliminarSeleccion(True)
                    End If
                ElseIf e.KeyCode = Keys.Home Then
                    ' Home is consumed and goes to descripcion instead of the grid's own Home
                    ' target.
                    e.Handled = True
                    FlexGrid.Col = FlexGrid.Cols("descripcion").Index
                ElseIf e.KeyCode = Keys.Left Then
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                    ' Left on descripcion wraps to the end of the previous row. This method does
                    ' not handle the {End} keystroke, so the grid's own End handling finishes the
                    ' move. On row 2 the key is just swallowed.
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
                    ' Right on parcial wraps to descripcion on the next row. On the last row the
                    ' grid keeps the key.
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
                    ' Down and Up are not marked handled, so the grid still moves the cursor.
                    ' These checks scroll one row early when the cursor nears the visible edge,
                    ' keeping a margin, unless resolucion_inferior is set. Up never scrolls while
                    ' the cursor is on row 2.
                    If FlexGrid.Row = FlexGrid.BottomRow - 2 Then
                        If Not resolucion_inferior Then
                            FlexGrid.TopRow = FlexGrid.TopRow + 1
                        End If
                    End If
                ElseIf e.KeyCode = Keys.Up Then
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                    If FlexGrid.Row = FlexGrid.TopRow + 1 Then
                        If FlexGrid.Row > 2 Then
                            If Not resolucion_inferior Then
                                FlexGrid.TopRow = FlexGrid.TopRow - 1
                            End If
                        End If
                    End If
                ElseIf e.KeyCode = Keys.F2 Or e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Back Then
                    'su función es la de iniciar una edición
                    If FlexGrid.Cols(FlexGrid.Col).AllowEditing Then FlexGrid.StartEditing()
                ElseIf e.KeyCode = Keys.F9 Then
                    ' F9, F11 and F12 hand off to SubirNivel, VerAnterior and VerSiguiente, while
                    ' F10 is only marked handled.
                    SubirNivel()
                ElseIf e.KeyCode = Keys.F10 Then
                    e.Handled = True
                ElseIf e.KeyCode = Keys.F11 Then
                    VerAnterior()
                ElseIf e.KeyCode = Keys.F12 Then
                    VerSiguiente()
                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged with the form and handler name and are not rethrown. Any
            ' selection or cursor changes made before the failure stay in place.
            AddLogReload("frmGridC", "FlexGrid_KeyDown", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies to keys pressed in an open cell editor. It repeats the Tab-from-altura wrap and the
    ''' Enter-as-Tab rule from KeyDown.
    ''' </summary>
    Private Sub FlexGrid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles FlexGrid.KeyDownEdit
        Try
            ' Shift is excluded, so Shift+Tab keeps the grid's default backward move from inside
            ' the editor.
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
            AddLogReload("frmGridC", "FlexGrid_KeyDownEdit", ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_LeaveEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.LeaveEdit
        Try
            ' Columns after descripcion are treated as numeric. Non-empty editor text goes through
            ' TDec and is written back with ToString, so it is stored in the format that
            ' conversion produces, and empty text stays empty. The column is taken from
            ' col_actual, not from e.Col.
            If col_actual > FlexGrid.Cols("descripcion").Index Then
                If Not IsNothing(FlexGrid.Editor) Then If FlexGrid.Editor.Text <> "" Then FlexGrid.Editor.Text = TDec(FlexGrid.Editor.Text).ToString
            End If
            ' Ending an edit clears the editing flag and turns Cut, Copy and Paste back on in the
            ' main form's menu.
            editando_celda = False
            frmMain.mnuEditCut.Enabled = True
            frmMain.mnuEditCopy.Enabled = True
            frmMain.mnuEditPaste.Enabled = True
        Catch ex As Exception
            AddLogReload("frmGridC", "FlexGrid_LeaveEdit", ex.Message)
        End Try
    End Sub

#End Region
End Class
