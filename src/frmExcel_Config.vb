''' <summary>
''' Edits seven on/off options that are kept as "SI"/"NO" strings in the per-user Visual Basic
''' settings store, under application "NORNEDOR" and section "CfgXLS". Load reads each key into its
''' checkbox and shows the form inside frmMain. The default button only resets the checkboxes.
''' Aplicar writes all seven keys and closes the form, while Cancelar closes it without writing
''' anything.
''' </summary>
Public Class frmExcel_Config

    Private Sub frmExcel_Config_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = frmMain
        ' A missing key falls back to "SI", so the box is checked. Any stored value other than
        ' exactly "SI", including "si", unchecks it.
        cbFuente.Checked = GetSetting("NORNEDOR", "CfgXLS", "chk_fuente", "SI") = "SI"
        cbEstilo.Checked = GetSetting("NORNEDOR", "CfgXLS", "chk_estilo", "SI") = "SI"
        cbColor.Checked = GetSetting("NORNEDOR", "CfgXLS", "chk_color", "SI") = "SI"
        cbTamaño.Checked = GetSetting("NORNEDOR", "CfgXLS", "chk_tamaño", "SI") = "SI"
        cbSubrayado.Checked = GetSetting("NORNEDOR", "CfgXLS", "chk_subrayado", "SI") = "SI"
        ' Alignment is the one option whose missing-key default is "NO". btDefecto_Click mirrors
        ' this by clearing only this box.
        cbAlineación.Checked = GetSetting("NORNEDOR", "CfgXLS", "chk_alineacion", "NO") = "SI"
        cbFondo.Checked = GetSetting("NORNEDOR", "CfgXLS", "chk_fondo", "SI") = "SI"
    End Sub

    ''' <summary>
    ''' Nothing is saved here, so closing with Cancelar afterwards keeps the stored values.
    ''' </summary>
    Private Sub btDefecto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDefecto.Click
        cbFuente.Checked = True
        cbEstilo.Checked = True
        cbColor.Checked = True
        cbTamaño.Checked = True
        cbSubrayado.Checked = True
        cbAlineación.Checked = False
        cbFondo.Checked = True
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The key names must match those read in Load exactly, including "chk_tamaño" with the ñ and
    ''' "chk_alineacion" without an accent.
    ''' </summary>
    Private Sub btAplicar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAplicar.Click
        If cbFuente.Checked Then
            SaveSetting("NORNEDOR", "CfgXLS", "chk_fuente", "SI")
        Else
            SaveSetting("NORNEDOR", "CfgXLS", "chk_fuente", "NO")
        End If

        If cbEstilo.Checked Then
            SaveSetting("NORNEDOR", "CfgXLS", "chk_estilo", "SI")
        Else
            SaveSetting("NORNEDOR", "CfgXLS", "chk_estilo", "NO")
        End If

        If cbColor.Checked Then
            SaveSetting("NORNEDOR", "CfgXLS", "chk_color", "SI")
        Else
            SaveSetting("NORNEDOR", "CfgXLS", "chk_color", "NO")
        End If

        If cbTamaño.Checked Then
            SaveSetting("NORNEDOR", "CfgXLS", "chk_tamaño", "SI")
        Else
            SaveSetting("NORNEDOR", "CfgXLS", "chk_tamaño", "NO")
        End If

        If cbSubrayado.Checked Then
            SaveSetting("NORNEDOR", "CfgXLS", "chk_subrayado", "SI")
        Else
            SaveSetting("NORNEDOR", "CfgXLS", "chk_subrayado", "NO")
        End If

        If cbAlineación.Checked Then
            SaveSetting("NORNEDOR", "CfgXLS", "chk_alineacion", "SI")
        Else
            SaveSetting("NORNEDOR", "CfgXLS", "chk_alineacion", "NO")
        End If

        If cbFondo.Checked Then
            SaveSetting("NORNEDOR", "CfgXLS", "chk_fondo", "SI")
        Else
            SaveSetting("NORNEDOR", "CfgXLS", "chk_fondo", "NO")
        End If
        Me.Close()
    End Sub

End Class
