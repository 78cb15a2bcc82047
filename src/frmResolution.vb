''' <summary>
''' Warning frmMain shows when the screen is narrower than 1024 px. "Do not show again" is kept
''' in CfgUser/chkResolution ("yes" shows it); either way the program then works in the
''' narrow-screen mode (resolucion_inferior).
''' </summary>
Public Class frmResolution

    Private Sub frmResolution_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkResolution.Checked = (GetSetting("NORNEDOR", "CfgUser", "chkResolution", "yes") <> "yes")
    End Sub

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Me.Close()
    End Sub

    Private Sub frmResolution_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If chkResolution.Checked Then
            SaveSetting("NORNEDOR", "CfgUser", "chkResolution", "no")
        Else
            SaveSetting("NORNEDOR", "CfgUser", "chkResolution", "yes")
        End If
        resolucion_inferior = True
    End Sub
End Class
