Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking the form runs no code.
    ''' </summary>
    Private Sub frmGrid1_Click(sender As Object, e As EventArgs) Handles Me.Click

    End Sub

    ''' <summary>
    ''' Each time the form itself takes focus it is brought to the top of the z-order, so focusing it
    ''' puts it in front of the other windows. It stays on top until another window is
    ''' brought in front of it.
    ''' </summary>
    Private Sub frmGrid1_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        Me.BringToFront()
    End Sub
End Class
