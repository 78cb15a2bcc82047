Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking the form runs no code.
    ''' </summary>
    Private Sub frmGrid1_Click(sender As Object, e As EventArgs) Handles Me.Click

    End Sub

    ''' <summary>
    ''' Each time the form itself takes focus it drops to the bottom of the z-order, so focusing it
    ''' puts it behind the other windows instead of in front. Showing or activating it later puts it
    ''' on top again only until it next gets focus.
    ''' </summary>
    Private Sub frmGrid1_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        Me.SendToBack()
    End Sub
End Class
