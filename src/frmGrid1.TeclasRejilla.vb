' Handles keyboard navigation, row selection, cell clearing and row deletion for FlexGrid, using
' the row_actual field as the selection anchor and helper routines defined elsewhere in the class.
' One KeyDown handler branches on the live modifier state: Shift first, then Ctrl, then plain
' keys, so Shift+Ctrl combinations follow the Shift rules. Data rows start at row 2. The selection
' loops stop one row short of Rows.Count - 1, while cursor moves can reach that last row. Several
' branches queue more keys with SendKeys, which may come back through this same handler after it
' returns.
Partial Public Class frmGrid1

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Setting e.Handled stops the grid's own processing of the key. Branches that leave it unset
    ''' let the grid act on the key as well, after the code here has run.
    ''' </summary>
    Private Sub FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyDown

        Dim i As Integer

        ' Reads the keyboard state through My.Computer.Keyboard at the time the event is
        ' processed, not through e.Modifiers.
        If My.Computer.Keyboard.ShiftKeyDown Then

            If e.KeyCode = Keys.Tab Then
                ' Shift+Tab on the codigo column wraps to the last visible column of the row
                ' above. On row 2 the key is still consumed, so the cursor stays where it is.
                If FlexGrid.Col = FlexGrid.Cols.Item("codigo").Index Then
                    e.Handled = True
                    If FlexGrid.Row > 2 Then
                        ' Scans from the rightmost column so that hidden trailing columns are
                        ' skipped.
                        For i = FlexGrid.Cols.Count - 1 To 0 Step -1
                            If FlexGrid.Cols.Item(i).Visible Then
                                FlexGrid.Col = i
                                Exit For
                            End If
                        Next
                        FlexGrid.Row = FlexGrid.Row - 1
                    End If
                End If

            ElseIf FlexGrid.Rows.Selected.Count > 0 Then

                ' Shift+Up treats row_actual as an anchor. If the selected block reaches below the
                ' anchor, its bottom row is dropped; otherwise one row is added above the block.
                If e.KeyCode = Keys.Up Then
                    e.Handled = True
                    ' Walks down through consecutive selected rows. After the step back, i is the
                    ' last selected row of the block that starts at row_actual.
                    i = row_actual
                    Do While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                        i = i + 1
                    Loop
                    i = i - 1
                    ' Example: with row_actual = 5 and rows 4 and 5 selected, i comes back as 5.
                    ' The upward walk then stops at unselected row 3, which is selected, giving
                    ' rows 3 to 5.
                    If i = row_actual Then
                        i = row_actual
                        Do While i > 1 And FlexGrid.Rows(i).Selected
                            i = i - 1
                        Loop
                        ' If the walk reaches row 1, the block already starts at row 2 and nothing
                        ' changes.
                        If i > 1 Then
                            FlexGrid.Rows(i).Selected = True
                            i = i - 1
                            ' Clearing rows above the new top row and below the anchor leaves a
                            ' single contiguous block.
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
                        ' Example: with row_actual = 5 and rows 5 to 7 selected, i is 7. Clearing
                        ' from row 7 onward leaves rows 5 and 6, and the loop below clears any
                        ' rows before the anchor.
                        Do While i < FlexGrid.Rows.Count - 1
                            FlexGrid.Rows(i).Selected = False
                            i = i + 1
                        Loop
                        For i = 2 To row_actual - 1
                            FlexGrid.Rows(i).Selected = False
                        Next
                    End If

                ElseIf e.KeyCode = Keys.Down Then
                    ' Shift+Down mirrors Shift+Up. If the block reaches above row_actual, its top
                    ' row is dropped; otherwise one row is added below the block.
                    e.Handled = True
                    ' Walks up through consecutive selected rows. After the step forward, i is the
                    ' first selected row of the block that ends at row_actual.
                    i = row_actual - 1
                    Do While i > 1 And FlexGrid.Rows(i).Selected
                        i = i - 1
                    Loop
                    i = i + 1
                    If i = row_actual Then
                        i = row_actual
                        Do While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                            i = i + 1
                        Loop
                        ' The row after the block is selected only when it is not row Rows.Count -
                        ' 1, so the selection never grows onto the last row.
                        If (i < FlexGrid.Rows.Count - 1) Then FlexGrid.Rows(i).Selected = True
                        i = i + 1
                        Do While i < FlexGrid.Rows.Count - 1
                            FlexGrid.Rows(i).Selected = False
                            i = i + 1
                        Loop
                        For i = 2 To row_actual - 1
                            FlexGrid.Rows(i).Selected = False
                        Next
                    Else
                        ' The loop's upper bound is read once, before i is reused as the counter,
                        ' so rows 2 through the block's first row are cleared. Example: row_actual
                        ' = 6 with rows 4 to 6 selected clears rows 2 to 4 and leaves rows 5 and
                        ' 6.
                        For i = 2 To i
                            FlexGrid.Rows(i).Selected = False
                        Next
                        i = row_actual + 1
                        Do While i < FlexGrid.Rows.Count - 1
                            FlexGrid.Rows(i).Selected = False
                            i = i + 1
                        Loop
                    End If

                ElseIf e.KeyCode = Keys.PageUp Then
                    ' Shift+PageUp selects every data row from 2 to the anchor and clears the rows
                    ' after it. Handled stays unset, so the grid also processes PageUp.
                    For i = 2 To row_actual
                        FlexGrid.Rows(i).Selected = True
                    Next
                    For i = row_actual + 1 To FlexGrid.Rows.Count - 2
                        FlexGrid.Rows(i).Selected = False
                    Next
                ElseIf e.KeyCode = Keys.PageDown Then
                    ' Shift+PageDown selects from the anchor to the row before the last one and
                    ' clears the rows before the anchor.
                    For i = 2 To row_actual - 1
                        FlexGrid.Rows(i).Selected = False
                    Next
                    For i = row_actual To FlexGrid.Rows.Count - 2
                        FlexGrid.Rows(i).Selected = True
                    Next
                End If
            End If

        ElseIf My.Computer.Keyboard.CtrlKeyDown Then

            ' Ctrl+Delete is consumed, so only an unmodified Delete removes rows or blanks cells.
            If e.KeyCode = Keys.Delete Then
                e.Handled = True
            ElseIf e.KeyCode = Keys.Up Then
                e.Handled = True
                ' Ctrl+Up follows the Shift+Up rules but selects the anchor row first, so it works
                ' even when no row is selected yet.
                FlexGrid.Rows(row_actual).Selected = True
                i = row_actual
                Do While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                    i = i + 1
                Loop
                i = i - 1
                If i = row_actual Then
                    i = row_actual
                    Do While i > 1 And FlexGrid.Rows(i).Selected
                        i = i - 1
                    Loop
                    If (i > 1) Then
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
                    For i = 2 To row_actual - 1
                        FlexGrid.Rows(i).Selected = False
                    Next
                End If

            ElseIf e.KeyCode = Keys.Down Then
                e.Handled = True
                ' Selecting the anchor first gives the Shift+Down logic a block to extend or
                ' shrink even with no prior selection.
                FlexGrid.Rows(row_actual).Selected = True
                i = row_actual - 1
                Do While i > 1 And FlexGrid.Rows(i).Selected
                    i = i - 1
                Loop
                i = i + 1
                If i = row_actual Then
                    i = row_actual
                    Do While i < FlexGrid.Rows.Count - 1 And FlexGrid.Rows(i).Selected
                        i = i + 1
                    Loop
                    If (i < FlexGrid.Rows.Count - 1) Then FlexGrid.Rows(i).Selected = True
                    i = i + 1
                    Do While i < FlexGrid.Rows.Count - 1
                        FlexGrid.Rows(i).Selected = False
                        i = i + 1
                    Loop
                    For i = 2 To row_actual - 1
                        FlexGrid.Rows(i).Selected = False
                    Next
                Else
                    ' As in the Shift case, the bound is fixed at the block's first selected row
                    ' before i is overwritten.
                    For i = 2 To i
                        FlexGrid.Rows(i).Selected = False
                    Next
                    i = row_actual + 1
                    Do While i < FlexGrid.Rows.Count - 1
                        FlexGrid.Rows(i).Selected = False
                        i = i + 1
                    Loop
                End If

            ElseIf e.KeyCode = Keys.PageUp Then
                e.Handled = True
                ' Ctrl+PageUp and Ctrl+PageDown match the Shift versions but also consume the key.
                For i = 2 To row_actual
                    FlexGrid.Rows(i).Selected = True
                Next
                For i = row_actual + 1 To FlexGrid.Rows.Count - 2
                    FlexGrid.Rows(i).Selected = False
                Next
            ElseIf e.KeyCode = Keys.PageDown Then
                e.Handled = True
                For i = 2 To row_actual - 1
                    FlexGrid.Rows(i).Selected = False
                Next
                For i = row_actual To FlexGrid.Rows.Count - 2
                    FlexGrid.Rows(i).Selected = True
                Next
            ElseIf e.KeyCode = Keys.End Then
                e.Handled = True

                ' Moves to row Rows.Count - 2, the last row the selection loops work on.
                FlexGrid.Row = FlexGrid.Rows.Count - 2
            End If

        Else
            If e.KeyCode = Keys.Enter Then

                Dim col As Integer
                col = FlexGrid.Col
                DeseleccionarFilas()

                ' In the imp_real, imp_cert and imp_tipo columns, Enter is left to the grid. In
                ' every other column it is consumed and replaced by queued keys.
                If Not col = FlexGrid.Cols.Item("imp_real").Index And Not col = FlexGrid.Cols.Item("imp_cert").Index And Not col = FlexGrid.Cols.Item("imp_tipo").Index Then
                    If col = FlexGrid.Cols.Item("uso").Index Or col = FlexGrid.Cols.Item("porcentaje").Index Then
                        e.Handled = True
                        ' The queued Esc, Tab and Home are processed after this handler returns.
                        ' If they reach the grid, Home lands in the Home branch below, which puts
                        ' the cursor on the codigo column.
                        SendKeys.Send("{Esc}")
                        SendKeys.Send("{Tab}")
                        SendKeys.Send("{Home}")
                    Else
                        e.Handled = True
                        ' The queued Tab passes through the Right/Tab branch below. On the last
                        ' visible column, that branch wraps to the next row's codigo column.
                        SendKeys.Send("{Tab}")
                    End If
                End If

            ElseIf e.KeyCode = Keys.Delete Then
                ' With no whole rows selected, Delete on the codigo column deletes the rows
                ' covered by the cell range. In any other column it blanks the editable cells of
                ' that range instead.
                If FlexGrid.Rows.Selected.Count = 0 Then
                    Dim col As Integer
                    col = FlexGrid.Col
                    If col = FlexGrid.Cols.Item("codigo").Index Then
                        ' Marking the range's rows as selected puts the grid in the same state as
                        ' the final Else branch, which makes the same EliminarSeleccion(True)
                        ' call.
                        For i = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                            FlexGrid.Rows(i).Selected = True
                        Next

                        Try
                            ' A failure is written to the log with the handler's name and shown in
                            ' a message box, so it does not propagate out of the key event.
                            EliminarSeleccion(True)
                        Catch ex As Exception
                            AddLog("frmGrid1.FlexGrid_KeyDown: " & ex.Message)
                            MessageBox.Show("Error eliminando filas. Consulte al servicio técnico.")
                        End Try
                    Else
                        Try
                            ' NuevoCambio is called once before the loop, not once per cleared
                            ' cell.
                            NuevoCambio("frmGrid1")
                            With FlexGrid.Selection
                                For i = .r1 To .r2
                                    ' ActualizarCampo receives only the new value, so the cursor
                                    ' is moved onto each cell in turn. Hidden columns and columns
                                    ' that do not allow editing are skipped.
                                    FlexGrid.Row = i
                                    For j As Integer = .c1 To .c2
                                        If FlexGrid.Cols.Item(j).Visible And FlexGrid.Cols.Item(j).AllowEditing Then
                                            FlexGrid.Col = j
                                            ' No cell in the last grid row is written.
                                            If i < FlexGrid.Rows.Count - 1 Then ActualizarCampo("")
                                        End If
                                    Next
                                Next
                                ' Once the loop finishes, the cursor returns to the top-left cell
                                ' of the range.
                                FlexGrid.Row = .r1
                                FlexGrid.Col = .c1
                            End With

                        Catch ex As Exception
                            AddLog("frmGrid1.FlexGrid_KeyDown: " & ex.Message)
                            MessageBox.Show("Error eliminando datos. Consulte al servicio técnico.")
                        End Try
                    End If
                Else
                    Try
                        EliminarSeleccion(True)
                    Catch ex As Exception
                        AddLog("frmGrid1.FlexGrid_KeyDown: " & ex.Message)
                        MessageBox.Show("Error eliminando filas. Consulte al servicio técnico.")
                    End Try
                End If

            ElseIf e.KeyCode = Keys.Home Then

                e.Handled = True
                FlexGrid.Col = FlexGrid.Cols.Item("codigo").Index
                ' LeftCol is reset only when a horizontal scroll bar is shown, which scrolls the
                ' view back to the first column.
                If FlexGrid.ScrollBarsVisible = ScrollBars.Both Or FlexGrid.ScrollBarsVisible = ScrollBars.Horizontal Then FlexGrid.LeftCol = 0

            ElseIf e.KeyCode = Keys.Left Then
                DeseleccionarFilas()
                DeseleccionarColumnas()
                ' Left on the codigo column wraps to the previous row. The queued End has no
                ' plain-key branch here, so the grid handles it.
                If FlexGrid.Col = FlexGrid.Cols.Item("codigo").Index Then
                    e.Handled = True
                    If FlexGrid.Row > 2 Then
                        FlexGrid.Row = FlexGrid.Row - 1
                        SendKeys.Send("{End}")
                    End If
                End If

            ElseIf e.KeyCode = Keys.Right Or e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Enter Then
                DeseleccionarFilas()
                DeseleccionarColumnas()
                ' Right or Tab on the last visible column moves to the codigo column of the next
                ' row. On the last row, or in any other column, the key is left for the grid to
                ' handle.
                Dim col_visible_final As Integer = 0
                ' All columns, including those off screen, are considered when finding the final
                ' visible column.
                For i = 0 To FlexGrid.Cols.Count - 1
                    If FlexGrid.Cols.Item(i).Visible Then col_visible_final = i
                Next
                If FlexGrid.Col = col_visible_final Then
                    If FlexGrid.Row < FlexGrid.Rows.Count - 1 Then
                        e.Handled = True
                        FlexGrid.Row = FlexGrid.Row + 1
                        FlexGrid.Col = FlexGrid.Cols.Item("codigo").Index
                    End If
                End If

            ElseIf e.KeyCode = Keys.Down Then
                DeseleccionarFilas()
                DeseleccionarColumnas()
                ' When the cursor is two rows above BottomRow, the view scrolls down one row
                ' unless resolucion_inferior is set. Handled stays unset, so the grid still moves
                ' the cursor down.
                If FlexGrid.Row = FlexGrid.BottomRow - 2 Then
                    If Not resolucion_inferior Then
                        FlexGrid.TopRow = FlexGrid.TopRow + 1
                    End If
                End If

            ElseIf e.KeyCode = Keys.Up Then

                DeseleccionarFilas()
                DeseleccionarColumnas()
                ' Up from row 2 wraps to row Rows.Count - 1.
                If FlexGrid.Row = 2 Then
                    e.Handled = True
                    FlexGrid.Row = FlexGrid.Rows.Count - 1
                Else
                    ' When the cursor is just below TopRow and past row 2, the view scrolls up one
                    ' row before the grid moves the cursor, unless resolucion_inferior is set.
                    If FlexGrid.Row = FlexGrid.TopRow + 1 Then
                        If FlexGrid.Row > 2 Then
                            If Not resolucion_inferior Then
                                FlexGrid.TopRow = FlexGrid.TopRow - 1
                            End If
                        End If
                    End If
                End If

            ElseIf e.KeyCode = Keys.F2 Or e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Back Then
                ' F2, F4 and Backspace start editing only in columns that allow editing, and the
                ' key is not consumed.
                If FlexGrid.Cols.Item(FlexGrid.Col).AllowEditing Then
                    FlexGrid.StartEditing()
                End If
            ElseIf e.KeyCode = Keys.F9 Then
                ' F9, F11 and F12 leave Handled unset, whereas F10 consumes its key before calling
                ' BajarNivel.
                SubirNivel()
            ElseIf e.KeyCode = Keys.F10 Then
                e.Handled = True
                BajarNivel()
            ElseIf e.KeyCode = Keys.F11 Then
                VerAnteriorCapitulo()
            ElseIf e.KeyCode = Keys.F12 Then
                VerSiguienteCapitulo()
            End If
        End If
    End Sub

End Class
