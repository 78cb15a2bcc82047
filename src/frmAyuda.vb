''' <summary>
''' Help tip window: modTools.SetToolTip fills Label1 and Text; frmMain.timerInfo closes it.
''' </summary>
Public Class frmAyuda

    Private Sub btCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCerrar.Click
        Me.Close()
    End Sub

    Private Sub Label1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.TextChanged
        ' The window grows with the tip text, up to the label's width.
        Dim alto As Integer = TextRenderer.MeasureText(Label1.Text, Label1.Font, New Size(Label1.Width, 0), TextFormatFlags.WordBreak).Height
        Label1.Height = Math.Max(alto, 20)
        btCerrar.Top = Label1.Bottom + 6
        Me.ClientSize = New Size(Me.ClientSize.Width, btCerrar.Bottom + 6)
    End Sub
End Class
