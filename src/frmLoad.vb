''' <summary>
''' Window shown while the libraries load. frmMain's bgwLibrerias shows it from its worker
''' thread: the form is then moved to the thread of frmMain, which owns the message loop, and
''' closes itself when frmMain ends the work.
''' </summary>
Public Class frmLoad

    ' Set on the instance that MostrarEnPrincipal makes on frmMain's thread.
    Private enPrincipal As Boolean

    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        If value AndAlso Not Me.IsHandleCreated AndAlso Not enPrincipal Then
            ' OpenForms can be read from any thread; the default instance frmMain cannot, since a
            ' worker thread would get a new one. The window is always handed to frmMain's thread
            ' with BeginInvoke: Mono's InvokeRequired now and then answers False on the worker,
            ' and a window made there never closes, as that thread runs no message loop.
            Dim principal As Form = Nothing
            For Each f As Form In Application.OpenForms
                If f.Name = "frmMain" Then principal = f
            Next
            If principal IsNot Nothing AndAlso principal.IsHandleCreated Then
                principal.BeginInvoke(New MethodInvoker(AddressOf MostrarEnPrincipal))
                Exit Sub
            End If
        End If
        MyBase.SetVisibleCore(value)
    End Sub

    Private Shared Sub MostrarEnPrincipal()
        Dim f As New frmLoad
        f.enPrincipal = True
        f.Show()
    End Sub

    Private Sub frmLoad_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        tmrCerrar.Enabled = True
    End Sub

    Private Sub tmrCerrar_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCerrar.Tick
        ' The worker has nothing else to do, so the window goes once it is no longer busy.
        For Each f As Form In Application.OpenForms
            If f.Name = "frmMain" Then
                If Not CType(f, frmMain).bgwLibrerias.IsBusy Then
                    tmrCerrar.Enabled = False
                    Me.Enabled = True ' Mono doesn't close a window disabled by an open dialog
                    Me.Close()
                End If
                Exit Sub
            End If
        Next
        tmrCerrar.Enabled = False
        Me.Close()
    End Sub
End Class
