''' <summary>
''' Edits frmReportRM's tbNotaInferior text: loading disables that form and copies the text in, and
''' closing re-enables it and writes the edited text back.
''' </summary>
Public Class frmReportRMni

    Private Sub frmReportRMni_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        frmReportRM.Enabled = True
        frmReportRM.tbNotaInferior.Text = tbNotaInferior.Text

    End Sub

    Private Sub frmReportRMni_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        frmReportRM.Enabled = False
        tbNotaInferior.Text = frmReportRM.tbNotaInferior.Text

    End Sub

End Class
