''' <summary>
''' Go to a code of the open budget (modGoTo.Goto_Codigo). The drop-down lists the history kept
''' in frmMain.mnuEditGoToHistory.
''' </summary>
Public Class frmGoTo

    ''' <summary>
    ''' Fills the drop-down with the non-empty texts of the history menu items, in menu order, then
    ''' clears the typed text so the box opens empty.
    ''' </summary>
    Private Sub frmGoTo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cbCodigo.Items.Clear()
            For i As Integer = 0 To frmMain.mnuEditGoToHistory.DropDownItems.Count - 1
                If frmMain.mnuEditGoToHistory.DropDownItems(i).Text <> "" Then
                    cbCodigo.Items.Add(frmMain.mnuEditGoToHistory.DropDownItems(i).Text)
                End If
            Next
            cbCodigo.Text = ""
        Catch ex As Exception
            AddLog("frmGoTo.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmGoTo_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Focus is set on Shown so the user can type a code at once.
        cbCodigo.Focus()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Try
            ' The text is trimmed, so a code of only spaces counts as empty.
            Dim codigo As String = cbCodigo.Text.Trim
            If codigo = "" Then
                MessageBox.Show("Introduzca un código", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Goto_Codigo gives its own message when the code does not exist; the dialog stays.
            If Not pmt.ExisteConcepto(codigo) Then
                Goto_Codigo(codigo)
                Exit Sub
            End If
            ' For an existing code the dialog closes first, and only then does the jump run.
            Me.Close()
            Goto_Codigo(codigo)
        Catch ex As Exception
            ' A failure is logged with the method name, and the user sees a generic message.
            AddLog("frmGoTo.btAceptar_Click: " & ex.Message)
            MessageBox.Show("No se pudo acceder al elemento")
        End Try
    End Sub
End Class
