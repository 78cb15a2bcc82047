Option Explicit On

''' <summary>
''' Registration window that IniciarPrograma shows when the stored key (CfgUser/v9Key) fails
''' ClaveCorrecta. A correct key is stored and the start runs again from the beginning, so the
''' licence server is asked as on any other start. Closing it without a key ends the program.
''' </summary>
Public Class frmSerial
    Private clave_aceptada As Boolean

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Try
            If ClaveCorrecta(tbClave.Text.Trim) = False Then
                MessageBox.Show("La clave introducida no es correcta.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                tbClave.Focus()
                Exit Sub
            End If
            SaveSetting("NORNEDOR", "CfgUser", "v9Key", tbClave.Text.Trim)
            clave_aceptada = True
            Me.Close()
            IniciarPrograma()
        Catch ex As Exception
            AddLog("frmSerial.btAceptar_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub frmSerial_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If clave_aceptada = False Then End
    End Sub
End Class
