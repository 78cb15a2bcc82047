' About box shown inside frmMain. On load it fills labels with the serial number, price base,
' version and a user ID, and its link labels pass addresses to Run_Explorer. Clicking the picture
' can erase the stored serial key and close the main form.
Imports System.Windows.Forms
Public Class frmAbout

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Run_Explorer("http://www.preciosobra.example/nornedor/web/historico", "", "")
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Run_Explorer("http://www.preciosobra.example", "", "")
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = frmMain

        'Obtener el número de serie
        Dim numeroSerie As String
        ' Beta is tested first, so it wins when both edition flags are set; only the full edition
        ' reads a stored key.
        If version_beta = True Then
            numeroSerie = "(VERSIÓN BETA)"
        ElseIf version_estudiantes = True Then
            numeroSerie = "(VERSIÓN ESTUDIANTES)"
        Else
            numeroSerie = GetSetting("NORNEDOR", "CfgUser", "v9Key", "")
            ' Needs a stored key of at least 16 characters, or Substring throws; for example
            ' ABCDEFGHIJKLMNOP is shown as ABCD-EFGH-IJKL-MNOP.
            Dim t1 As String = numeroSerie.Substring(0, 4)
            Dim t2 As String = numeroSerie.Substring(4, 4)
            Dim t3 As String = numeroSerie.Substring(8, 4)
            Dim t4 As String = numeroSerie.Substring(12, 4)
            numeroSerie = t1 & "-" & t2 & "-" & t3 & "-" & t4
        End If

        lblPREOC.Text = "Incorpora la base de precios " & VER_PREOC

        If version_estudiantes = True Then
            lblVersion.Text = version_parcial & " Demo"
        Else
            lblVersion.Text = version_completa
        End If

        lbNumeroSerie.Text = "Número de serie del producto: " & numeroSerie

        Dim valorTicks As String
        Try
            ' When the registry key is absent, GetValue returns Nothing and ToString throws, so
            ' the catch uses the saved uid setting, or the current tick count if none is stored.
            valorTicks = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Identities", "Default User ID", "").ToString
        Catch ex As Exception
            valorTicks = GetSetting("NORNEDOR", "Settings", "uid", Now.Ticks.ToString)
        End Try

        lblUID.Text = "ID usuario: " & valorTicks

    End Sub


    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Me.Close()
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        ' Nothing happens while isOpen reports frmGrid1 as open.
        If isOpen("frmGrid1") = True Then Exit Sub

        Dim resp As System.Windows.Forms.DialogResult = MessageBox.Show("¿Desea deshabilitar su número de serie para este ordenador?", "", System.Windows.Forms.MessageBoxButtons.YesNo)

        If resp = System.Windows.Forms.DialogResult.Yes Then
            ' The key is blanked before frmMain is closed, so the application shuts down with no
            ' serial stored.
            SaveSetting("NORNEDOR", "CfgUser", "v9Key", "")
            frmMain.Close()
        End If
    End Sub
End Class
