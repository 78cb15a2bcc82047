' Handles keyboard and mouse events while a FlexGrid cell is being edited, working together with a
' prediction panel (Panel1 holding lbPredict). While the panel is visible, KeyDownEdit takes the
' navigation keys for the list instead of the grid, and Right, Tab or Enter copy the selected
' item's leading code into the editor. KeyUpEdit works on the "codigo" column: it turns a comma
' into a period and refreshes the list through ActualizarDesplegable. LeaveEdit normalizes numeric
' text, clears editando_celda, re-enables Cut/Copy/Paste on frmMain, rereads predecir_codigo,
' hides the panel and refreshes the active item.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    Private Sub FlexGrid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles FlexGrid.KeyDownEdit
        Try
            If Panel1.Visible Then
                If e.KeyCode = Keys.Down Then
                    lbPredict.BackColor = Color.Beige
                    ' Marking the key handled stops the grid from also moving to another cell.
                    e.Handled = True
                    ' This does nothing when the last item is already selected.
                    If lbPredict.SelectedIndex < lbPredict.Items.Count - 1 Then lbPredict.SelectedIndex = lbPredict.SelectedIndex + 1

                ElseIf e.KeyCode = Keys.Next Then
                    lbPredict.BackColor = Color.Beige
                    e.Handled = True
                    ' Page Down jumps 16 items and clamps to the last item. With 40 items, index
                    ' 20 goes to 36 and index 25 goes to 39.
                    If lbPredict.SelectedIndex < lbPredict.Items.Count - 17 Then
                        lbPredict.SelectedIndex = lbPredict.SelectedIndex + 16
                    Else
                        lbPredict.SelectedIndex = lbPredict.Items.Count - 1
                    End If

                ElseIf e.KeyCode = Keys.Up Then
                    e.Handled = True
                    If lbPredict.SelectedIndex > 0 Then lbPredict.SelectedIndex = lbPredict.SelectedIndex - 1

                ElseIf e.KeyCode = Keys.Prior Then
                    e.Handled = True
                    ' Page Up jumps 16 items and clamps to 0. Index 18 goes to 2, and index 17
                    ' goes to 0.
                    If lbPredict.SelectedIndex > 17 Then
                        lbPredict.SelectedIndex = lbPredict.SelectedIndex - 16
                    Else
                        lbPredict.SelectedIndex = 0
                    End If

                ElseIf e.KeyCode = Keys.Right Or e.KeyCode = Keys.Tab Then
                    If lbPredict.Items.Count > 0 And lbPredict.SelectedIndex > -1 Then
                        e.Handled = True
                        Dim valor As String = lbPredict.SelectedItem.ToString
                        ' The code is the text before the first space. An item with no space makes
                        ' Substring throw, and the Catch block logs it.
                        Dim cod As String = valor.Substring(0, valor.IndexOf(" "))
                        FlexGrid.Editor.Text = cod
                        FlexGrid.FinishEditing()
                    End If

                ElseIf e.KeyCode = Keys.Enter And lbPredict.SelectedIndex > -1 Then
                    e.Handled = True
                    Dim valor As String = lbPredict.SelectedItem.ToString
                    Dim cod As String = valor.Substring(0, valor.IndexOf(" "))
                    ' A chapter keeps the editor open with its code and moves the caret to the
                    ' end, so the user can go on typing below it. Any other code is committed at
                    ' once.
                    If db_pmt.Concepto(cod).esCapitulo Then
                        FlexGrid.StartEditing()
                        FlexGrid.Editor.Text = cod
                        SendKeys.Send("{End}")
                        ActualizarDesplegable()
                    Else
                        FlexGrid.Editor.Text = cod
                        FlexGrid.FinishEditing()
                    End If

                ElseIf e.KeyCode = Keys.Escape Then
                    e.Handled = True
                    ' Prediction stays off only until LeaveEdit reads the setting again.
                    predecir_codigo = False
                    Panel1.Visible = False
                End If
            End If

        Catch ex As Exception
            AddLog("frmGrid1.FlexGrid_KeyDownEdit: " & ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_KeyUpEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles FlexGrid.KeyUpEdit
        Try
            If e.Col = Me.FlexGrid.Cols("codigo").Index And e.KeyCode = Keys.Oemcomma Then
                ' SendKeys posts a Backspace to erase the typed comma, then types a period in its
                ' place.
                SendKeys.Send(Chr(8))
                SendKeys.Send(".")
            End If

            If vista_partidas And predecir_codigo And e.Col = Me.FlexGrid.Cols("codigo").Index Then
                ' These keys are skipped because KeyDownEdit already uses them on the list. Any
                ' other key refreshes the list.
                If Not e.KeyCode = Keys.Down And Not e.KeyCode = Keys.Up _
                And Not e.KeyCode = Keys.Left And Not e.KeyCode = Keys.Right _
                And Not e.KeyCode = Keys.Next And Not e.KeyCode = Keys.Prior Then ActualizarDesplegable()
            End If

        Catch ex As Exception
            AddLog("frmGrid1.FlexGrid_KeyUpEdit: " & ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_LeaveEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.LeaveEdit
        If Not version_desarrolladores Then
            ' No permitimos actualizar las cantidades expresadas por ejemplo con "/" o "*"
            ' ya que esto puede cambiar el importe del concepto si se forza-desfuerza el precio.
            Dim col_cant_cert As Integer = FlexGrid.Cols("cant_cert").Index
            Dim col_cant_tipo As Integer = FlexGrid.Cols("cant_tipo").Index
            Dim col_cant_real As Integer = FlexGrid.Cols("cant_real").Index
            Dim col_precio As Integer = FlexGrid.Cols("precio").Index
            ' This tests col_actual, not e.Col, to decide whether the cell is a quantity or price
            ' column.
            If col_actual = col_cant_cert Or col_actual = col_cant_tipo Or _
              col_actual = col_cant_real Or col_actual = col_precio Then
                If Not IsNothing(FlexGrid.Editor) Then
                    If Not FlexGrid.Editor.Text = "" Then
                        ' The text is replaced by TDec's decimal value as a string, so a value is
                        ' stored as a plain number.
                        FlexGrid.Editor.Text = TDec(FlexGrid.Editor.Text).ToString
                    End If
                End If
            End If
        End If

        editando_celda = False
        My.Forms.frmMain.mnuEditCut.Enabled = True
        My.Forms.frmMain.mnuEditCopy.Enabled = True
        My.Forms.frmMain.mnuEditPaste.Enabled = True

        ' The setting defaults to "SI" when missing, so prediction is enabled by default.
        predecir_codigo = (GetSetting("NORNEDOR", "CfgUser", "confPredCodigo", "SI") = "SI")
        If Panel1.Visible Then
            ' tmrPredict starts only when the panel was open with an item selected.
            If lbPredict.SelectedIndex >= 0 Then tmrPredict.Enabled = True
        End If
        Panel1.Visible = False

        Try
            ' Unlike the other handlers, a failure here also shows a message to the user.
            ActualizarPartidaActiva()
        Catch ex As Exception
            AddLog("frmGrid1.FlexGrid_LeaveEdit: " & ex.Message)
            MessageBox.Show("Error actualizando la partida actual. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub FlexGrid_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles FlexGrid.MouseClick
        If isTryUser Then
            ' Only for isTryUser, a click between the right edge of column 0 and the left edge of
            ' "codigo" calls BajarNivel.
            If e.X > FlexGrid.Cols(0).Right And e.X < FlexGrid.Cols("codigo").Left Then
                BajarNivel()
            End If
        End If
    End Sub

End Class
