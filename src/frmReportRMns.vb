''' <summary>
''' Edits frmReportRM's tbNotaSuperior text: loading disables that form and copies the text in, and
''' closing re-enables it and writes the edited text back.
''' </summary>
Public Class frmReportRMns

    Private Sub frmReportRMns_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        frmReportRM.Enabled = True
        frmReportRM.tbNotaSuperior.Text = tbNotaSuperior.Text

    End Sub

    Private Sub frmReportRMns_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        frmReportRM.Enabled = False
        tbNotaSuperior.Text = frmReportRM.tbNotaSuperior.Text

    End Sub

End Class
