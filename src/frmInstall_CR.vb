''' <summary>
''' Shown by modReports.CargarVistaPrevia when the listing viewer cannot be opened.
''' </summary>
Public Class frmInstall_CR

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Me.Close()
    End Sub
End Class
