Partial Public Class frmSpecialView
    Inherits System.Windows.Forms.Form

#Region "Variables"

    ''' <summary>
    ''' Anchor row for Shift and Ctrl selection. Up and Down set e.Handled, so the cursor does not
    ''' move and the anchor stays put while the block grows or shrinks around it.
    ''' </summary>
    Dim row_actual As Integer
    Dim editando_celda As Boolean
    ''' <summary>
    ''' AfterEdit compares the cell's new display text with this value. An equal value means nothing
    ''' is saved.
    ''' </summary>
    Dim texto_anterior As String
    Friend WithEvents FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid

#End Region


#Region "Eventos de la grilla"

    ''' <summary>
    ''' Saves only when the displayed text differs from texto_anterior. Leaving a cell unchanged
    ''' does not call ActualizarCampo.
    ''' </summary>
    Private Sub FlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.AfterEdit

        Dim texto As String = FlexGrid.GetDataDisplay(FlexGrid.Row, FlexGrid.Col)
        If texto = texto_anterior Then Exit Sub

        ActualizarCampo(texto)

    End Sub

    Private Sub FlexGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.BeforeEdit
        ' Row 0 is never edited. The selection loops below also treat row 1 as the first data row.
        If FlexGrid.Row < 1 Then e.Cancel = True
    End Sub

    Private Sub FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyDown
        If My.Computer.Keyboard.ShiftKeyDown Then

            If e.KeyCode = Keys.Tab Then

                ' Shift+Tab from codigo goes to precio on the row above. On row 1 the key is
                ' swallowed and the cursor stays.
                If FlexGrid.Col = FlexGrid.Cols("codigo").Index Then
                    e.Handled = True
                    If FlexGrid.Row > 1 Then
                        FlexGrid.Col = FlexGrid.Cols("precio").Index
                        FlexGrid.Row = (FlexGrid.Row - 1)
                    End If
                End If

            Else

                ' SHIFT + FLECHAS (SELECCION DE FILAS)
                '-------------------------------------
                If FlexGrid.Rows.Selected.Count > 0 Then
                    ' Shift+Up. First find the last row of the selected block that starts at the
                    ' anchor. If the block does not reach below the anchor, extend it one row
                    ' above its top. Otherwise drop its bottom row.
                    If e.KeyCode = Keys.Up Then

                        e.Handled = True

                        Dim i As Integer
                        i = row_actual

                        While (i < FlexGrid.Rows.Count AndAlso FlexGrid.Rows(i).Selected)
                            i = i + 1
                        End While

                        i = i - 1

                        ' The block has no rows below the anchor. Walk up past the selected rows,
                        ' select the first unselected one, then clear everything outside the new
                        ' block.
                        If i = row_actual Then
                            i = row_actual
                            While (i > 1 And FlexGrid.Rows(i).Selected)
                                i = i - 1
                            End While

                            If i > 1 Then
                                FlexGrid.Rows(i).Selected = True
                                i = i - 1

                                While (i > 1)
                                    FlexGrid.Rows(i).Selected = False
                                    i = i - 1
                                End While

                                i = row_actual + 1
                                While (i < FlexGrid.Rows.Count)
                                    FlexGrid.Rows(i).Selected = False
                                    i = i + 1
                                End While
                            End If

                        Else

                            ' Shrink from the bottom. Clearing from the block's last row onward
                            ' removes one row. For example, anchor 5 with rows 5 to 7 selected
                            ' leaves rows 5 and 6.
                            While (i < FlexGrid.Rows.Count)
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            End While

                            For i = 1 To row_actual - 1
                                FlexGrid.Rows(i).Selected = False
                            Next

                        End If

                    ElseIf e.KeyCode = Keys.Down Then

                        ' Shift+Down mirrors Shift+Up. Find the top of the selected block ending
                        ' at the anchor. If nothing is selected above the anchor, extend downward;
                        ' otherwise drop the top row.
                        e.Handled = True

                        Dim i As Integer
                        i = row_actual - 1
                        While (i > 1 And FlexGrid.Rows(i).Selected)
                            i = i - 1
                        End While

                        i = i + 1

                        If i = row_actual Then
                            i = row_actual
                            While (i < FlexGrid.Rows.Count AndAlso FlexGrid.Rows(i).Selected)
                                i = i + 1
                            End While

                            If i < FlexGrid.Rows.Count Then FlexGrid.Rows(i).Selected = True
                            i = i + 1

                            While (i < FlexGrid.Rows.Count)
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            End While

                            For i = 1 To row_actual - 1
                                FlexGrid.Rows(i).Selected = False
                            Next

                        Else

                            ' Clears rows 1 through the block's top row. For example, anchor 5
                            ' with rows 3 to 5 selected finds top row 3 and leaves rows 4 and 5.
                            For i = 1 To i
                                FlexGrid.Rows(i).Selected = False
                            Next

                            i = row_actual + 1
                            While (i < FlexGrid.Rows.Count)
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            End While
                        End If

                    ElseIf e.KeyCode = Keys.PageUp Then

                        ' Selects every row from 1 to the anchor. Handled is not set, so the
                        ' grid's own PageUp handling still runs afterwards.
                        For i As Integer = 1 To row_actual
                            FlexGrid.Rows(i).Selected = True
                        Next
                        For i As Integer = (row_actual + 1) To (FlexGrid.Rows.Count - 1)
                            FlexGrid.Rows(i).Selected = False
                        Next

                    ElseIf e.KeyCode = Keys.PageDown Then

                        ' Selects from the anchor to the last row. As with PageUp, the grid's
                        ' default key handling still runs.
                        For i As Integer = 1 To (row_actual - 1)
                            FlexGrid.Rows(i).Selected = False
                        Next
                        For i As Integer = row_actual To (FlexGrid.Rows.Count - 1)
                            FlexGrid.Rows(i).Selected = True
                        Next
                    End If
                End If

            End If

        ElseIf My.Computer.Keyboard.CtrlKeyDown Then

            If e.KeyCode = Keys.Delete Then

                ' Ctrl+Delete is swallowed and does nothing else.
                e.Handled = True

                ' CTRL + FLECHAS (SELECCION DE FILAS)
                '-------------------------------------

            ElseIf e.KeyCode = Keys.Up Then

                e.Handled = True
                ' The anchor is selected first, so Ctrl+arrows work with no prior selection. The
                ' rest follows the Shift+Up logic.
                FlexGrid.Rows(row_actual).Selected = True

                Dim i As Integer
                i = row_actual
                While (i < FlexGrid.Rows.Count AndAlso FlexGrid.Rows(i).Selected)
                    i = i + 1
                End While

                i = i - 1
                If i = row_actual Then
                    i = row_actual
                    While (i > 1 And FlexGrid.Rows(i).Selected)
                        i = i - 1
                    End While

                    If i > 1 Then
                        FlexGrid.Rows(i).Selected = True
                        i = i - 1
                        While (i > 1)
                            FlexGrid.Rows(i).Selected = False
                            i = i - 1
                        End While

                        i = row_actual + 1
                        While (i < FlexGrid.Rows.Count)
                            FlexGrid.Rows(i).Selected = False
                            i = i + 1
                        End While
                    End If

                Else

                    While (i < FlexGrid.Rows.Count)
                        FlexGrid.Rows(i).Selected = False
                        i = i + 1
                    End While

                    For i = 1 To row_actual - 1
                        FlexGrid.Rows(i).Selected = False
                    Next

                End If

            ElseIf e.KeyCode = Keys.Down Then

                e.Handled = True
                ' The anchor is selected first, then the Shift+Down logic runs. This upward walk
                ' may reach row 1.
                FlexGrid.Rows(row_actual).Selected = True

                Dim i As Integer
                i = row_actual - 1
                While (i > 0 And FlexGrid.Rows(i).Selected)
                    i = i - 1
                End While

                i = i + 1
                If i = row_actual Then
                    i = row_actual
                    While (i < FlexGrid.Rows.Count AndAlso FlexGrid.Rows(i).Selected)
                        i = i + 1
                    End While

                    If i < FlexGrid.Rows.Count Then FlexGrid.Rows(i).Selected = True
                    i = i + 1
                    While (i < FlexGrid.Rows.Count)
                        FlexGrid.Rows(i).Selected = False
                        i = i + 1
                    End While

                    For i = 1 To row_actual - 1
                        FlexGrid.Rows(i).Selected = False
                    Next

                Else

                    For i = 1 To i
                        FlexGrid.Rows(i).Selected = False
                    Next
                    i = row_actual + 1
                    While (i < FlexGrid.Rows.Count)
                        FlexGrid.Rows(i).Selected = False
                        i = i + 1
                    End While

                End If

            ElseIf e.KeyCode = Keys.PageUp Then

                e.Handled = True

                For i As Integer = 1 To row_actual
                    FlexGrid.Rows(i).Selected = True
                Next
                For i As Integer = (row_actual + 1) To (FlexGrid.Rows.Count - 1)
                    FlexGrid.Rows(i).Selected = False
                Next

            ElseIf e.KeyCode = Keys.PageDown Then

                e.Handled = True

                For i As Integer = 1 To (row_actual - 1)
                    FlexGrid.Rows(i).Selected = False
                Next
                For i As Integer = row_actual To (FlexGrid.Rows.Count - 1)
                    FlexGrid.Rows(i).Selected = True
                Next

            End If

        Else

            If e.KeyCode = Keys.Tab Then

                ' Any plain Tab drops row and column selections before moving.
                DeseleccionarFilas() : DeseleccionarColumnas()
                ' Tab from precio wraps to codigo on the next row. Tab in other columns is left to
                ' the grid.
                If FlexGrid.Col = FlexGrid.Cols("precio").Index Then
                    If FlexGrid.Row < FlexGrid.Rows.Count Then
                        e.Handled = True
                        FlexGrid.Row = (FlexGrid.Row + 1)
                        FlexGrid.Col = FlexGrid.Cols("codigo").Index
                    End If
                End If

            ElseIf e.KeyCode = Keys.Enter Then

                ' ENTER
                ' -------------------------------------

                e.Handled = True
                ' Enter is turned into Tab, so it follows the same codigo, precio, next-row path.
                ' The keystroke is queued and handled after this event returns.
                SendKeys.Send("{Tab}")

            ElseIf e.KeyCode = Keys.Home Then

                'HOME
                '-------------------------------------

                e.Handled = True
                FlexGrid.Col = FlexGrid.Cols("codigo").Index

            ElseIf e.KeyCode = Keys.Left Then
                DeseleccionarFilas() : DeseleccionarColumnas()
                If FlexGrid.Col = FlexGrid.Cols("codigo").Index Then
                    e.Handled = True
                    If FlexGrid.Row > 1 Then
                        FlexGrid.Row = (FlexGrid.Row - 1)
                        ' The queued End keystroke is processed after this handler returns, so it
                        ' acts on the row just moved to.
                        SendKeys.Send("{End}")
                    End If
                End If

            ElseIf e.KeyCode = Keys.Right Then

                DeseleccionarFilas() : DeseleccionarColumnas()
                If FlexGrid.Col = FlexGrid.Cols("precio").Index Then
                    If FlexGrid.Row < FlexGrid.Rows.Count Then
                        e.Handled = True
                        FlexGrid.Row = (FlexGrid.Row + 1)
                        FlexGrid.Col = FlexGrid.Cols("codigo").Index
                    End If
                End If

            ElseIf e.KeyCode = Keys.Down Then

                DeseleccionarFilas() : DeseleccionarColumnas()
                ' Scrolls one row when the cursor is two rows above BottomRow, which keeps it away
                ' from the bottom edge. This is skipped when resolucion_inferior is set.
                If FlexGrid.Row = FlexGrid.BottomRow - 2 Then
                    If Not resolucion_inferior Then
                        FlexGrid.TopRow = FlexGrid.TopRow + 1
                    End If
                End If

            ElseIf e.KeyCode = Keys.Up Then

                DeseleccionarFilas() : DeseleccionarColumnas()
                ' Scrolls up one row when the cursor is just below TopRow. It never scrolls above
                ' row 1.
                If FlexGrid.Row = (FlexGrid.TopRow + 1) Then
                    If FlexGrid.Row > 1 Then
                        If Not resolucion_inferior Then
                            FlexGrid.TopRow = FlexGrid.TopRow - 1
                        End If
                    End If
                End If

            ElseIf e.KeyCode = Keys.F2 Or e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Back Then

                ' Editing starts only in columns that allow it. Other columns ignore these keys.
                If FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
                    FlexGrid.StartEditing()
                End If
            End If
        End If

    End Sub

    Private Sub FlexGrid_LeaveEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.LeaveEdit

        If FlexGrid.Col = FlexGrid.Cols("precio").Index Then

            If Not IsNothing(FlexGrid.Editor) Then
                If FlexGrid.Editor.Text <> "" Then
                    ' Normalizes the price through Decimal using the current culture, so "007"
                    ' becomes "7". Empty text is left as is. Non-numeric text makes CDec throw.
                    FlexGrid.Editor.Text = CDec(FlexGrid.Editor.Text).ToString
                End If
            End If
        End If

        editando_celda = False

        ' Cut, Copy and Paste on frmMain are turned back on whenever an edit ends.
        frmMain.mnuEditCut.Enabled = True
        frmMain.mnuEditCopy.Enabled = True
        frmMain.mnuEditPaste.Enabled = True

    End Sub

#End Region

End Class
