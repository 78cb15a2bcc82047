' Handles the grid form's toolbar: two buttons move the selected grid rows one place up or down,
' one closes the form, and a timer sets the grid width from its columns or from the form. Each
' move swaps neighbouring rows cell by cell and changes the posicion value of each clsLineaC
' reached through a row's idx column. The selection moves with the rows, and then pmt saves and
' clears the LineasMedicion data. A row whose idx is zero or less has no line object, so only its
' cells move. Any exception goes to AddLogReload with the form and handler names.
Option Explicit On

Imports C1.Win.C1FlexGrid.Util
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms

Partial Public Class frmGridC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Timer1_Tick can handle its Tick. The handler disables the timer
    ''' on its first tick, so the timer fires once each time it is enabled.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    ''' <summary>
    ''' Moves every selected row up by one by swapping it with the row above, from row 3 downward.
    ''' </summary>
    Private Sub tsbSubir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSubir.Click
        Dim i As Integer
        Dim j As Integer
        ' Indices run from 0 to 25, so this buffer holds the upper row's values for columns 4
        ' through 25 during a swap.
        Dim values(25) As Object
        Try
            ' HACEMOS QUE EL FOCO SE ENCUENTRE EN EL PROPIO GRID.
            Me.Focus()
            ' With no selection, the cursor row becomes the selected row to move.
            If FlexGrid.Rows.Selected.Count = 0 Then
                FlexGrid.Rows(FlexGrid.Row).Selected = True
            End If
            ' Row 2 is the highest row the loop can move into, so a selected row 2 cancels the
            ' whole move and a selected block keeps its shape.
            If FlexGrid.Rows(2).Selected Then
                Exit Sub
            End If
            NuevoCambio("frmGridC")
            ' MOVEMOS HACIA ARRIBA.
            For i = 3 To FlexGrid.Rows.Count - 1
                ' The loop runs upward by row index. The row just moved into i-1 is selected
                ' there, but i-1 was already visited, so no row moves twice and a contiguous block
                ' rises together.
                If FlexGrid.Rows(i).Selected Then
                    Dim idrow_abajo As Long = FlexGrid.GetData(i - 1, "idx")
                    Dim idrow As Long = FlexGrid.GetData(i, "idx")

                    If idrow_abajo > 0 Then
                        ' Both rows have line objects, and their posicion values are traded. For
                        ' example, 5 above and 6 below become 6 and 5, while the grid keeps 5 on
                        ' the upper row and 6 on the lower one.
                        If idrow > 0 Then
                            Dim objlinea_abajo As clsLineaC = pmt.LineaC(idrow_abajo)
                            Dim pos_abajo As Integer = objlinea_abajo.GetDataPosicion
                            objlinea_abajo.SetDataInteger("posicion", pos_abajo + 1)
                            Dim objlinea As clsLineaC = pmt.LineaC(idrow)
                            Dim pos As Integer = objlinea.GetDataPosicion
                            objlinea.SetDataInteger("posicion", pos - 1)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                values(j) = FlexGrid.GetData(i - 1, j)
                            Next
                            ' Clearing removes every old value and style first, so only idx,
                            ' posicion and columns 4 onward are written back.
                            FlexGrid.Rows(i - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(i - 1, "idx", idrow)
                            FlexGrid.SetData(i - 1, "posicion", pos_abajo)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i - 1, j, FlexGrid.GetData(i, j))
                            Next
                            FlexGrid.Rows(i).Clear(ClearFlags.All)
                            FlexGrid.SetData(i, "idx", idrow_abajo)
                            FlexGrid.SetData(i, "posicion", pos)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i, j, values(j))
                            Next
                        Else
                            ' Only the upper row has an object, and its posicion rises by one. Row
                            ' i is cleared and takes the upper row's cells, so its own cells are
                            ' dropped. Row i-1 becomes an empty row with idx 0 and the freed
                            ' position.
                            Dim objlinea_abajo As clsLineaC = pmt.LineaC(idrow_abajo)
                            Dim pos_abajo As Integer = objlinea_abajo.GetDataPosicion
                            objlinea_abajo.SetDataInteger("posicion", pos_abajo + 1)
                            FlexGrid.Rows(i).Clear(ClearFlags.All)
                            FlexGrid.SetData(i, "idx", idrow_abajo)
                            FlexGrid.SetData(i, "posicion", pos_abajo + 1)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i, j, FlexGrid.GetData(i - 1, j))
                            Next
                            FlexGrid.Rows(i - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(i - 1, "idx", 0)
                            FlexGrid.SetData(i - 1, "posicion", pos_abajo)
                        End If
                    Else
                        ' Only the lower row has an object, and its posicion falls by one as it
                        ' moves into i-1. Row i is left empty with idx 0 and the old position. If
                        ' neither row has an object, no cells change, but the selection still
                        ' shifts.
                        If idrow > 0 Then
                            Dim objlinea As clsLineaC = pmt.LineaC(idrow)
                            Dim pos As Integer = objlinea.GetDataPosicion
                            objlinea.SetDataInteger("posicion", pos - 1)
                            FlexGrid.Rows(i - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(i - 1, "idx", idrow)
                            FlexGrid.SetData(i - 1, "posicion", pos - 1)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i - 1, j, FlexGrid.GetData(i, j))
                            Next
                            FlexGrid.Rows(i).Clear(ClearFlags.All)
                            FlexGrid.SetData(i, "idx", 0)
                            FlexGrid.SetData(i, "posicion", pos)
                        Else
                        End If
                    End If
                    ' The selection follows the moved row.
                    FlexGrid.Rows(i - 1).Selected = True
                    FlexGrid.Rows(i).Selected = False
                End If

            Next
            ' GRABAMOS LOS CAMBIOS EN EL DATASET.
            pmt.UpdateDataSet("LineasMedicion")
            ' The dataset is saved once, after all swaps, and the clear comes after the save.
            pmt.ClearDataSet("LineasMedicion")
            FlexGrid.Row = row_actual - 1
        Catch ex As Exception
            ' Errors are only logged. Swaps done before the failure stay in the grid and the line
            ' objects, and the dataset save is skipped.
            AddLogReload("frmGridC", _
                         "tsbSubir_Click", _
                         ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves every selected row down by one, starting from the last row.
    ''' </summary>
    Private Sub tsbBajar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBajar.Click
        Dim i As Integer
        Dim j As Integer
        Dim values(25) As Object
        Try
            ' HACEMOS QUE EL FOCO SE ENCUENTRE EN EL PROPIO GRID.
            Me.Focus()
            If FlexGrid.Rows.Selected.Count = 0 Then
                FlexGrid.Rows(FlexGrid.Row).Selected = True
            End If
            ' A selected last row has nowhere to go, so the whole move is cancelled.
            If FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected Then
                Exit Sub
            End If
            NuevoCambio("frmGridC")
            ' MOVEMOS HACIA ABAJO.
            For i = FlexGrid.Rows.Count - 1 To 3 Step -1
                ' The loop runs downward and swaps a selected row i-1 with row i. The next pass
                ' tests i-2, so a row moved into i is not moved again. Row 2 can move down here
                ' because i-1 reaches 2.
                If FlexGrid.Rows(i - 1).Selected Then
                    ' Here abajo names the upper row i-1. The swap body is the same as in
                    ' tsbSubir_Click, so the upper object's posicion still rises by one.
                    Dim idrow_abajo As Long = FlexGrid.GetData(i - 1, "idx")
                    Dim idrow As Long = FlexGrid.GetData(i, "idx")

                    If idrow_abajo > 0 Then
                        If idrow > 0 Then
                            Dim objlinea_abajo As clsLineaC = pmt.LineaC(idrow_abajo)
                            Dim pos_abajo As Integer = objlinea_abajo.GetDataPosicion
                            objlinea_abajo.SetDataInteger("posicion", pos_abajo + 1)
                            Dim objlinea As clsLineaC = pmt.LineaC(idrow)
                            Dim pos As Integer = objlinea.GetDataPosicion
                            objlinea.SetDataInteger("posicion", pos - 1)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                values(j) = FlexGrid.GetData(i - 1, j)
                            Next
                            FlexGrid.Rows(i - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(i - 1, "idx", idrow)
                            FlexGrid.SetData(i - 1, "posicion", pos_abajo)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i - 1, j, FlexGrid.GetData(i, j))
                            Next
                            FlexGrid.Rows(i).Clear(ClearFlags.All)
                            FlexGrid.SetData(i, "idx", idrow_abajo)
                            FlexGrid.SetData(i, "posicion", pos)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i, j, values(j))
                            Next
                        Else
                            Dim objlinea_abajo As clsLineaC = pmt.LineaC(idrow_abajo)
                            Dim pos_abajo As Integer = objlinea_abajo.GetDataPosicion
                            objlinea_abajo.SetDataInteger("posicion", pos_abajo + 1)
                            FlexGrid.Rows(i).Clear(ClearFlags.All)
                            FlexGrid.SetData(i, "idx", idrow_abajo)
                            FlexGrid.SetData(i, "posicion", pos_abajo + 1)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i, j, FlexGrid.GetData(i - 1, j))
                            Next
                            FlexGrid.Rows(i - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(i - 1, "idx", 0)
                            FlexGrid.SetData(i - 1, "posicion", pos_abajo)
                        End If
                    Else
                        If idrow > 0 Then
                            Dim objlinea As clsLineaC = pmt.LineaC(idrow)
                            Dim pos As Integer = objlinea.GetDataPosicion
                            objlinea.SetDataInteger("posicion", pos - 1)
                            FlexGrid.Rows(i - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(i - 1, "idx", idrow)
                            FlexGrid.SetData(i - 1, "posicion", pos - 1)
                            For j = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i - 1, j, FlexGrid.GetData(i, j))
                            Next
                            FlexGrid.Rows(i).Clear(ClearFlags.All)
                            FlexGrid.SetData(i, "idx", 0)
                            FlexGrid.SetData(i, "posicion", pos)
                        Else
                        End If
                    End If
                    ' The selection follows the row down into i.
                    FlexGrid.Rows(i - 1).Selected = False
                    FlexGrid.Rows(i).Selected = True
                End If

            Next
            ' GRABAMOS LOS CAMBIOS EN EL DATASET.
            pmt.UpdateDataSet("LineasMedicion")
            pmt.ClearDataSet("LineasMedicion")
            ' The cursor is placed one row below row_actual, the mirror of the upward move.
            FlexGrid.Row = row_actual + 1
        Catch ex As Exception
            AddLogReload("frmGridC", _
                         "tsbBajar_Click", _
                         ex.Message)
        End Try
    End Sub

    Private Sub tsbCerrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCerrar.Click
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Disabling the timer first makes the resize run once per enabling, even when an
            ' exception follows.
            Timer1.Enabled = False
            ' ScrollBarsVisible must equal Vertical exactly, so a grid that shows both scroll bars
            ' falls through to the later tests.
            If Me.FlexGrid.ScrollBarsVisible = ScrollBars.Vertical Then
                ' The extra 21 pixels leave room beyond the last column. For example, a column
                ' Right of 600 gives a width of 621.
                Me.FlexGrid.Width = Me.FlexGrid.Cols(Me.FlexGrid.Cols.Count - 1).Right + 21
            ElseIf Me.FlexGrid.Height = Me.FlexGrid.Rows(Me.FlexGrid.Rows.Count - 1).Bottom + 3 Then
                Me.FlexGrid.Width = Me.FlexGrid.Cols(Me.FlexGrid.Cols.Count - 1).Right + 21
            ElseIf windows_vista = True Then
                Me.FlexGrid.Width = Me.Width - 15
            Else
                Me.FlexGrid.Width = Me.Width - 5
            End If
        Catch ex As Exception
            AddLogReload("frmGridC", _
                         "Timer1_Tick", _
                         ex.Message)
        End Try
    End Sub

    Private Sub frmGridC_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Focus goes back to the form once the user finishes resizing.
        Me.Focus()
    End Sub

End Class
