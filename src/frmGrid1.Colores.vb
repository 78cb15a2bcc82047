' Marks cells in the grid's cc1–cc4 columns with colours. Each colour menu handler walks the
' selected rows, writes a numeric code into the matching cg1–cg4 field of the row's clsPartida,
' and paints the same cell with a named grid style, so the stored value and the display agree. The
' six handlers differ only in the code and style they apply, and in each the style number is the
' code plus 13. They depend on form state set elsewhere: col_actual chooses the column, row_actual
' the row to deselect, and pmt supplies the line objects keyed by the grid's idx value. A
' mouse-enter handler keeps two helper windows above this form.
Imports C1.Win.C1FlexGrid

Imports System.Data
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' tsmVerde applies code 5 and style CustomStyle18. The column comes from col_actual, not from
    ''' the selection, so one column is coloured for every selected row. If col_actual names any
    ''' column other than cc1–cc4, every row is skipped and only the trailing key, deselect and
    ''' refresh steps run.
    ''' </summary>
    Private Sub tsmVerde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmVerde.Click
        Dim current_col As String
        Dim col_pmt As String
        Dim col_idx As Integer
        Dim s As String
        Dim p As clsPartida
        Dim i As Integer

        ' Any exception ends the handler silently. Rows handled before it keep their new code and
        ' style, and the trailing key, deselect and refresh steps are skipped.
        Try
            col_pmt = ""
            ' Walks the selected row range inclusively. When a single row is selected, r1 equals
            ' r2 and the body runs once.
            For i = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                ' Overwrites the shared id_linea_actual field on every pass, so after the loop it
                ' holds the id of the last row processed, not the value it held before the click.
                id_linea_actual = FlexGrid.GetData(i, "idx")
                ' Re-read on each row, but col_actual does not change inside the loop, so the
                ' result is the same on every pass.
                current_col = FlexGrid.Cols(col_actual).Name
                ' Rows whose idx is zero or negative are not looked up in pmt and stay untouched,
                ' neither stored nor restyled.
                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    ' Pairs each display column ccN with its stored field cgN and keeps the
                    ' display column's index for the restyle below. Both names must change
                    ' together if a column is renamed.
                    Select Case current_col
                        Case "cc1"
                            col_pmt = "cg1"
                            col_idx = FlexGrid.Cols("cc1").Index
                        Case "cc2"
                            col_pmt = "cg2"
                            col_idx = FlexGrid.Cols("cc2").Index
                        Case "cc3"
                            col_pmt = "cg3"
                            col_idx = FlexGrid.Cols("cc3").Index
                        Case "cc4"
                            col_pmt = "cg4"
                            col_idx = FlexGrid.Cols("cc4").Index
                        Case Else
                            ' Jumps to the next row, so neither SetDataInteger nor SetCellStyle
                            ' runs with the empty col_pmt.
                            Continue For
                    End Select
                    ' The stored code is what persists in the line object, while the style is only
                    ' the on-screen mark. For example, with col_actual on cc3, the line's cg3
                    ' becomes 5 and cell (i, cc3) gets CustomStyle18.
                    p.SetDataInteger(col_pmt, 5)

                    ' Styles only cell (i, col_idx), so the row's other columns keep their look.
                    FlexGrid.SetCellStyle(i, col_idx, "CustomStyle18")
                End If
            Next
            ' Sends a Home keystroke to whichever control has focus once all rows are marked.
            SendKeys.Send("{Home}")
            ' Clears the highlight of row_actual only; other rows of a multi-row selection are not
            ' deselected here.
            FlexGrid.Rows(row_actual).Selected = False
            ' Repaints so the new cell styles show at once.
            FlexGrid.Refresh()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' tsmAzul follows the same steps with code 6 and style CustomStyle19 (6 + 13 = 19).
    ''' </summary>
    Private Sub tsmAzul_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmAzul.Click
        Dim current_col As String
        Dim col_pmt As String
        Dim col_idx As Integer
        Dim s As String
        Dim p As clsPartida
        Dim i As Integer

        Try
            col_pmt = ""
            For i = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                id_linea_actual = FlexGrid.GetData(i, "idx")
                current_col = FlexGrid.Cols(col_actual).Name
                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case current_col
                        Case "cc1"
                            col_pmt = "cg1"
                            col_idx = FlexGrid.Cols("cc1").Index
                        Case "cc2"
                            col_pmt = "cg2"
                            col_idx = FlexGrid.Cols("cc2").Index
                        Case "cc3"
                            col_pmt = "cg3"
                            col_idx = FlexGrid.Cols("cc3").Index
                        Case "cc4"
                            col_pmt = "cg4"
                            col_idx = FlexGrid.Cols("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    ' A value of 6 in the cgN field corresponds to CustomStyle19 in the cell.
                    p.SetDataInteger(col_pmt, 6)

                    FlexGrid.SetCellStyle(i, col_idx, "CustomStyle19")
                End If
            Next
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False
            FlexGrid.Refresh()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' tsmCyan follows the same steps with code 7 and style CustomStyle20.
    ''' </summary>
    Private Sub tsmCyan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCyan.Click
        Dim current_col As String
        Dim col_pmt As String
        Dim col_idx As Integer
        Dim s As String
        Dim p As clsPartida
        Dim i As Integer

        Try
            col_pmt = ""
            For i = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                id_linea_actual = FlexGrid.GetData(i, "idx")
                current_col = FlexGrid.Cols(col_actual).Name
                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case current_col
                        Case "cc1"
                            col_pmt = "cg1"
                            col_idx = FlexGrid.Cols("cc1").Index
                        Case "cc2"
                            col_pmt = "cg2"
                            col_idx = FlexGrid.Cols("cc2").Index
                        Case "cc3"
                            col_pmt = "cg3"
                            col_idx = FlexGrid.Cols("cc3").Index
                        Case "cc4"
                            col_pmt = "cg4"
                            col_idx = FlexGrid.Cols("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    ' A value of 7 in the cgN field corresponds to CustomStyle20 in the cell.
                    p.SetDataInteger(col_pmt, 7)

                    FlexGrid.SetCellStyle(i, col_idx, "CustomStyle20")
                End If
            Next
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False
            FlexGrid.Refresh()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' tsmMagenta follows the same steps with code 8 and style CustomStyle21.
    ''' </summary>
    Private Sub tsmMagenta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmMagenta.Click
        Dim current_col As String
        Dim col_pmt As String
        Dim col_idx As Integer
        Dim s As String
        Dim p As clsPartida
        Dim i As Integer

        Try
            col_pmt = ""
            For i = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                id_linea_actual = FlexGrid.GetData(i, "idx")
                current_col = FlexGrid.Cols(col_actual).Name
                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case current_col
                        Case "cc1"
                            col_pmt = "cg1"
                            col_idx = FlexGrid.Cols("cc1").Index
                        Case "cc2"
                            col_pmt = "cg2"
                            col_idx = FlexGrid.Cols("cc2").Index
                        Case "cc3"
                            col_pmt = "cg3"
                            col_idx = FlexGrid.Cols("cc3").Index
                        Case "cc4"
                            col_pmt = "cg4"
                            col_idx = FlexGrid.Cols("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    ' A value of 8 in the cgN field corresponds to CustomStyle21 in the cell.
                    p.SetDataInteger(col_pmt, 8)

                    FlexGrid.SetCellStyle(i, col_idx, "CustomStyle21")
                End If
            Next
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False
            FlexGrid.Refresh()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' tsmMarron follows the same steps with code 9 and style CustomStyle22.
    ''' </summary>
    Private Sub tsmMarron_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmMarron.Click
        Dim current_col As String
        Dim col_pmt As String
        Dim col_idx As Integer
        Dim s As String
        Dim p As clsPartida
        Dim i As Integer

        Try
            col_pmt = ""
            For i = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                id_linea_actual = FlexGrid.GetData(i, "idx")
                current_col = FlexGrid.Cols(col_actual).Name
                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case current_col
                        Case "cc1"
                            col_pmt = "cg1"
                            col_idx = FlexGrid.Cols("cc1").Index
                        Case "cc2"
                            col_pmt = "cg2"
                            col_idx = FlexGrid.Cols("cc2").Index
                        Case "cc3"
                            col_pmt = "cg3"
                            col_idx = FlexGrid.Cols("cc3").Index
                        Case "cc4"
                            col_pmt = "cg4"
                            col_idx = FlexGrid.Cols("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    ' A value of 9 in the cgN field corresponds to CustomStyle22 in the cell.
                    p.SetDataInteger(col_pmt, 9)

                    FlexGrid.SetCellStyle(i, col_idx, "CustomStyle22")
                End If
            Next
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False
            FlexGrid.Refresh()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' tsmNegro follows the same steps with code 10 and style CustomStyle23, the highest pair among
    ''' these handlers.
    ''' </summary>
    Private Sub tsmNegro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmNegro.Click
        Dim current_col As String
        Dim col_pmt As String
        Dim col_idx As Integer
        Dim s As String
        Dim p As clsPartida
        Dim i As Integer

        Try
            col_pmt = ""
            For i = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                id_linea_actual = FlexGrid.GetData(i, "idx")
                current_col = FlexGrid.Cols(col_actual).Name
                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case current_col
                        Case "cc1"
                            col_pmt = "cg1"
                            col_idx = FlexGrid.Cols("cc1").Index
                        Case "cc2"
                            col_pmt = "cg2"
                            col_idx = FlexGrid.Cols("cc2").Index
                        Case "cc3"
                            col_pmt = "cg3"
                            col_idx = FlexGrid.Cols("cc3").Index
                        Case "cc4"
                            col_pmt = "cg4"
                            col_idx = FlexGrid.Cols("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    ' A value of 10 in the cgN field corresponds to CustomStyle23 in the cell.
                    p.SetDataInteger(col_pmt, 10)

                    FlexGrid.SetCellStyle(i, col_idx, "CustomStyle23")
                End If
            Next
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False
            FlexGrid.Refresh()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Whenever the pointer enters this form, frmLongText and frmNotes are raised above it if they
    ''' are open, so they are not left hidden behind the grid.
    ''' </summary>
    Private Sub frmGrid1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Each window is checked by name with isOpen before it is raised, so only windows already
        ' open are brought forward, frmLongText first and then frmNotes.
        If isOpen("frmLongText") Then frmLongText.BringToFront()
        If isOpen("frmNotes") Then frmNotes.BringToFront()
    End Sub
End Class
