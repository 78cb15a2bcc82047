''' <summary>
''' Collects the print options for report listing 10 and then hands off to
''' modReports.CargarListado_UltimaCertificacion. Load refreshes the budget data set and refuses to
''' open when there are no chapters or the real total is zero. It then disables the environment and
''' fills the chapter, header, logo, date, page and checkbox controls from registry settings and the
''' budget's "otros datos". GuardarOpciones writes the choices back to both stores and sets shared
''' globals such as tipo_seleccion and the chapter range. Continuar and Volver save before closing,
''' Cancelar closes without saving, and every close re-enables the environment through FormClosed.
''' </summary>
Public Class frmReportUC

    ''' <summary>
    ''' Stays True until Load reaches its end, so the radio-button Click handlers do nothing while
    ''' Load is setting up the controls; it also stays True if Load fails.
    ''' </summary>
    Private isOpening As Boolean = True

    Private Sub frmReportUC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The form is kept hidden while the controls are filled and is shown only at the end
            ' of a successful Load.
            Me.Visible = False

            modKernel.UpdateDataSetPMT()

            ' Selects slot 10 of pagina_listado, which this form both reads for the initial page
            ' and writes in GuardarOpciones.
            numero_listado = 10


            ' Both early exits defer the close through BeginInvoke and skip DesactivarEntorno, so
            ' FormClosed's ActivarEntorno runs without a matching disable.
            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            ElseIf pmt.totalReal = 0 Then
                MessageBox.Show("El presupuesto real es igual a cero.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If

            ' Runs only after the emptiness checks pass; FormClosed undoes it on every close.
            Call modTools.DesactivarEntorno()

            Call CargarCapitulos()

            ' The logo option is available only when a logo image exists. The image comes from the
            ' global registry when imgLogoAll is "SI", otherwise from the budget's own data.
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                cbLogotipo.Enabled = GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> ""
            Else
                cbLogotipo.Enabled = pmt.GetOtrosDatos("imagenLogo", "") <> ""
            End If
            If cbLogotipo.Enabled Then
                cbLogotipo.Checked = GetSetting("NORNEDOR", "Variables", "con_logo10", "SI") = "SI"
            Else
                cbLogotipo.Checked = False
            End If

            tbTituloCert.Text = "Nº " & num_cert

            Call CargarCabeceras()

            ' The default date is built from the day, the month name in proper case and the year,
            ' joined by " de ". It is used only when the budget has no stored "fecha".
            tbFecha.Text = pmt.GetOtrosDatos("fecha", Now.Day & " de " & StrConv(MonthName(Now.Month), VbStrConv.ProperCase) & " de " & Now.Year)
            ' A stored page number is used only if it is positive; otherwise the footer starts at
            ' page 1.
            If pagina_listado(numero_listado) > 0 Then
                tbPag.Text = pagina_listado(numero_listado).ToString
            Else
                tbPag.Text = "1"
            End If
            cbPorcentajes.Checked = GetSetting("NORNEDOR", "Variables", "con_porcentajes10", "SI") = "SI"
            cbCantidades.Checked = GetSetting("NORNEDOR", "Variables", "con_cantidades10", "NO") = "SI"

            ' Visualizamos el formulario
            Me.Show()

            isOpening = False

        Catch ex As Exception
            ' On any exception the close is deferred the same way, and only the message is logged.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            Call AddLog("frmReportUC.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportUC_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call modTools.ActivarEntorno()
    End Sub

    ' Rellena los combos de los capítulos.
    Private Sub CargarCapitulos()

        ' Chapters are the children of concept 0, and each child's code is added to both combos in
        ' the same order. Combo index i therefore maps to chapter number i+1 in GuardarOpciones.
        With pmt.Concepto(0).Descomposicion
            For i = 0 To .numeroHijos - 1
                Dim codigo As String
                Dim id As Long = .data_view(i)("hijo")
                With pmt.Concepto(id)
                    codigo = .GetDataCodigo
                    cbDesde.Items.Add(codigo)
                    cbHasta.Items.Add(codigo)
                End With
            Next
        End With

        ' The default range covers every chapter. Load has already ensured there is at least one,
        ' so index 0 exists.
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        cbDesde.Enabled = False
        cbHasta.Enabled = False

        ' With a single chapter, a chapter range adds nothing over printing everything.
        If cbDesde.Items.Count = 1 Then
            rbCapitulos.Enabled = False
        End If

        ' The selection option is offered and preselected only when rows are selected in
        ' frmGrid1's grid.
        rbSeleccion.Enabled = frmGrid1.FlexGrid.Rows.Selected.Count > 0
        rbSeleccion.Checked = frmGrid1.FlexGrid.Rows.Selected.Count > 0

    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    ' Deshabilita los combos
    Private Sub rbTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTodos.Click
        If Not isOpening Then
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1
            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If

    End Sub

    ' Habilita los combos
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
            ' Clearing the combos' text shows that no chapter range applies to a selection print.
            cbDesde.Text = ""
            cbHasta.Text = ""
            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Options are saved before closing, so the listing loaded afterwards sees the updated globals
    ''' and budget data.
    ''' </summary>
    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        Call GuardarOpciones()
        Me.Close()
        Call modReports.CargarListado_UltimaCertificacion()
    End Sub

    Private Sub GuardarOpciones()
        Dim sCab1 As String
        Dim sCab2 As String
        Dim sCab3 As String

        ' Actualizamos los datos de la obra
        pmt.UpdateOtrosDatos("tituloCert", tbTituloCert.Text.Replace("'", "."))

        ' ***** Determinamos el 'alcance' de la impresión *****
        If rbTodos.Checked Then
            tipo_seleccion = "TODO"
        ElseIf rbCapitulos.Checked Then
            tipo_seleccion = "INTERVALO"
            ' Indexes are converted to 1-based chapter numbers. For example, Desde at index 0 and
            ' Hasta at index 2 give chapters 1 to 3.
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        Else
            ' At the root path, the selection is of chapters. Otherwise, the last node of the path
            ' decides: chapters if it holds subchapters, items if not.
            If ruta_grid1 = "/" Then
                tipo_seleccion = "SELECCION_CAPITULOS"
            Else
                Dim hijoID As Long
                Dim pre As clsConcepto

                hijoID = GetLastNode(ruta_grid1)
                pre = pmt.Concepto(hijoID)
                If pre.contieneSubcapitulos Then
                    tipo_seleccion = "SELECCION_CAPITULOS"
                Else
                    tipo_seleccion = "SELECCION_PARTIDAS"
                End If

            End If
        End If

        ' ***** Procesamos las opciones de cantidades y porcentajes *****
        If cbPorcentajes.Checked Then
            ' Each checkbox is written to the budget under the plain key and to the registry under
            ' the key with suffix "10". Load reads the registry value as the next default.
            pmt.UpdateOtrosDatos("con_porcentajes", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes10", "SI")
        Else
            pmt.UpdateOtrosDatos("con_porcentajes", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes10", "NO")
        End If

        If cbCantidades.Checked Then
            pmt.UpdateOtrosDatos("con_cantidades", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_cantidades10", "SI")
        Else
            pmt.UpdateOtrosDatos("con_cantidades", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_cantidades10", "NO")
        End If

        ' ***** Procesamos las cabeceras *****
        sCab1 = cbCab1.Text.Replace("'", ".")
        sCab2 = cbCab2.Text.Replace("'", ".")
        sCab3 = cbCab3.Text.Replace("'", ".")
        ' Only the first two headers go to GuardarCabeceras. The third is the per-budget title and
        ' is stored only in the budget data.
        Call GuardarCabeceras(sCab1, sCab2)
        pmt.UpdateOtrosDatos("cab1", sCab1)
        pmt.UpdateOtrosDatos("cab2", sCab2)
        ' An empty third header is stored as the literal "#Null#" rather than as an empty string.
        If sCab3 = "" Then
            sCab3 = "#Null#"
        End If
        pmt.UpdateOtrosDatos("NombreCabecera", sCab3)

        ' ***** Procesamos el pie de página *****
        Dim sFecha As String = tbFecha.Text.Replace("'", ".")
        ' The date goes both to the registry as UltFecha and to the budget.
        SaveSetting("NORNEDOR", "Variables", "UltFecha", sFecha)
        pmt.UpdateOtrosDatos("fecha", sFecha)

        Dim sPag As String = tbPag.Text
        ' Non-numeric or otherwise invalid page text falls back to "1" before the CInt conversion.
        If Not esValidaPagina(sPag) Then sPag = "1"
        pagina_listado(numero_listado) = CInt(sPag)
        pmt.UpdateOtrosDatos("pagina", sPag)

        If cbLogotipo.Checked Then
            pmt.UpdateOtrosDatos("con_logo", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_logo10", "SI")
        Else
            pmt.UpdateOtrosDatos("con_logo", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_logo10", "NO")
        End If

    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub CargarCabeceras()

        ' Rellenamos los combos con las cabeceras salvadas previamente
        Dim cab As String = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
        ' Each of the first two header combos offers up to four remembered registry values, and
        ' empty ones are skipped.
        If cab <> "" Then cbCab1.Items.Add(cab)
        cab = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
        If cab <> "" Then cbCab1.Items.Add(cab)
        cab = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
        If cab <> "" Then cbCab1.Items.Add(cab)
        cab = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
        If cab <> "" Then cbCab1.Items.Add(cab)

        cab = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
        If cab <> "" Then cbCab2.Items.Add(cab)
        cab = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
        If cab <> "" Then cbCab2.Items.Add(cab)
        cab = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
        If cab <> "" Then cbCab2.Items.Add(cab)
        cab = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
        If cab <> "" Then cbCab2.Items.Add(cab)

        cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
        cbCab2.Text = pmt.GetOtrosDatos("cab2", "")

        ' The budget title is always offered. A non-empty stored NombreCabecera takes precedence
        ' as the initial text.
        cbCab3.Items.Add(pmt.titulo)

        If pmt.GetOtrosDatos("NombreCabecera", "") <> "" Then
            cbCab3.Text = pmt.GetOtrosDatos("NombreCabecera", "")
        Else
            cbCab3.Text = pmt.titulo
        End If

    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        Call GuardarOpciones()
        Me.Close()
        ' The options are saved, and control returns to the report chooser instead of printing.
        frmReports.Show()
    End Sub

    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        frmLogo.Show()
        ' The logo checkbox is enabled and ticked as soon as frmLogo is shown.
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub
End Class
