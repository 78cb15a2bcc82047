''' <summary>
''' Listing chooser (File > Print and every listing dialog's Volver). It lists the items of
''' frmMain's listings menu and opens the chosen one through that menu item, so it uses the same
''' code-to-form map as the mnuListado*_Click handlers. It also holds the option helpers the
''' listing dialogs share.
''' </summary>
Public Class frmReports

    Private Sub frmReports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lbListados.Items.Clear()
            ' Separators are skipped; only the listings the menu offers now are shown.
            For Each item As ToolStripItem In frmMain.mnuImprimir.DropDownItems
                If TypeOf item Is ToolStripMenuItem AndAlso item.Available Then
                    lbListados.Items.Add(item.Text)
                End If
            Next
            If lbListados.Items.Count > 0 Then lbListados.SelectedIndex = 0
        Catch ex As Exception
            AddLog("frmReports.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        AbrirListado()
    End Sub

    Private Sub lbListados_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbListados.DoubleClick
        AbrirListado()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub AbrirListado()
        If lbListados.SelectedIndex < 0 Then Exit Sub
        Dim texto As String = lbListados.SelectedItem.ToString
        Me.Close()
        For Each item As ToolStripItem In frmMain.mnuImprimir.DropDownItems
            If TypeOf item Is ToolStripMenuItem AndAlso item.Text = texto Then
                item.PerformClick()
                Exit For
            End If
        Next
    End Sub

#Region "Opciones comunes de los listados"

    ''' <summary>
    ''' Fills the header combos with the remembered lines and the budget's own headers, as
    ''' frmReportUC.CargarCabeceras does.
    ''' </summary>
    Friend Shared Sub CargarCabeceras(ByVal cbCab1 As ComboBox, ByVal cbCab2 As ComboBox, ByVal cbCab3 As ComboBox)
        Dim cab As String
        For Each clave As String In New String() {"ImpCabOpc1", "ImpCabOpc1a", "ImpCabOpc1b", "ImpCabOpc1c"}
            cab = GetSetting("NORNEDOR", "Variables", clave, "")
            If cab <> "" Then cbCab1.Items.Add(cab)
        Next
        For Each clave As String In New String() {"ImpCabOpc2", "ImpCabOpc2a", "ImpCabOpc2b", "ImpCabOpc2c"}
            cab = GetSetting("NORNEDOR", "Variables", clave, "")
            If cab <> "" Then cbCab2.Items.Add(cab)
        Next
        cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
        cbCab2.Text = pmt.GetOtrosDatos("cab2", "")

        cbCab3.Items.Add(pmt.titulo)
        cab = pmt.GetOtrosDatos("NombreCabecera", "")
        ' "#Null#" records a third line left empty on purpose.
        If cab = "#Null#" Then
            cbCab3.Text = ""
        ElseIf cab <> "" Then
            cbCab3.Text = cab
        Else
            cbCab3.Text = pmt.titulo
        End If
    End Sub

    Friend Shared Sub GuardarCabeceras(ByVal cbCab1 As ComboBox, ByVal cbCab2 As ComboBox, ByVal cbCab3 As ComboBox)
        Dim sCab1 As String = cbCab1.Text.Replace("'", ".")
        Dim sCab2 As String = cbCab2.Text.Replace("'", ".")
        Dim sCab3 As String = cbCab3.Text.Replace("'", ".")
        modReports.GuardarCabeceras(sCab1, sCab2)
        pmt.UpdateOtrosDatos("cab1", sCab1)
        pmt.UpdateOtrosDatos("cab2", sCab2)
        If sCab3 = "" Then sCab3 = "#Null#"
        pmt.UpdateOtrosDatos("NombreCabecera", sCab3)
    End Sub

    ''' <summary>
    ''' Place and date, and the start page kept per listing in pagina_listado(numero_listado).
    ''' </summary>
    Friend Shared Sub CargarPie(ByVal tbFecha As TextBox, ByVal tbPag As TextBox)
        tbFecha.Text = pmt.GetOtrosDatos("fecha", Now.Day & " de " & StrConv(MonthName(Now.Month), VbStrConv.ProperCase) & " de " & Now.Year)
        If pagina_listado(numero_listado) > 0 Then
            tbPag.Text = pagina_listado(numero_listado).ToString
        Else
            tbPag.Text = "1"
        End If
    End Sub

    Friend Shared Sub GuardarPie(ByVal tbFecha As TextBox, ByVal tbPag As TextBox)
        Dim sFecha As String = tbFecha.Text.Replace("'", ".")
        SaveSetting("NORNEDOR", "Variables", "UltFecha", sFecha)
        pmt.UpdateOtrosDatos("fecha", sFecha)

        Dim sPag As String = tbPag.Text
        If Not esValidaPagina(sPag) Then sPag = "1"
        pagina_listado(numero_listado) = CInt(sPag)
        pmt.UpdateOtrosDatos("pagina", sPag)
    End Sub

    ''' <summary>
    ''' The logo box is enabled only when a logo is stored (global or budget), and remembers its
    ''' last choice under con_logo plus the listing number.
    ''' </summary>
    Friend Shared Sub CargarLogo(ByVal cbLogotipo As CheckBox)
        If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
            cbLogotipo.Enabled = GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> ""
        Else
            cbLogotipo.Enabled = pmt.GetOtrosDatos("imagenLogo", "") <> ""
        End If
        If cbLogotipo.Enabled Then
            cbLogotipo.Checked = GetSetting("NORNEDOR", "Variables", "con_logo" & numero_listado, "SI") = "SI"
        Else
            cbLogotipo.Checked = False
        End If
    End Sub

    Friend Shared Sub GuardarLogo(ByVal cbLogotipo As CheckBox)
        GuardarOpcion(cbLogotipo, "con_logo")
        SaveSetting("NORNEDOR", "Variables", "con_logo" & numero_listado, If(cbLogotipo.Checked, "SI", "NO"))
    End Sub

    Friend Shared Sub CargarOpcion(ByVal cb As CheckBox, ByVal campo As String, Optional ByVal defecto As String = "NO")
        cb.Checked = pmt.GetOtrosDatos(campo, defecto) = "SI"
    End Sub

    Friend Shared Sub GuardarOpcion(ByVal cb As CheckBox, ByVal campo As String)
        pmt.UpdateOtrosDatos(campo, If(cb.Checked, "SI", "NO"))
    End Sub

    ''' <summary>
    ''' Chapter combos of the budget (children of concept 0), as frmReportUC.CargarCapitulos.
    ''' </summary>
    Friend Shared Sub CargarCapitulos(ByVal cbDesde As ComboBox, ByVal cbHasta As ComboBox, ByVal rbCapitulos As RadioButton, ByVal rbSeleccion As RadioButton)
        With pmt.Concepto(0).Descomposicion
            For i As Integer = 0 To .numeroHijos - 1
                Dim codigo As String = pmt.Concepto(CLng(.data_view(i)("hijo"))).GetDataCodigo
                cbDesde.Items.Add(codigo)
                cbHasta.Items.Add(codigo)
            Next
        End With
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        cbDesde.Enabled = False
        cbHasta.Enabled = False
        ' A range needs at least two chapters.
        If cbDesde.Items.Count = 1 Then rbCapitulos.Enabled = False

        rbSeleccion.Enabled = frmGrid1.FlexGrid.Rows.Selected.Count > 0
        rbSeleccion.Checked = frmGrid1.FlexGrid.Rows.Selected.Count > 0
    End Sub

    ''' <summary>
    ''' Sets tipo_seleccion (and the chapter range) the listing routines read.
    ''' </summary>
    Friend Shared Sub GuardarAlcance(ByVal rbTodos As RadioButton, ByVal rbCapitulos As RadioButton, ByVal cbDesde As ComboBox, ByVal cbHasta As ComboBox)
        If rbTodos.Checked Then
            tipo_seleccion = "TODO"
        ElseIf rbCapitulos.Checked Then
            tipo_seleccion = "INTERVALO"
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        ElseIf ruta_grid1 = "/" Then
            tipo_seleccion = "SELECCION_CAPITULOS"
        ElseIf pmt.Concepto(CLng(GetLastNode(ruta_grid1))).contieneSubcapitulos Then
            tipo_seleccion = "SELECCION_CAPITULOS"
        Else
            tipo_seleccion = "SELECCION_PARTIDAS"
        End If
    End Sub

    ''' <summary>
    ''' Signature lines: each combo shows top and bottom joined by a space, and is split again at
    ''' the first comma when saved, the bottom line without that space (as frmReportRM does).
    ''' </summary>
    Friend Shared Sub CargarFirmas(ByVal cbIzq As ComboBox, ByVal cbCen As ComboBox, ByVal cbDer As ComboBox)
        For Each cb As ComboBox In New ComboBox() {cbIzq, cbCen, cbDer}
            cb.Items.AddRange(New String() {"EL ARQUITECTO,", "EL INGENIERO,", "EL ARQUITECTO TECNICO,", "EL INGENIERO TECNICO,", "EL CONTRATISTA,", "LA EMPRESA CONSTRUCTORA,", "LA DIRECCIÓN FACULTATIVA,", "EL DIRECTOR DE EJECUCIÓN DE LA OBRA", "EL DIRECTOR DE LA OBRA"})
        Next
        cbIzq.Text = Trim(pmt.GetOtrosDatos("firmaITop", "") & " " & pmt.GetOtrosDatos("firmaIBottom", ""))
        cbCen.Text = Trim(pmt.GetOtrosDatos("firmaCTop", "") & " " & pmt.GetOtrosDatos("firmaCBottom", ""))
        cbDer.Text = Trim(pmt.GetOtrosDatos("firmaDTop", "") & " " & pmt.GetOtrosDatos("firmaDBottom", ""))
    End Sub

    Friend Shared Sub GuardarFirmas(ByVal cbIzq As ComboBox, ByVal cbCen As ComboBox, ByVal cbDer As ComboBox)
        Dim lados() As String = {"I", "C", "D"}
        Dim combos() As ComboBox = {cbIzq, cbCen, cbDer}
        For i As Integer = 0 To 2
            Dim pie As String = combos(i).Text.Replace("'", ".")
            Dim arriba As String = pie
            Dim abajo As String = ""
            If pie.Contains(",") Then
                arriba = pie.Substring(0, pie.IndexOf(",") + 1)
                abajo = LTrim(pie.Substring(pie.IndexOf(",") + 1))
            End If
            pmt.UpdateOtrosDatos("firma" & lados(i) & "Top", arriba)
            pmt.UpdateOtrosDatos("firma" & lados(i) & "Bottom", abajo)
        Next
    End Sub

#End Region

End Class
