''' <summary>
''' Loads a web image into an MDI child of frmMain and keeps frmInitAuto disabled until this form
''' closes.
''' </summary>
Public Class frmGetAuto

    Private Sub frmGetAuto_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        frmInitAuto.Enabled = True

    End Sub

    Private Sub frmGetAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.MdiParent = frmMain
        Me.Visible = False
        wbImagenes.Navigate("http://www.vendor.example/v9/2017/lista_desarrollados.jpg")

        Me.Visible = True
        ' The FormClosed handler undoes this, so frmInitAuto stays locked only while this form is
        ' open.
        frmInitAuto.Enabled = False

    End Sub

End Class
