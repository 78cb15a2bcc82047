' Builds and refreshes a code-lookup dropdown under the grid's cell editor, defines the dimmed
' cell styles for the grid, clears row selection, and opens the print and price forms from the
' grid menu. ActualizarDesplegable calls RellenarLista, which reads the text in FlexGrid.Editor
' and fills lbPredict in one of two ways: if the text is an existing code, it lists that concept's
' children, but only when it is a chapter; otherwise it runs a prefix search in the Conceptos
' table. ActualizarDesplegable then sizes lbPredict and places Panel1 just below the editor. The
' members share FlexGrid, lbPredict, Panel1, db_pmt, pmt and id_linea_actual.
' ConfigurarEstilosAtenuados needs the styles Normal and CustomStyle1 to CustomStyle13 to exist
' already, because it fetches them by name before basing new styles on them.
Imports System
Imports System.Data
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb
Imports ADODB
Imports BrateTo.modTools
Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

#Region "Código General"

    ''' <summary>
    ''' Clears the Selected flag on every row, starting at row 0 so fixed rows are included; on an
    ''' empty grid the loop does not run.
    ''' </summary>
    Public Sub DeseleccionarFilas()
        Try
            For i As Integer = 0 To FlexGrid.Rows.Count - 1
                FlexGrid.Rows(i).Selected = False
            Next
        Catch ex As Exception
            ' Failures are only written to the log with the method name as a prefix, so the caller
            ' never sees an exception from this method.
            AddLog("frmGrid1.DeseleccionarFilas: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Estilos"
    ''' <summary>
    ''' Sets one font family and size on the base grid styles, then adds derived styles named
    ''' Atenuado_&lt;column&gt; plus an optional suffix. The suffix picks the base style and so the
    ''' font weight: none or _c uses Normal, _n uses CustomStyle1, _ia uses 2, _im uses 3, _cn uses
    ''' 4, _pn uses 5, _o uses 6, _a uses 7, _oa uses 8, _oc uses 9, _ocs uses 10 and _scn uses 12.
    ''' Every _scn style gets the same RosyBrown fill at alpha 150, whatever its column.
    ''' </summary>
    Private Sub ConfigurarEstilosAtenuados()
        Dim stylName As String
        Dim sysStyle As C1.Win.C1FlexGrid.CellStyle
        ' GetSetting reads the per-user VB application settings under "NORNEDOR"/"CfgUser" and
        ' falls back to Tahoma and size 8 when a key is absent.
        Dim dFontFamily As String = GetSetting("NORNEDOR", "CfgUser", "confFontFamiliy", "Tahoma")
        ' CSng throws if the stored value is not numeric, and this method has no handler, so the
        ' exception reaches the caller and no styles are added.
        Dim dFontSize As Single = CSng(GetSetting("NORNEDOR", "CfgUser", "confFontSize", "8"))
        Dim dFont As New System.Drawing.Font(dFontFamily, dFontSize)
        ' Normal gets a regular font; below, CustomStyle1, 2, 4, 5, 10 and 12 are bold and the
        ' rest are regular. Every style therefore shares the configured family and size.
        FlexGrid.Styles.Item("Normal").Font = dFont
        FlexGrid.Styles.Item("CustomStyle1").Font = New Font(dFontFamily, dFontSize, FontStyle.Bold)
        FlexGrid.Styles.Item("CustomStyle2").Font = New Font(dFontFamily, dFontSize, FontStyle.Bold)
        FlexGrid.Styles.Item("CustomStyle3").Font = New Font(dFontFamily, dFontSize)
        FlexGrid.Styles.Item("CustomStyle4").Font = New Font(dFontFamily, dFontSize, FontStyle.Bold)
        FlexGrid.Styles.Item("CustomStyle5").Font = New Font(dFontFamily, dFontSize, FontStyle.Bold)
        FlexGrid.Styles.Item("CustomStyle6").Font = New Font(dFontFamily, dFontSize)
        FlexGrid.Styles.Item("CustomStyle7").Font = New Font(dFontFamily, dFontSize)
        FlexGrid.Styles.Item("CustomStyle8").Font = New Font(dFontFamily, dFontSize)
        FlexGrid.Styles.Item("CustomStyle9").Font = New Font(dFontFamily, dFontSize)
        FlexGrid.Styles.Item("CustomStyle10").Font = New Font(dFontFamily, dFontSize, FontStyle.Bold)
        FlexGrid.Styles.Item("CustomStyle11").Font = New Font(dFontFamily, dFontSize)
        FlexGrid.Styles.Item("CustomStyle12").Font = New Font(dFontFamily, dFontSize, FontStyle.Bold)
        FlexGrid.Styles.Item("CustomStyle13").Font = New Font(dFontFamily, dFontSize)
        stylName = "Atenuado_posicion" 'Color al posición
        ' Styles.Add(name, base) creates a style from an existing one, so properties not set
        ' afterwards, such as the font, come from the base. The fonts are set above, before any of
        ' these Add calls.
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        ' FromArgb(alpha, color) keeps the named color and sets its opacity. Alpha 175 is about
        ' 69% of 255, so this position fill is much stronger than the alpha-50 fills (about 20%)
        ' used for most code cells below.
        sysStyle.BackColor = Color.FromArgb(175, Color.CadetBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        sysStyle.Border.Color = Color.Black
        stylName = "Atenuado_posicion_o" 'Color al posición
        ' The _o, _a and _oa position variants differ only in base style and fill color; all of
        ' them centre their text.
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle6")
        sysStyle.BackColor = Color.FromArgb(225, Color.MediumTurquoise)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        stylName = "Atenuado_posicion_a" 'Color al posición
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle7")
        sysStyle.BackColor = Color.FromArgb(175, Color.LightYellow)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        stylName = "Atenuado_posicion_oa" 'Color al posición
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle8")
        sysStyle.BackColor = Color.FromArgb(175, Color.DarkSeaGreen)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        stylName = "Atenuado_codigo" 'Color al código
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        ' Uses the same CadetBlue as Atenuado_posicion, but at alpha 50, so the code column looks
        ' much paler than the position column.
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_codigo_c" 'Color al código
        ' The _c variants for code, textocorto, extra and info all use a SteelBlue fill at alpha
        ' 150 with white text on a Normal base.
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(150, Color.SteelBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        sysStyle.ForeColor = Color.White
        stylName = "Atenuado_codigo_ia" 'Color al código (Impreso no certificado)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle2")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_codigo_im" 'Color al código (Impreso no certificado)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle3")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_codigo_cn" 'Color al código
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle4")
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_codigo_scn" 'Color al código
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_codigo_pn" 'Color al código (Parent)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle5")
        sysStyle.BackColor = Color.FromArgb(50, Color.SteelBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_codigo_o" 'Color al código
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle6")
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_codigo_a" 'Color al código
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle7")
        sysStyle.BackColor = Color.FromArgb(175, Color.LightYellow)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_codigo_oa" 'Color al código
        ' No TextAlign is set here, so this style keeps the alignment of CustomStyle8. Its fill
        ' matches _a, not the DarkSeaGreen used by Atenuado_posicion_oa.
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle8")
        sysStyle.BackColor = Color.FromArgb(175, Color.LightYellow)
        stylName = "Atenuado_codigo_oc" 'Color al código de un concepto clonado (certificaciones)
        ' _oc and _ocs share the Sienna fill at alpha 175. They differ only in base style:
        ' CustomStyle10 is bold and CustomStyle9 is not.
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle9")
        sysStyle.BackColor = Color.FromArgb(175, Color.Sienna)
        stylName = "Atenuado_codigo_ocs" 'Color al código de un concepto clonado (certificaciones) (sincronizado)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle10")
        sysStyle.BackColor = Color.FromArgb(175, Color.Sienna)
        stylName = "Atenuado_ud" 'Color al ud
        ' The unit column variants mirror the code variants, but their text is centred instead of
        ' left-aligned.
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        stylName = "Atenuado_ud_cn" 'Color al ud
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle4")
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        stylName = "Atenuado_ud_scn" 'Color al ud
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_ud_pn" 'Color al ud (Parent)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle5")
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        sysStyle.BackColor = Color.FromArgb(50, Color.SteelBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        stylName = "Atenuado_ud_ia" 'Color a la ud (Impreso no certificado)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle2")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        stylName = "Atenuado_ud_im" 'Color a la ud (Impreso no certificado)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle3")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        stylName = "Atenuado_textocorto" 'Color al textocorto
        ' The plain, _c, _cn, _scn and _pn textocorto styles set no alignment and keep their
        ' base's. Only the _ia, _im, _oc and _ocs variants force left alignment.
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        stylName = "Atenuado_textocorto_c" 'Color al textocorto
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(150, Color.SteelBlue)
        sysStyle.ForeColor = Color.White
        stylName = "Atenuado_textocorto_cn" 'Color al textocorto
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle4")
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        stylName = "Atenuado_textocorto_scn" 'Color al textocorto
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_textocorto_pn" 'Color al textocorto
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle5")
        sysStyle.BackColor = Color.FromArgb(50, Color.SteelBlue)
        stylName = "Atenuado_textocorto_ia" 'Color al textocorto (Impreso no certificado)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle2")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_textocorto_im" 'Color al textocorto (Impreso no certificado)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle3")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_textocorto_oc" 'Color al textocorto de un concepto clonado (certificaciones)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle9")
        sysStyle.BackColor = Color.FromArgb(150, Color.Sienna)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_textocorto_ocs" 'Color al textocorto de un concepto clonado (certificaciones) (sincronizado)
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle10")
        sysStyle.BackColor = Color.FromArgb(150, Color.Sienna)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        ' The extra and info families repeat the textocorto pattern exactly, suffix for suffix,
        ' except that they have no _oc or _ocs variants.
        stylName = "Atenuado_extra"
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        stylName = "Atenuado_extra_c"
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(150, Color.SteelBlue)
        sysStyle.ForeColor = Color.White
        stylName = "Atenuado_extra_cn"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle4")
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        stylName = "Atenuado_extra_scn"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_extra_pn"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle5")
        sysStyle.BackColor = Color.FromArgb(50, Color.SteelBlue)
        stylName = "Atenuado_extra_ia"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle2")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_extra_im"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle3")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_info"
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        stylName = "Atenuado_info_c"
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(150, Color.SteelBlue)
        sysStyle.ForeColor = Color.White
        stylName = "Atenuado_info_cn"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle4")
        sysStyle.BackColor = Color.FromArgb(50, Color.CadetBlue)
        stylName = "Atenuado_info_scn"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_info_pn"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle5")
        sysStyle.BackColor = Color.FromArgb(50, Color.SteelBlue)
        stylName = "Atenuado_info_ia"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle2")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_info_im"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle3")
        sysStyle.BackColor = Color.FromArgb(150, Color.AliceBlue)
        sysStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        stylName = "Atenuado_precio" 'Color al precio
        ' The value columns from here on only have a plain style and an _scn style. The certified
        ' quantity and amount columns add an _n style on bold CustomStyle1.
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(125, Color.DarkSeaGreen)
        stylName = "Atenuado_precio_scn" 'Color al precio
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_factor" 'Color al factor
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(125, Color.Honeydew)
        stylName = "Atenuado_cant_real" 'Color a la cantidad real
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        ' Real quantity and real amount share a LightGoldenrodYellow fill with Maroon text, so
        ' they read as one group.
        sysStyle.BackColor = Color.FromArgb(175, Color.LightGoldenrodYellow)
        sysStyle.ForeColor = Color.Maroon
        stylName = "Atenuado_cant_real_scn" 'Color a la cantidad real
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_imp_real" 'Color al importe real
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(175, Color.LightGoldenrodYellow)
        sysStyle.ForeColor = Color.Maroon
        stylName = "Atenuado_imp_real_scn" 'Color al importe real
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_cant_cert" 'Color a la cantidad certificada
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        ' The certified quantity and amount styles, including their bold _n forms, all use Azure
        ' at alpha 175.
        sysStyle.BackColor = Color.FromArgb(175, Color.Azure)
        stylName = "Atenuado_cant_cert_scn" 'Color a la cantidad certificada
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_cant_cert_n" 'Color a la cantidad certificada
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle1")
        sysStyle.BackColor = Color.FromArgb(175, Color.Azure)
        stylName = "Atenuado_imp_cert" 'Color al importe certificado
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(175, Color.Azure)
        stylName = "Atenuado_imp_cert_scn" 'Color al importe certificado
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_imp_cert_n" 'Color al importe certificado
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle1")
        sysStyle.BackColor = Color.FromArgb(175, Color.Azure)
        stylName = "Atenuado_cant_tipo" 'Color a la cantidad del tipo
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(175, Color.Silver)
        stylName = "Atenuado_cant_tipo_scn" 'Color a la cantidad del tipo
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_imp_tipo" 'Color al importe del tipo
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(175, Color.Silver)
        stylName = "Atenuado_imp_tipo_scn" 'Color al importe del tipo
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_porcentaje" 'Color a la cantidad del porcentaje
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        ' Percentage, type deviation and usage share a DarkSlateGray fill at alpha 175 with white
        ' text for contrast.
        sysStyle.BackColor = Color.FromArgb(175, Color.DarkSlateGray)
        sysStyle.ForeColor = Color.White
        stylName = "Atenuado_porcentaje_scn" 'Color a la cantidad del porcentaje
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_desv_tipo"
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(175, Color.DarkSlateGray)
        sysStyle.ForeColor = Color.White
        stylName = "Atenuado_desv_tipo_scn"
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
        stylName = "Atenuado_uso" 'Color a la cantidad del uso
        sysStyle = FlexGrid.Styles.Add(stylName, "Normal")
        sysStyle.BackColor = Color.FromArgb(175, Color.DarkSlateGray)
        sysStyle.ForeColor = Color.White
        stylName = "Atenuado_uso_scn" 'Color a la cantidad del uso
        sysStyle = FlexGrid.Styles.Add(stylName, "CustomStyle12")
        sysStyle.BackColor = Color.FromArgb(150, Color.RosyBrown)
    End Sub
#End Region

#Region "Menú contextual"
    Private Sub mnuOpcionesRejillaImprimirDetalles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaImprimirDetalles.Click
        ' Uses the default form instance and shows it without blocking, so the grid stays usable
        ' while the report window is open.
        frmReportIP.Show()
    End Sub

    Private Sub mnuOpcionesRejillaModificarPrecioP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaModificarPrecioP.Click
        ' Takes the "hijo" concept id from the pmt line at id_linea_actual, which is the current
        ' line's child concept, before the price form is opened.
        Dim id_concepto As Long = pmt.Partida(id_linea_actual).GetDataLong("hijo")
        frmPriceP.Show()
        ' Called after Show on the same default instance. The form receives both the concept id
        ' and pmt, so it loads the price of that concept from that object.
        frmPriceP.CargarPrecio(id_concepto, pmt)
    End Sub

#End Region

#Region "Desplegable"
    ''' <summary>
    ''' Refreshes the list, then sizes it and places it under the active cell editor. If the list is
    ''' empty, the panel is hidden instead.
    ''' </summary>
    Private Sub ActualizarDesplegable()
        ' The background is set back to white on every refresh.
        lbPredict.BackColor = Color.White
        RellenarLista()
        If Me.lbPredict.Items.Count > 0 Then
            Dim l, t As Integer
            ' Height rules: one item gives 19 px; 2 to 15 items give 2 + 16 per item, so 4 items
            ' give 66 px and 15 give 242; more than 15 items are capped at 244 px.
            If Me.lbPredict.Items.Count = 1 Then
                Me.lbPredict.Height = 19
            ElseIf Me.lbPredict.Items.Count > 15 Then
                Me.lbPredict.Height = 244
            Else
                Me.lbPredict.Height = 2 + 16 * Me.lbPredict.Items.Count
            End If
            ' The panel takes the list's height so the list fills it exactly.
            Me.Panel1.Height = Me.lbPredict.Height
            l = FlexGrid.Editor.Location.X
            ' Left edge aligned with the editor and top edge at the editor's bottom, so the
            ' dropdown opens directly under the cell being typed in.
            t = FlexGrid.Editor.Location.Y + FlexGrid.Editor.Height
            Me.Panel1.Location = New Point(l, t)
            Me.Panel1.Visible = True
            ' Brought to the front so the panel draws over the grid rather than behind it.
            Me.Panel1.BringToFront()
        Else
            ' Also reached when the typed code exists but is not a chapter, because that path adds
            ' no items.
            Me.Panel1.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fills lbPredict from the editor text. An exact existing code lists the children of that
    ''' chapter; any other text is used as a code prefix for a database search. The two paths never
    ''' combine.
    ''' </summary>
    Private Sub RellenarLista()
        Dim SQL, codigo, textocorto, precio, unidades, parent, campo As String
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView
        Dim id_concepto As Long
        Dim i As Integer
        Dim strCodigo As String = FlexGrid.Editor.Text
        ' Text color is set back to black on each fill, and the old items are removed before
        ' either path adds new ones.
        Me.lbPredict.ForeColor = Color.Black
        Me.lbPredict.Items.Clear()

        ' An exact match takes this branch even when the concept is not a chapter. In that case
        ' the list stays empty and the prefix search below is not run.
        If db_pmt.ExisteConcepto(strCodigo) Then
            Dim pConcepto As clsConcepto
            Dim hConcepto As clsConcepto
            Dim pDescomposicion As clsDescomposicion
            pConcepto = db_pmt.Concepto(strCodigo)
            If pConcepto.esCapitulo Then
                pDescomposicion = pConcepto.Descomposicion()
                ' Walks the decomposition rows from 0 to numeroHijos - 1 and loads each child
                ' concept by the id in its "hijo" column.
                For i = 0 To pDescomposicion.numeroHijos - 1
                    id_concepto = CLng(pDescomposicion.data_view(i)("hijo"))
                    hConcepto = db_pmt.Concepto(id_concepto)
                    codigo = hConcepto.GetDataCodigo.PadRight(10)
                    textocorto = hConcepto.GetDataTextoCorto.PadRight(46)
                    unidades = hConcepto.GetDataUnidades.PadRight(3)
                    ' Child chapters show only code and text. Other children also show units and a
                    ' price right-aligned in 15 characters.
                    If hConcepto.esCapitulo Then
                        lbPredict.Items.Add(codigo + "  " + textocorto)
                    Else
                        precio = Format2D(hConcepto.GetDataPrecio.ToString).PadLeft(15)
                        lbPredict.Items.Add(codigo + "  " + unidades + " " + textocorto + "  " + precio)
                    End If
                Next
            End If
        Else
            ' Returns at most 500 codes, shortest first and then alphabetically. For the input
            ' "E0", the results "E01" and "E02" come before "E011".
            SQL = "SELECT TOP 500 codigo, textocorto, precio FROM Conceptos" & _
            " WHERE [codigo] LIKE ? ORDER BY LEN(codigo), codigo"
            cmd = New OleDbCommand(SQL, db_pmt.cnn)
            ' OleDb parameters are positional, so the "?" name is ignored. The text is passed as a
            ' value with "%" appended, so "E0" matches every code starting with "E0". Any % or _
            ' the user types also acts as a wildcard.
            cmd.Parameters.AddWithValue("?", strCodigo & "%")
            da = New OleDbDataAdapter(cmd)
            ds = New DataSet
            ' Fill opens the connection if it is closed and closes it again afterwards; an already
            ' open connection is left open.
            da.Fill(ds, "Conceptos")
            dv = New DataView(ds.Tables("Conceptos"))

            If dv.Count > 0 Then
                Me.lbPredict.Items.Clear()
            End If
            For i = 0 To dv.Count - 1
                ' DBNull.ToString gives an empty string, so a missing code or text becomes blank
                ' padding instead of an error.
                codigo = dv(i)("codigo").ToString.PadRight(10)
                textocorto = dv(i)("textocorto").ToString.PadRight(46)

                ' Rows with no price or a price of exactly 0 are listed without a price. This path
                ' never shows units, so its lines are laid out differently from the
                ' chapter-children lines above.
                If IsDBNull(dv(i)("precio")) OrElse CDbl(dv(i)("precio")) = 0 Then
                    Me.lbPredict.Items.Add(codigo + "  " + textocorto)
                Else
                    ' Format2D receives the price as a string. Its result is padded on the left to
                    ' 15 characters so the last digits line up across rows.
                    precio = Format2D(dv(i)("precio").ToString).PadLeft(15)
                    Me.lbPredict.Items.Add(codigo + "  " + textocorto + "  " + precio)
                End If

            Next
        End If


    End Sub
#End Region

End Class
