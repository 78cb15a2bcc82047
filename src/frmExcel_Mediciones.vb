''' <summary>
''' Collects the worksheet cell addresses of the six measurement fields (comment, units, length,
''' width, height, partial) and keeps them in the NORNEDOR/CfgXLS settings. Load restores the stored
''' addresses, and FormClosed writes them back however the form is closed. Continuar upper-cases and
''' saves the six cells, then checks them and stops on the first bad entry. If they pass, it sets
''' the con_mediciones flag, closes the form, stores the budget name and path taken from ruta_excel,
''' calls AbrirPlantillaXLS_PMT and closes frmMain.
''' </summary>
Public Class frmExcel_Mediciones

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click

        ' Upper-casing turns an entry such as "b7" into "B7", so the stored and checked addresses
        ' always use capital column letters.
        tbComentario.Text = tbComentario.Text.ToUpper
        tbUnidades.Text = tbUnidades.Text.ToUpper
        tbLongitud.Text = tbLongitud.Text.ToUpper
        tbAnchura.Text = tbAnchura.Text.ToUpper
        tbAltura.Text = tbAltura.Text.ToUpper
        tbParcial.Text = tbParcial.Text.ToUpper

        ' These saves run before validation, so even a rejected entry is kept and shown again the
        ' next time the form loads.
        SaveSetting("NORNEDOR", "CfgXLS", "celda_comentario_medicion", tbComentario.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_unidades_medicion", tbUnidades.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_longitud_medicion", tbLongitud.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_anchura_medicion", tbAnchura.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_altura_medicion", tbAltura.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_parcial_medicion", tbParcial.Text.ToUpper)


        'Control de error de entrada de datos
        If tbComentario.Text.Length = 1 Or tbUnidades.Text.Length = 1 Or tbLongitud.Text.Length = 1 Or tbAnchura.Text.Length = 1 _
            Or tbAltura.Text.Length = 1 Or tbParcial.Text.Length = 1 Then

            ' A one-character entry such as "B" has no row and is rejected here. An empty field
            ' has length 0, passes this check and counts as unmapped.
            MessageBox.Show("Error en los datos introducidos, recuerde que las celdas tiene el formato" & vbCrLf & "(columna)(fila), por ejemplo: B7", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Each field goes through esValidaCelda in turn, and the first one that returns False ends
        ' the handler with the form still open.
        If esValidaCelda(tbComentario.Text) = False Then Exit Sub
        If esValidaCelda(tbUnidades.Text) = False Then Exit Sub
        If esValidaCelda(tbAnchura.Text) = False Then Exit Sub
        If esValidaCelda(tbAltura.Text) = False Then Exit Sub
        If esValidaCelda(tbLongitud.Text) = False Then Exit Sub
        If esValidaCelda(tbParcial.Text) = False Then Exit Sub

        ' The flag is "NO" only when all six fields are empty. Filling even one field sets it to
        ' "SI".
        If tbComentario.Text = "" And tbUnidades.Text = "" And tbAnchura.Text = "" And tbAltura.Text = "" And tbLongitud.Text = "" And tbParcial.Text = "" Then

            SaveSetting("NORNEDOR", "CfgXLS", "con_mediciones", "NO")

        Else

            SaveSetting("NORNEDOR", "CfgXLS", "con_mediciones", "SI")
        End If

        ' The handler keeps running after Close. The FormClosed handler saves the same six
        ' addresses again.
        Me.Close()
        ' ".xlsx" is removed before ".xls", so "Obra.xlsx" becomes "Obra". In the other order it
        ' would become "Obrax".
        Dim nombrePresupuesto As String = My.Computer.FileSystem.GetFileInfo(ruta_excel).Name.Replace(".xlsx", "").Replace(".xls", "")
        SaveSetting("NORNEDOR", "CfgXLS", "nombre_presupuesto", nombrePresupuesto)
        SaveSetting("NORNEDOR", "CfgXLS", "ruta_presupuesto", ruta_excel)

        AbrirPlantillaXLS_PMT()

        ' frmMain is the MDI parent assigned in Load.
        frmMain.Close()

    End Sub

    Private Sub btAtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAtras.Click
        ' Closing first saves the addresses through FormClosed, then the previous step's form is
        ' shown.
        Me.Close()
        frmExcel_Partidas.Show()
    End Sub

    Private Sub frmExcel_Mediciones_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        SaveSetting("NORNEDOR", "CfgXLS", "celda_comentario_medicion", tbComentario.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_unidades_medicion", tbUnidades.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_longitud_medicion", tbLongitud.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_anchura_medicion", tbAnchura.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_altura_medicion", tbAltura.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_parcial_medicion", tbParcial.Text.ToUpper)
    End Sub

    Private Sub frmExcel_Mediciones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form opens as an MDI child inside frmMain.
        Me.MdiParent = frmMain

        ' The default "" leaves a field blank when no address has been stored yet.
        tbComentario.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_comentario_medicion", "")
        tbUnidades.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_unidades_medicion", "")
        tbLongitud.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_longitud_medicion", "")
        tbAnchura.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_anchura_medicion", "")
        tbAltura.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_altura_medicion", "")
        tbParcial.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_parcial_medicion", "")

        tbComentario.SelectAll()
    End Sub

    Private Sub btConfigurar_Click(sender As System.Object, e As System.EventArgs) Handles btConfigurar.Click

        frmExcel_Config.Show()

    End Sub

    Private Sub btEliminarDatos_Click(sender As System.Object, e As System.EventArgs) Handles btEliminarDatos.Click

        ' Once all six fields are cleared, Continuar passes every check and stores con_mediciones
        ' as "NO".
        tbComentario.Text = ""
        tbUnidades.Text = ""
        tbLongitud.Text = ""
        tbAnchura.Text = ""
        tbAltura.Text = ""
        tbParcial.Text = ""

    End Sub


End Class
