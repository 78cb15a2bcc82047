''' <summary>
''' Checks on load whether the server's automatics version is "&lt;2017&gt;". If not, it shows
''' either a connection error or a server-supplied message and closes. If so, it becomes an MDI
''' child of frmMain, disables the environment and clears two shared codes. Closing it calls
''' ActivarEntorno. Its buttons open a web page, switch to frmIndexAuto or show frmGetAuto.
''' </summary>
Public Class frmInitAuto

    Private Sub frmInitAuto_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ActivarEntorno()
    End Sub

    Private Sub frmInitAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'comprobar si estan activas las funciones de automaticos
        Dim VerAutomaticos As String
        VerAutomaticos = GetVersionAutomaticos()
        If VerAutomaticos = "<ERROR>" Then
            MessageBox.Show("Error de conexión con el servidor. Inténtelo de nuevo más tarde.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Close is queued with BeginInvoke so that it runs only after the Load handler has
            ' returned.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            Exit Sub
        ElseIf VerAutomaticos = "<2017>" Then
        Else
            ' Any other version shows the server's notice: the reply is HTML-decoded, then its MSG
            ' element is read.
            MessageBox.Show(GetValueXML(HTMLdecode(GetMensajeAutomaticos()), "MSG"), "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            Exit Sub
        End If

        ' The form stays hidden while it is attached to frmMain and is shown again below.
        Me.Visible = False

        Me.MdiParent = frmMain

        DesactivarEntorno()

        codigo_indice = ""
        codigo_construcciones = ""

        Me.Show()

        btContinuar.Focus()

    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        Application.DoEvents()
        Me.Close()
        Run_Explorer("http://www.presupuestos.example/nornedor/web/auto", "", "")
    End Sub

    Private Sub btPruebas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPruebas.Click
        Me.Close()
        frmIndexAuto.Show()
    End Sub

    Private Sub btConsultar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConsultar.Click
        frmGetAuto.Show()
    End Sub
End Class
