' A start-up chooser, shown as an MDI child of frmMain with VER_NORNEDOR as its caption text,
' offering three ways to begin work. Each button closes the form, then either triggers one of
' frmMain's File menu items through PerformClick, so those menu handlers stay the single path for
' opening work, or starts a new price base. Text buttons and image buttons come in pairs with
' identical handlers.
Option Explicit On

Public Class frmNew

        Private Sub frmNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.MdiParent = frmMain
            Me.Label1.Text = VER_NORNEDOR
        End Sub

        Private Sub btAUTOtext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAUTOtext.Click
            ' Close runs first, so the chooser is already closed when the menu handler runs.
            Me.Close()
            frmMain.mnuFileAuto.PerformClick()
        End Sub

        Private Sub btNUEVOtext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNUEVOtext.Click
            Me.Close()
            frmMain.mnuFileNew.PerformClick()
        End Sub

        Private Sub btAUTO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAUTO.Click
            Me.Close()
            frmMain.mnuFileAuto.PerformClick()
        End Sub

        Private Sub btNUEVO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNUEVO.Click
            Me.Close()
            frmMain.mnuFileNew.PerformClick()
        End Sub

        Private Sub btBASEText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBASEText.Click
            Me.Close()
            ' While frmGrid1 is open, the new price base goes to a second NORNEDOR process started
            ' with /o, so the open grid stays untouched here.
            If isOpen("frmGrid1") Then
                ' Lanza otro proceso NORNEDOR
                Dim strShell As String
                strShell = Application.ExecutablePath & " /o"
                ' The process id that Shell returns is discarded, and this form does not wait for
                ' the new process.
                Call Shell(strShell, AppWinStyle.MinimizedFocus)
            Else
                NuevaBasePrecios()
            End If
        End Sub

        Private Sub btBASE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBASE.Click
            Me.Close()
            ' Same branch as btBASEText_Click.
            If isOpen("frmGrid1") Then
                ' Lanza otro proceso NORNEDOR
                Dim strShell As String
                strShell = Application.ExecutablePath & " /o"
                Call Shell(strShell, AppWinStyle.MinimizedFocus)
            Else
                NuevaBasePrecios()
            End If
        End Sub
    End Class
