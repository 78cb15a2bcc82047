Option Explicit On

''' <summary>
''' Start menu that EvaluarArgumentos shows. Each button starts its choice as the matching
''' command-line switch does; closing the menu without a choice ends the program.
''' </summary>
Public Class frmStart
    ''' <summary>
    ''' Raised only by Elegir, so FormClosed can tell a button choice apart from any other way of
    ''' closing the menu.
    ''' </summary>
    Private opcion_elegida As Boolean

    Private Sub Elegir(ByVal argumento As String)
        ' The flag must be set before Close, because FormClosed checks it and would otherwise end
        ' the program instead of running the choice.
        opcion_elegida = True
        Me.Close()
        ' The menu is already closing when the switch is evaluated, so the chosen action runs
        ' without the menu behind it.
        EvaluarArgumentos(argumento)
    End Sub

    Private Sub btAbrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAbrir.Click
        Elegir("/a")
    End Sub

    Private Sub btImportarBC3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImportarBC3.Click
        Elegir("/b")
    End Sub

    Private Sub btEditarBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEditarBase.Click
        Elegir("/d")
    End Sub

    Private Sub btNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNuevo.Click
        Elegir("/m")
    End Sub

    Private Sub btNuevaBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNuevaBase.Click
        Elegir("/o")
    End Sub

    Private Sub btAutomatico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAutomatico.Click
        Elegir("/s")
    End Sub

    Private Sub btPrincipal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrincipal.Click
        Elegir("/z")
    End Sub

    Private Sub frmStart_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The close box or any other close without a button leaves the flag False, and End stops
        ' the whole application at once.
        If opcion_elegida = False Then End
    End Sub
End Class
