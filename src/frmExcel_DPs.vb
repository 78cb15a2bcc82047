''' <summary>
''' A form that lets the user enter Excel cell references for six DP fields, kept between runs in
''' the VB settings store under "NORNEDOR"/"CfgXLS". Load fills the boxes from the stored settings,
''' and FormClosed writes them back in upper case. Continuar and Atrás close the form and open the
''' next or previous form in the sequence.
''' </summary>
Public Class frmExcel_DPs

    Private Sub frmExcel_DPs_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This runs on every close, including Continuar and Atrás, so cleared boxes are stored as
        ' empty strings and "b5" is stored as "B5".
        SaveSetting("NORNEDOR", "CfgXLS", "celda_codigo_dp", tbCodigo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_unidades_dp", tbUnidades.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_textocorto_dp", tbTextoCorto.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_medicion_dp", tbMedicion.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_precio_dp", tbPrecio.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_importe_dp", tbImporte.Text.ToUpper)
    End Sub

    Private Sub frmExcel_DPs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = frmMain
        ' A missing setting yields "", so on first use every box starts empty.
        tbCodigo.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_codigo_dp", "")
        tbUnidades.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_unidades_dp", "")
        tbTextoCorto.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_textocorto_dp", "")
        tbMedicion.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_medicion_dp", "")
        tbPrecio.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_precio_dp", "")
        tbImporte.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_importe_dp", "")

        ' Selecting the first box's text lets typing replace it at once.
        tbCodigo.SelectAll()
    End Sub


    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' Close comes first, so FormClosed saves the settings before the next form is shown.
        Me.Close()
        frmExcel_Mediciones.Show()
    End Sub

    Private Sub btAtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAtras.Click
        Me.Close()
        frmExcel_Partidas.Show()
    End Sub

    Private Sub btEliminarDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminarDatos.Click
        ' Only the boxes are cleared here; the stored values become empty when the form closes.
        tbCodigo.Text = ""
        tbUnidades.Text = ""
        tbTextoCorto.Text = ""
        tbMedicion.Text = ""
        tbPrecio.Text = ""
        tbImporte.Text = ""
    End Sub

End Class
