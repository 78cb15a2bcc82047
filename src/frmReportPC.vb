' Collects the options for the comparative report listing, stores them in the project data (`pmt`)
' and in saved settings, and then either builds the listing or goes back to the reports menu. Load
' checks the budget first: with no chapters or a zero real total it closes the form through a
' deferred call. Otherwise it disables the environment, fills the chapter, header, date and page
' controls from stored values, and shows the form. `GuardarOpciones` must run before
' `CargarListado_Comparativo`, because it sets the shared selection variables and the stored
' headers, date, page and logo flag. FormClosed re-enables the environment whichever way the form
' closes.
Imports BrateTo.modVarTypes
Imports BrateTo.modTools
Imports BrateTo.modKernel
Imports BrateTo.modReports

Public Class frmReportPC
    ''' <summary>
    ''' True until Load reaches its end without error. While it is true the radio button Click
    ''' handlers change nothing, so they cannot reset the combos during loading.
    ''' </summary>
    Dim isOpening As Boolean = True

    Private Sub frmReportPC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden while the checks run, so a form closed by them is never seen.
            ' `Me.Show` near the end of Load reveals it.
            Me.Visible = False

            UpdateDataSetPMT()
            ' Slot 4 is this report's entry in `pagina_listado`, and `GuardarOpciones` writes the
            ' chosen page back into the same slot.
            numero_listado = 4

            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            ElseIf (pmt.totalReal = 0) Then
                MessageBox.Show("El presupuesto real es igual a cero.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If


            ' Paired with `ActivarEntorno` in FormClosed.
            DesactivarEntorno()
            CargarCapitulos()

            ' When `imgLogoAll` is "SI", the logo comes from the global setting. Otherwise it
            ' comes from the project's own data. The checkbox is only enabled when that logo value
            ' is non-empty.
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                cbLogotipo.Enabled = GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> ""
            Else
                cbLogotipo.Enabled = pmt.GetOtrosDatos("imagenLogo") <> ""
            End If

            If cbLogotipo.Enabled Then
                ' Restores the last logo choice saved under `con_logo4`, defaulting to "SI".
                cbLogotipo.Checked = GetSetting("NORNEDOR", "Variables", "con_logo4", "SI") = "SI"
            Else
                cbLogotipo.Checked = False
            End If

            cbTipoDocumento.Items.Add("PROYECTO MODIFICADO")
            cbTipoDocumento.Items.Add("LIQUIDACIÓN DE OBRA")
            cbTipoDocumento.Text = "LIQUIDACIÓN DE OBRA"

            CargarCabeceras()
            ' Uses the date stored in the project. If there is none, it uses today's day, the
            ' capitalised month name and the year, joined by " de ".
            tbFecha.Text = pmt.GetOtrosDatos("fecha", Now.Day & " de " & _
                StrConv(MonthName(Now.Month), VbStrConv.ProperCase) & " de " & _
                Now.Year)

            ' Reuses the last page used for this report when it is positive, otherwise starts at
            ' 1.
            If pagina_listado(numero_listado) > 0 Then
                tbPag.Text = pagina_listado(numero_listado)
            Else
                tbPag.Text = "1"
            End If

            Me.Show()
            isOpening = False
        Catch er As Exception
            ' Any load error closes the form through a deferred call and is logged. `isOpening`
            ' stays true.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportPC.Load: " & er.Message)
        End Try

    End Sub

    Private Sub frmReportPC_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ActivarEntorno()
    End Sub

    Private Sub CargarCapitulos()
        Dim codigo As String, dhijo As clsConcepto

        ' Walks the children of concept 0 in view order and adds each code to both combos. Combo
        ' index n is therefore the n-th top-level chapter.
        With pmt.Concepto(0).Descomposicion
            For n As Integer = 0 To .numeroHijos - 1
                dhijo = pmt.Concepto(CType(.data_view(n).Item("hijo"), Long))
                codigo = dhijo.GetDataCodigo

                cbDesde.Items.Add(codigo)
                cbHasta.Items.Add(codigo)
            Next
        End With

        ' The default range covers every chapter, from the first code to the last.
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1

        cbDesde.Enabled = False
        cbHasta.Enabled = False
        ' With a single chapter a range adds nothing, so that option is disabled.
        If cbDesde.Items.Count = 1 Then
            rbCapitulos.Enabled = False
        End If

        ' The selection option is offered, and pre-checked, only when rows are selected in
        ' `frmGrid1`.
        rbSeleccion.Enabled = (frmGrid1.FlexGrid.Rows.Selected.Count > 0)
        rbSeleccion.Checked = (frmGrid1.FlexGrid.Rows.Selected.Count > 0)
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    Private Sub rbTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTodos.Click
        If Not isOpening Then
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1
            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If
    End Sub

    Private Sub rbCapitulos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCapitulos.Click
        If Not isOpening Then
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1
            cbDesde.Enabled = True
            cbHasta.Enabled = True
        End If
    End Sub


    Private Sub rbSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSeleccion.Click
        If Not isOpening Then
            cbDesde.Text = ""
            cbHasta.Text = ""
            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' Options are saved before closing, so the listing reads the new values.
        GuardarOpciones()
        Me.Close()
        CargarListado_Comparativo()
    End Sub

    Private Sub GuardarOpciones()
        Dim cabecera1 As String, cabecera2 As String, cabecera3 As String
        Dim cPag As String
        Dim cFecha As String
        Dim ult As Long
        Dim cn As clsConcepto


        pmt.UpdateOtrosDatos("tituloRes", cbTipoDocumento.Text)

        If rbTodos.Checked Then
            tipo_seleccion = "TODO"

        ElseIf rbCapitulos.Checked Then
            tipo_seleccion = "INTERVALO"
            ' Converts the 0-based combo indexes to 1-based chapter numbers. Picking the first and
            ' third codes gives 1 and 3.
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1

        ElseIf ruta_grid1 = "/" Then
            tipo_seleccion = "SELECCION_CAPITULOS"

        Else
            ult = CType(GetLastNode(ruta_grid1), Long)
            cn = pmt.Concepto(ult)

            If cn.contieneSubcapitulos Then
                tipo_seleccion = "SELECCION_CAPITULOS"
            Else
                tipo_seleccion = "SELECCION_PARTIDAS"
            End If
        End If

        ' Apostrophes become periods. "Obra 'A'" is stored as "Obra .A.".
        cabecera1 = cbCab1.Text.Replace("'", ".")
        cabecera2 = cbCab2.Text.Replace("'", ".")
        cabecera3 = cbCab3.Text.Replace("'", ".")
        GuardarCabeceras(cabecera1, cabecera2)

        pmt.UpdateOtrosDatos("cab1", cabecera1)
        pmt.UpdateOtrosDatos("cab2", cabecera2)

        ' An empty third header is stored as the "#Null#" marker. `CargarCabeceras` can then tell
        ' a deliberately cleared header from a missing one, which falls back to the project title.
        If cabecera3 = "" Then cabecera3 = "#Null#"
        pmt.UpdateOtrosDatos("NombreCabecera", cabecera3)

        cFecha = tbFecha.Text.Replace("'", ".")
        SaveSetting("NORNEDOR", "Variables", "UltFecha", cFecha)
        pmt.UpdateOtrosDatos("fecha", cFecha)
        
        cPag = tbPag.Text
        ' Page text rejected by `esValidaPagina` becomes "1" before `CInt`, so the conversion gets
        ' a page that check accepts.
        If Not esValidaPagina(cPag) Then
            cPag = "1"
        End If
        pagina_listado(numero_listado) = CInt(cPag)
        pmt.UpdateOtrosDatos("pagina", cPag)

        ' The logo choice is kept per project and also as the global default that Load reads back.
        If cbLogotipo.Checked Then
            pmt.UpdateOtrosDatos("con_logo", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_logo4", "SI")
        Else
            pmt.UpdateOtrosDatos("con_logo", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_logo4", "NO")
        End If

    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each of the first two header combos gets up to four saved options, skipping empty ones. The
    ''' current text then comes from the project data.
    ''' </summary>
    Private Sub CargarCabeceras()
        Dim linea As String, dato1 As String

        linea = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
        If linea <> "" Then cbCab1.Items.Add(linea)
        linea = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
        If linea <> "" Then cbCab1.Items.Add(linea)
        linea = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
        If linea <> "" Then cbCab1.Items.Add(linea)
        linea = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
        If linea <> "" Then cbCab1.Items.Add(linea)

        linea = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
        If linea <> "" Then cbCab2.Items.Add(linea)
        linea = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
        If linea <> "" Then cbCab2.Items.Add(linea)
        linea = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
        If linea <> "" Then cbCab2.Items.Add(linea)
        linea = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
        If linea <> "" Then cbCab2.Items.Add(linea)

        cbCab1.Text = pmt.GetOtrosDatos("cab1")
        cbCab2.Text = pmt.GetOtrosDatos("cab2")

        ' The third header always offers the project title as a choice.
        cbCab3.Items.Add(pmt.titulo)

        dato1 = pmt.GetOtrosDatos("NombreCabecera")

        ' COMPROBAMOS SI EXISTE
        If dato1 <> "" Then
            ' SI EXISTE COMPROBAMOS SI HAY QUE PONER VALOR NULL
            If dato1 = "#Null#" Then
                cbCab3.Text = "" ' A VACÍO
            Else
                cbCab3.Text = dato1 ' VALOR ANTERIOR EN PMT
            End If
        Else
            ' SI NO EXISTE CABECERA 3 EN LA BASE DE DATOS, CARGAMOS EL TÍTULO DEL PROYECTO
            cbCab3.Text = pmt.titulo
        End If
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        ' Saves the options before returning to the reports menu, so a later return keeps them.
        GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub

    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        ' The logo checkbox is enabled and checked straight away, before anything is chosen in
        ' `frmLogo`.
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub
End Class
