''' <summary>
''' The four print colours of the measurements listing (CfgImp red/green/blue 1 to 4) that
''' modReports.CargarListado_Mediciones reads, with the same defaults.
''' </summary>
Public Class frmColors

    ''' <summary>
    ''' Entry i-1 is the default for button i and for the settings red i, green i and blue i, used
    ''' both when nothing is stored and by btRestaurar.
    ''' </summary>
    Private Shared ReadOnly colores_defecto() As Color = {Color.FromArgb(255, 255, 255), Color.FromArgb(0, 0, 128), Color.FromArgb(0, 0, 0), Color.FromArgb(255, 128, 64)}

    ''' <summary>
    ''' Button order matches colores_defecto and the setting suffixes 1 to 4.
    ''' </summary>
    Private Function Botones() As Button()
        Return New Button() {btColor1, btColor2, btColor3, btColor4}
    End Function

    Private Sub frmColors_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            For i As Integer = 1 To 4
                Dim defecto As Color = colores_defecto(i - 1)
                ' Each stored component is read with CInt and must lie in 0 to 255 for
                ' Color.FromArgb; a failure is logged and skips the remaining buttons.
                Botones()(i - 1).BackColor = Color.FromArgb(CInt(GetSetting("NORNEDOR", "CfgImp", "red" & i, defecto.R)), _
                    CInt(GetSetting("NORNEDOR", "CfgImp", "green" & i, defecto.G)), CInt(GetSetting("NORNEDOR", "CfgImp", "blue" & i, defecto.B)))
            Next
        Catch ex As Exception
            AddLog("frmColors.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btColor1.Click, btColor2.Click, btColor3.Click, btColor4.Click
        Using dlg As New ColorDialog
            dlg.Color = CType(sender, Button).BackColor
            ' Cancelling the dialog keeps the button's current colour.
            If dlg.ShowDialog = DialogResult.OK Then CType(sender, Button).BackColor = dlg.Color
        End Using
    End Sub

    Private Sub btRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRestaurar.Click
        ' Only the buttons change here; nothing is stored until btAceptar.
        For i As Integer = 0 To 3
            Botones()(i).BackColor = colores_defecto(i)
        Next
    End Sub

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        ' Twelve settings are written, red, green and blue for each button; the alpha channel is
        ' not stored.
        For i As Integer = 1 To 4
            Dim c As Color = Botones()(i - 1).BackColor
            SaveSetting("NORNEDOR", "CfgImp", "red" & i, c.R.ToString)
            SaveSetting("NORNEDOR", "CfgImp", "green" & i, c.G.ToString)
            SaveSetting("NORNEDOR", "CfgImp", "blue" & i, c.B.ToString)
        Next
        Me.Close()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub
End Class
