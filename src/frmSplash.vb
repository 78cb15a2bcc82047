Option Explicit On

''' <summary>
''' Main form of the application (My.Application): it shows the version while IniciarPrograma
''' opens the windows the start calls for, and then stays hidden. frmMain ends the program with
''' End when it closes.
''' </summary>
Public Class frmSplash

    Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        VER_NORNEDOR = "NORNEDOR 2017 v10.0"
        VER_PREOC = "PREOC 2017"
        version_parcial = "NORNEDOR 2017"
        version_completa = "NORNEDOR 2017 v10.0"
        lblVersion.Text = version_completa
    End Sub

    Private Sub frmSplash_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            Application.DoEvents()
            IniciarPrograma()
        Catch ex As Exception
            AddLog("frmSplash.Shown: " & ex.Message)
        End Try
        Me.Hide()
    End Sub
End Class
