' Keyboard handling for the form's FlexGrid, written as part of the frmGrid2 class. One KeyDown
' handler turns Shift or Ctrl with arrow and page keys into a contiguous block of selected rows
' anchored on row_actual. It wraps Tab, Enter, Left and Right between the codigo and imp_real
' columns across rows, and routes Delete, F-keys and editing keys to other members of the form.
' The arrow and page selection loops treat row 2 as the first row they touch and stop before
' Rows.Count - 1. Plain navigation keys first call DeseleccionarFilas and DeseleccionarColumnas so
' row selections do not linger.
Imports System.Security.Cryptography.SHA1
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports BrateTo.modTools
Imports BrateTo.modVarTypes
Imports ADODB.Recordset

Partial Public Class frmGrid2
    Inherits System.Windows.Forms.Form

    Private Sub FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyDown
        Dim col As Integer
        Dim lastrow As Integer

        If My.Computer.Keyboard.ShiftKeyDown = True Then
            If e.KeyCode = Keys.Tab Then
                ' Shift+Tab in codigo is always swallowed and moves to imp_real on the previous
                ' row, the reverse of the Tab wrap below; on row 2 it stays put.
                If Me.FlexGrid.Col = Me.FlexGrid.Cols("codigo").Index Then
                    e.Handled = True
                    If Me.FlexGrid.Row > 2 Then
                        Me.FlexGrid.Col = Me.FlexGrid.Cols("imp_real").Index
                        Me.FlexGrid.Row -= 1
                    End If
                End If

            ElseIf Me.FlexGrid.Rows.Selected.Count > 0 Then
                ' Shift+Up only acts when some row is already selected: it grows the block upward
                ' by one row or, if the block reaches below row_actual, shrinks it by one from the
                ' bottom.
                If e.KeyCode = Keys.Up Then
                    e.Handled = True

                    ' lastrow walks down from row_actual while rows are selected and is then
                    ' stepped back one, ending on the lowest selected row of the block starting at
                    ' row_actual.
                    lastrow = row_actual
                    Do While lastrow < Me.FlexGrid.Rows.Count - 1 And Me.FlexGrid.Rows(lastrow).Selected
                        lastrow += 1
                    Loop
                    lastrow -= 1
                    ' Equal means the block does not reach below the anchor. Example: row_actual 5
                    ' with rows 4 and 5 selected; the upward walk stops at 3, which is selected,
                    ' then row 2 and rows from 6 are cleared, leaving 3 to 5.
                    If lastrow = row_actual Then
                        'De igual si no seleccionamos nada o bien si seleccionamos hacia abajo de la activa
                        lastrow = row_actual
                        Do While lastrow > 1 And Me.FlexGrid.Rows(lastrow).Selected
                            lastrow -= 1
                        Loop
                        ' If the walk reaches 1, the block already starts at row 2 and nothing
                        ' changes.
                        If lastrow > 1 Then
                            'seleccionamos hacia arriba.
                            Me.FlexGrid.Rows(lastrow).Selected = True
                            lastrow -= 1
                            Do While lastrow > 1
                                Me.FlexGrid.Rows(lastrow).Selected = False
                                lastrow -= 1
                            Loop

                            lastrow = row_actual + 1
                            Do While lastrow < Me.FlexGrid.Rows.Count - 1
                                Me.FlexGrid.Rows(lastrow).Selected = False
                                lastrow += 1
                            Loop
                        End If
                    Else
                        'Seleccionamos hacia arriba; 1º deseleccionamos desde lastrow hasta FlexGrid.Rows.Count - 1
                        Do While lastrow < Me.FlexGrid.Rows.Count - 1
                            Me.FlexGrid.Rows(lastrow).Selected = False
                            lastrow += 1
                        Loop
                        ' Shrinking case, e.g. row_actual 5 with 5 to 7 selected gives lastrow 7,
                        ' so rows from 7 are cleared, leaving 5 and 6; anything above the anchor
                        ' is cleared as well.
                        For i As Integer = 2 To row_actual - 1
                            Me.FlexGrid.Rows(i).Selected = False
                        Next i
                    End If
                ElseIf e.KeyCode = Keys.Down Then
                    e.Handled = True

                    ' Mirror of Shift+Up: lastrow walks up from the row above row_actual while
                    ' rows are selected, then steps forward, giving the top of the block ending at
                    ' row_actual, or row_actual itself when the row above is unselected.
                    lastrow = row_actual - 1
                    Do While lastrow > 1 And Me.FlexGrid.Rows(lastrow).Selected
                        lastrow -= 1
                    Loop

                    lastrow += 1
                    If lastrow = row_actual Then
                        'De igual si no seleccionamos nada o bien si seleccionamos hacia arriba de la activa
                        lastrow = row_actual
                        Do While lastrow < Me.FlexGrid.Rows.Count - 1 And Me.FlexGrid.Rows(lastrow).Selected
                            lastrow += 1
                        Loop
                        ' The first unselected row below the block is added unless it is the
                        ' Rows.Count - 1 row, so the block grows by one downward.
                        If lastrow < Me.FlexGrid.Rows.Count - 1 Then Me.FlexGrid.Rows(lastrow).Selected = True
                        'seleccionamos hacia abajo.
                        lastrow += 1
                        Do While lastrow < Me.FlexGrid.Rows.Count - 1
                            Me.FlexGrid.Rows(lastrow).Selected = False
                            lastrow += 1
                        Loop

                        For i As Integer = 2 To row_actual - 1
                            Me.FlexGrid.Rows(i).Selected = False
                        Next i
                    Else
                        ' The block reaches above the anchor, so it shrinks from the top. Example:
                        ' row_actual 6 with 4 to 6 selected gives lastrow 4; rows 2 to 4 are
                        ' cleared, leaving 5 and 6.
                        For i As Integer = 2 To lastrow
                            Me.FlexGrid.Rows(i).Selected = False
                        Next i
                        lastrow = row_actual + 1
                        Do While lastrow < Me.FlexGrid.Rows.Count - 1
                            Me.FlexGrid.Rows(lastrow).Selected = False
                            lastrow += 1
                        Loop
                    End If
                ElseIf e.KeyCode = Keys.PageUp Then
                    ' Shift+PageUp selects every row from 2 to row_actual and clears those below
                    ' up to Rows.Count - 2; e.Handled stays False here, so the grid also receives
                    ' the key.
                    For i As Integer = 2 To row_actual
                        Me.FlexGrid.Rows(i).Selected = True
                    Next i
                    For i As Integer = row_actual + 1 To Me.FlexGrid.Rows.Count - 2
                        Me.FlexGrid.Rows(i).Selected = False
                    Next i
                ElseIf e.KeyCode = Keys.PageDown Then
                    For i As Integer = 2 To row_actual - 1
                        Me.FlexGrid.Rows(i).Selected = False
                    Next i
                    ' Shift+PageDown is the mirror, selecting from row_actual to Rows.Count - 2
                    ' and clearing rows above it.
                    For i As Integer = row_actual To Me.FlexGrid.Rows.Count - 2
                        Me.FlexGrid.Rows(i).Selected = True
                    Next i
                End If
            End If
        ElseIf My.Computer.Keyboard.CtrlKeyDown = True Then
            ' Ctrl+Delete is swallowed, so neither the grid nor the plain Delete branch acts on
            ' it.
            If e.KeyCode = Keys.Delete Then
                e.Handled = True
                'Aquí no permitimos borrar los conceptos de las partidas y los presupuestos
            ElseIf e.KeyCode = Keys.Up Then
                e.Handled = True

                ' Unlike Shift+Up, the anchor row is marked selected first, so the walk starts on
                ' a selected row and the key works with no prior selection; the remaining steps
                ' repeat the Shift+Up logic.
                Me.FlexGrid.Rows(row_actual).Selected = True
                lastrow = row_actual
                Do While lastrow < Me.FlexGrid.Rows.Count - 1 And Me.FlexGrid.Rows(lastrow).Selected
                    lastrow += 1
                Loop
                lastrow -= 1
                If lastrow = row_actual Then
                    'De igual si no seleccionamos nada o bien si seleccionamos hacia abajo de la activa
                    lastrow = row_actual
                    Do While lastrow > 1 And Me.FlexGrid.Rows(lastrow).Selected
                        lastrow -= 1
                    Loop
                    If lastrow > 1 Then
                        'seleccionamos hacia arriba.
                        Me.FlexGrid.Rows(lastrow).Selected = True
                        lastrow -= 1
                        Do While lastrow > 1
                            Me.FlexGrid.Rows(lastrow).Selected = False
                            lastrow -= 1
                        Loop

                        lastrow = row_actual + 1
                        Do While lastrow < Me.FlexGrid.Rows.Count - 1
                            Me.FlexGrid.Rows(lastrow).Selected = False
                            lastrow += 1
                        Loop
                    End If
                Else
                    'Seleccionamos hacia arriba; 1º deseleccionamos desde lastrow hasta FlexGrid.Rows.Count - 1
                    Do While lastrow < Me.FlexGrid.Rows.Count - 1
                        Me.FlexGrid.Rows(lastrow).Selected = False
                        lastrow += 1
                    Loop
                    For i As Integer = 2 To row_actual - 1
                        Me.FlexGrid.Rows(i).Selected = False
                    Next i
                End If
            ElseIf e.KeyCode = Keys.Down Then
                e.Handled = True
                ' Same as Shift+Down, but with row_actual forced into the selection first.
                Me.FlexGrid.Rows(row_actual).Selected = True
                lastrow = row_actual - 1
                Do While lastrow > 1 And Me.FlexGrid.Rows(lastrow).Selected
                    lastrow -= 1
                Loop

                lastrow += 1
                If lastrow = row_actual Then
                    'De igual si no seleccionamos nada o bien si seleccionamos hacia arriba de la activa
                    lastrow = row_actual
                    Do While lastrow < Me.FlexGrid.Rows.Count - 1 And Me.FlexGrid.Rows(lastrow).Selected
                        lastrow += 1
                    Loop
                    If lastrow < Me.FlexGrid.Rows.Count - 1 Then Me.FlexGrid.Rows(lastrow).Selected = True
                    'seleccionamos hacia abajo.
                    lastrow += 1
                    Do While lastrow < Me.FlexGrid.Rows.Count - 1
                        Me.FlexGrid.Rows(lastrow).Selected = False
                        lastrow += 1
                    Loop

                    For i As Integer = 2 To row_actual - 1
                        Me.FlexGrid.Rows(i).Selected = False
                    Next i
                Else
                    For i As Integer = 2 To lastrow
                        Me.FlexGrid.Rows(i).Selected = False
                    Next i
                    lastrow = row_actual + 1
                    Do While lastrow < Me.FlexGrid.Rows.Count - 1
                        Me.FlexGrid.Rows(lastrow).Selected = False
                        lastrow += 1
                    Loop
                End If
            ElseIf e.KeyCode = Keys.PageUp Then
                ' Ctrl+PageUp and Ctrl+PageDown give the same range selection as with Shift, but
                ' mark the key handled.
                e.Handled = True
                For i As Integer = 2 To row_actual
                    Me.FlexGrid.Rows(i).Selected = True
                Next i
                For i As Integer = row_actual + 1 To Me.FlexGrid.Rows.Count - 2
                    Me.FlexGrid.Rows(i).Selected = False
                Next i
            ElseIf e.KeyCode = Keys.PageDown Then
                e.Handled = True
                For i As Integer = 2 To row_actual - 1
                    Me.FlexGrid.Rows(i).Selected = False
                Next i
                For i As Integer = row_actual To Me.FlexGrid.Rows.Count - 2
                    Me.FlexGrid.Rows(i).Selected = True
                Next i
            End If

        ElseIf e.KeyCode = Keys.Tab Then
            Me.DeseleccionarFilas()
            Me.DeseleccionarColumnas()

            ' At imp_real Tab wraps to codigo on the next row; on the Rows.Count - 1 row it is
            ' left to the grid's own Tab handling.
            If Me.FlexGrid.Col = Me.FlexGrid.Cols("imp_real").Index Then
                If Me.FlexGrid.Row < Me.FlexGrid.Rows.Count - 1 Then
                    e.Handled = True
                    Me.FlexGrid.Row += 1
                    Me.FlexGrid.Col = Me.FlexGrid.Cols("codigo").Index
                End If
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter becomes Tab in every column except imp_real, where Home is sent instead; the
            ' Home branch below then jumps to codigo on the same row.
            If Me.FlexGrid.Col <> Me.FlexGrid.Cols("imp_real").Index Then
                e.Handled = True
                SendKeys.Send("{Tab}")
            Else
                e.Handled = True
                SendKeys.Send("{Home}")
            End If
        ElseIf e.KeyCode = Keys.Delete Then
            ' With no whole rows selected, what Delete does depends on the current column.
            If Me.FlexGrid.Rows.Selected.Count = 0 Then
                'Seleccionadas celdas (no filas)
                Select Case Me.FlexGrid.Col
                    Case Me.FlexGrid.Cols("codigo").Index
                        ' In codigo, the rows spanned by the cell selection are marked selected,
                        ' so deleting a code removes those whole rows through EliminarSeleccion.
                        For i As Integer = Me.FlexGrid.Selection.r1 To Me.FlexGrid.Selection.r2
                            Me.FlexGrid.Rows(i).Selected = True
                        Next i
                        Try
                            Me.EliminarSeleccion(True)
                        Catch ex As Exception
                            AddLog("frmGrid2.FlexGrid_KeyDown: " & ex.Message)
                            MessageBox.Show("Error eliminando filas. Consulte al servicio técnico.")
                        End Try
                    Case Else
                        Try
                            ' In other columns one NuevoCambio call covers the whole clear, and
                            ' each visible, editable cell in the range gets an empty value.
                            ' ActualizarCampo receives only the value, so Row and Col are moved
                            ' onto each cell first.
                            NuevoCambio("frmGrid2")
                            With Me.FlexGrid.Selection
                                For j As Integer = .r1 To .r2
                                    Me.FlexGrid.Row = j
                                    For i As Integer = .c1 To .c2
                                        If Me.FlexGrid.Cols(i).Visible And Me.FlexGrid.Cols(i).AllowEditing Then
                                            Me.FlexGrid.Col = i
                                            Me.ActualizarCampo("")
                                        End If
                                    Next i
                                Next j
                                ' The cursor returns to the top-left cell of the cleared range.
                                Me.FlexGrid.Row = .r1
                                Me.FlexGrid.Col = .c1
                            End With
                        Catch ex As Exception
                            AddLog("frmGrid2.FlexGrid_KeyDown: " & ex.Message)
                            MessageBox.Show("Error eliminando los datos. Consulte al servicio técnico.")
                        End Try
                End Select

            Else
                'Eliminadas Filas
                Try
                    ' Rows already selected, for example by the Shift or Ctrl keys, are deleted
                    ' directly; failures are logged with AddLog and reported to the user.
                    EliminarSeleccion(True)
                Catch ex As Exception
                    AddLog("frmGrid2.FlexGrid_KeyDown: " & ex.Message)
                    MessageBox.Show("Error eliminando filas. Consulte al servicio técnico.")
                End Try
            End If
        ElseIf e.KeyCode = Keys.Home Then
            e.Handled = True
            Me.FlexGrid.Col = Me.FlexGrid.Cols("codigo").Index
        ElseIf e.KeyCode = Keys.Left Then
            Me.DeseleccionarFilas()
            Me.DeseleccionarColumnas()
            ' Left in codigo moves to the previous row and sends End, so the grid's own End
            ' handling runs there; on row 2 the key is swallowed.
            If Me.FlexGrid.Col = Me.FlexGrid.Cols("codigo").Index Then
                e.Handled = True
                If Me.FlexGrid.Row > 2 Then
                    Me.FlexGrid.Row -= 1
                    SendKeys.Send("{End}")
                End If
            End If

        ElseIf e.KeyCode = Keys.Right Then
            Me.DeseleccionarFilas()
            Me.DeseleccionarColumnas()
            ' Right in imp_real wraps to codigo on the next row, except on the Rows.Count - 1 row,
            ' where the grid handles it.
            If Me.FlexGrid.Col = Me.FlexGrid.Cols("imp_real").Index Then
                If Me.FlexGrid.Row < Me.FlexGrid.Rows.Count - 1 Then
                    e.Handled = True
                    Me.FlexGrid.Row += 1
                    Me.FlexGrid.Col = Me.FlexGrid.Cols("codigo").Index
                End If
            End If
        ElseIf e.KeyCode = Keys.Down Then
            Me.DeseleccionarFilas()
            Me.DeseleccionarColumnas()
            ' Down on the row two above BottomRow scrolls one row, keeping the cursor off the
            ' bottom edge, unless resolucion_inferior is set.
            If Me.FlexGrid.Row = Me.FlexGrid.BottomRow - 2 Then
                If Not resolucion_inferior Then Me.FlexGrid.TopRow += 1
            End If
        ElseIf e.KeyCode = Keys.Up Then
            Me.DeseleccionarFilas()
            Me.DeseleccionarColumnas()
            ' Up on the row just below TopRow scrolls back one row, but not when the cursor is on
            ' row 2, and not when resolucion_inferior is set.
            If Me.FlexGrid.Row = Me.FlexGrid.TopRow + 1 Then
                If Me.FlexGrid.Row > 2 Then
                    If Not resolucion_inferior Then Me.FlexGrid.TopRow -= 1
                End If
            End If
        ElseIf e.KeyCode = Keys.F2 Or e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Back Then
            ' F2, F4 and Backspace open the editor only where the current column allows editing.
            If Me.FlexGrid.Cols(Me.FlexGrid.Col).AllowEditing Then Me.FlexGrid.StartEditing()
        ElseIf e.KeyCode = Keys.F9 Then
            ' F9 calls SubirNivel and F10 calls BajarNivel; only F10 is marked handled.
            Me.SubirNivel()
        ElseIf e.KeyCode = Keys.F10 Then
            e.Handled = True
            Me.BajarNivel()
        ElseIf e.KeyCode = Keys.F11 Then
            ' F11 and F12 call VerAnterior and VerSiguiente without marking the key handled.
            Me.VerAnterior()
        ElseIf e.KeyCode = Keys.F12 Then
            Me.VerSiguiente()
        End If
    End Sub


End Class
