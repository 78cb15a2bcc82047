' Collects the options for listing number 2, a certification report, and hands them to the code
' that builds the listing. The Load handler fills the form from two sources: the budget's own
' stored data (pmt.GetOtrosDatos) and per-user settings under "NORNEDOR"/"Variables". It also
' fills the chapter combos from the children of concept 0 and the control-column combos from
' distinct Descomposiciones values. GuardarOpciones writes the choices back to the same two places
' and sets the shared globals tipo_seleccion, capitulo_inicial, capitulo_final and pagina_listado,
' which CargarListado_Certificaciones or frmReports use next. isOpening mutes the radio handlers
' until Load has finished, and filtro_activado tells the shared colour menu which control-column
' button to repaint.
Imports System.Data.OleDb

Public Class frmReportCDCC
    ''' <summary>
    ''' Stays True until Load finishes without error. The rbTodos, rbCapitulos and rbSeleccion click
    ''' handlers do nothing while it is True, so the defaults set during Load are not reset.
    ''' </summary>
    Private isOpening As Boolean = True

    ''' <summary>
    ''' Holds 1 to 4: the control column whose colour button was last pressed. The colour menu
    ''' handlers read it to choose which btCCCn to repaint. While it is still 0, those handlers
    ''' change nothing.
    ''' </summary>
    Private filtro_activado As Integer


    Private Sub frmReportCDCC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden while its controls are filled and is shown by Me.Show near the
            ' end of Load.
            Me.Visible = False
            ' Refreshes the budget data first so that numeroCapitulos and the concepts read below
            ' are current.
            UpdateDataSetPMT()

            ' Selects this listing's slot in pagina_listado, which is read below for the start
            ' page and written back in GuardarOpciones.
            numero_listado = 2
            ' An empty budget leaves before DesactivarEntorno runs, so nothing else on the form is
            ' loaded.
            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If

            ' Paired with ActivarEntorno in FormClosed, which runs whichever way the form is
            ' closed.
            DesactivarEntorno()
            CargarCapitulos()
            ' Keys ending in "2" are this listing's own copies of the settings. Missing keys
            ' default to checked, except cantidades, which defaults to unchecked.
            cbTextos.Checked = IIf(GetSetting("NORNEDOR", "Variables", "con_textolargo2", "SI") = "SI", True, False)
            cbPrecios.Checked = IIf(GetSetting("NORNEDOR", "Variables", "con_precios2", "SI") = "SI", True, False)
            cbLineas.Checked = IIf(GetSetting("NORNEDOR", "Variables", "con_lineas2", "SI") = "SI", True, False)
            cbCantidades.Checked = IIf(GetSetting("NORNEDOR", "Variables", "con_cantidades2", "NO") = "SI", True, False)
            cbPorcentajes.Checked = IIf(GetSetting("NORNEDOR", "Variables", "con_porcentajes2", "SI") = "SI", True, False)

            ' The last-certification option is offered only from the second certification on.
            ' Otherwise it is forced off, so GuardarOpciones saves "NO".
            If num_cert > 1 Then
                cbUltimaCert.Enabled = True
                cbUltimaCert.Checked = IIf(GetSetting("NORNEDOR", "Variables", "mostrar_ultima_cert", "NO") = "SI", True, False)
            Else
                cbUltimaCert.Enabled = False
                cbUltimaCert.Checked = False
            End If

            ' With imgLogoAll set to "SI" the logo comes from the user settings; otherwise it
            ' comes from the budget's own data. The checkbox is enabled only when the chosen
            ' source has a logo value stored.
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                cbLogotipo.Enabled = Not GetSetting("NORNEDOR", "Variables", "imagenLogo", "") = ""
            Else
                cbLogotipo.Enabled = Not pmt.GetOtrosDatos("imagenLogo", "") = ""
            End If

            If cbLogotipo.Enabled Then
                cbLogotipo.Checked = IIf(GetSetting("NORNEDOR", "Variables", "con_logo2", "SI") = "SI", True, False)
            Else
                cbLogotipo.Checked = False
            End If
            ' The box is checked only when the stored value is exactly "NO", so a missing key
            ' (default "SI") leaves it unchecked. Setting Checked here does not raise
            ' cbCompacto_Click, so the three dependent checkboxes are not locked at load.
            cbCompacto.Checked = IIf(GetSetting("NORNEDOR", "Variables", "formato_compacto2", "SI") = "NO", True, False)

            ' The value combo and colour button stay hidden until rbCC1 becomes checked, which is
            ' handled by rbCC1_CheckedChanged.
            cbTCC1.Visible = False : btCCC1.Visible = False
            ' The control column can be chosen only when the budget enables it, and its radio
            ' shows the budget's own title for the column.
            If pmt.GetOtrosDatos("confCC1", "NO") = "SI" Then
                rbCC1.Enabled = True
                rbCC1.Text = pmt.GetOtrosDatos("conf_tituloCC1", "CC1")
                ' Reads each distinct non-empty cc1 value, sorted. The query is fixed text with no
                ' user input.
                Dim str = "SELECT DISTINCT(cc1) FROM Descomposiciones " + _
                       "WHERE NOT (cc1='') ORDER BY cc1 "
                Dim CMD As New OleDbCommand(str, pmt.cnn)
                Dim DAP As New OleDbDataAdapter(CMD)
                Dim ds As New DataSet
                ' Fill opens the connection itself if it is closed and returns it to the state it
                ' had before.
                DAP.Fill(ds, "CC1")
                Dim dvCC1 As New DataView(ds.Tables("CC1"))
                ' The first entry "(cualquier texto)" is preselected and is stored as filtroTCC
                ' unless the user picks a real value.
                cbTCC1.Items.Add("(cualquier texto)")
                For i = 0 To dvCC1.Count - 1
                    cbTCC1.Items.Add(dvCC1(i).Item("cc1").ToString)
                Next
                cbTCC1.Text = "(cualquier texto)"
            Else
                rbCC1.Enabled = False
            End If

            cbTCC2.Visible = False : btCCC2.Visible = False
            ' Same steps as for cc1, applied to cc2 and its own controls.
            If pmt.GetOtrosDatos("confCC2", "NO") = "SI" Then
                rbCC2.Enabled = True
                rbCC2.Text = pmt.GetOtrosDatos("conf_tituloCC2", "CC2")
                Dim str = "SELECT DISTINCT(cc2) FROM Descomposiciones " + _
                       "WHERE NOT (cc2='') ORDER BY cc2 "
                Dim CMD As New OleDbCommand(str, pmt.cnn)
                Dim DAP As New OleDbDataAdapter(CMD)
                Dim ds As New DataSet
                DAP.Fill(ds, "CC2")
                Dim dvCC2 As New DataView(ds.Tables("CC2"))
                cbTCC2.Items.Add("(cualquier texto)")
                For i = 0 To dvCC2.Count - 1
                    cbTCC2.Items.Add(dvCC2(i).Item("cc2").ToString)
                Next
                cbTCC2.Text = "(cualquier texto)"
            Else
                rbCC2.Enabled = False
            End If

            cbTCC3.Visible = False : btCCC3.Visible = False
            ' Same steps as for cc1, applied to cc3.
            If pmt.GetOtrosDatos("confCC3", "NO") = "SI" Then
                rbCC3.Enabled = True
                rbCC3.Text = pmt.GetOtrosDatos("conf_tituloCC3", "CC3")
                Dim str = "SELECT DISTINCT(cc3) FROM Descomposiciones " + _
                       "WHERE NOT (cc3='') ORDER BY cc3 "
                Dim CMD As New OleDbCommand(str, pmt.cnn)
                Dim DAP As New OleDbDataAdapter(CMD)
                Dim ds As New DataSet
                DAP.Fill(ds, "CC3")
                Dim dvCC3 As New DataView(ds.Tables("CC3"))
                cbTCC3.Items.Add("(cualquier texto)")
                For i = 0 To dvCC3.Count - 1
                    cbTCC3.Items.Add(dvCC3(i).Item("cc3").ToString)
                Next
                cbTCC3.Text = "(cualquier texto)"
            Else
                rbCC3.Enabled = False
            End If

            cbTCC4.Visible = False : btCCC4.Visible = False
            ' Same steps as for cc1, applied to cc4.
            If pmt.GetOtrosDatos("confCC4", "NO") = "SI" Then
                rbCC4.Enabled = True
                rbCC4.Text = pmt.GetOtrosDatos("conf_tituloCC4", "CC4")
                Dim str = "SELECT DISTINCT(cc4) FROM Descomposiciones " + _
                       "WHERE NOT (cc4='') ORDER BY cc4 "
                Dim CMD As New OleDbCommand(str, pmt.cnn)
                Dim DAP As New OleDbDataAdapter(CMD)
                Dim ds As New DataSet
                DAP.Fill(ds, "CC4")
                Dim dvCC4 As New DataView(ds.Tables("CC4"))
                cbTCC4.Items.Add("(cualquier texto)")
                For i = 0 To dvCC4.Count - 1
                    cbTCC4.Items.Add(dvCC4(i).Item("cc4").ToString)
                Next
                cbTCC4.Text = "(cualquier texto)"
            Else
                rbCC4.Enabled = False
            End If

            ' Checks the first enabled control column. This raises its CheckedChanged handler,
            ' which shows that column's combo and button. If no column is enabled, none is
            ' checked, and GuardarOpciones then writes no filtroCC.
            If rbCC1.Enabled Then
                rbCC1.Checked = True
            ElseIf rbCC2.Enabled Then
                rbCC2.Checked = True
            ElseIf rbCC3.Enabled Then
                rbCC3.Checked = True
            ElseIf rbCC4.Enabled Then
                rbCC4.Checked = True
            End If

            ' Must run after CargarCapitulos and the checkbox setup, but it does not depend on
            ' them. It only fills the header combos.
            CargarCabeceras()

            ' If the budget has no stored date, the default is built as the day, " de ", the month
            ' name in proper case, " de " and the year, using the current date and the system's
            ' month names.
            tbFecha.Text = pmt.GetOtrosDatos("fecha", Now.Day & " de " & StrConv(MonthName(Now.Month, False), vbProperCase) & " de " & Now.Year)
            ' Reuses the last start page saved for this listing in the same session. A value of
            ' zero or less falls back to "1".
            If pagina_listado(numero_listado) > 0 Then
                tbPag.Text = pagina_listado(numero_listado)
            Else
                tbPag.Text = "1"
            End If

            ' Without a certification number, the title the user typed last time is reused.
            ' Otherwise the title is generated, e.g. num_cert 3 gives "Nº 3".
            If num_cert = 0 Then
                tbTituloCert.Text = GetSetting("NORNEDOR", "Variables", "tituloCert", "")
            Else
                tbTituloCert.Text = "Nº " & num_cert
            End If

            ' 380 is the collapsed height. cbCC_CheckedChanged switches between 500 and 380 to
            ' show or hide the control-column panel.
            Me.Height = 380

            Me.Show()

            ' Reached only when Load succeeds. From here on, the radio click handlers act on user
            ' clicks.
            isOpening = False

        Catch ex As Exception
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            ' The error is only logged. The form is closed, and the user gets no other message.
            AddLog("frmReportCDCC.Load: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Restores the environment that Load disabled, for every close path: Cancel, Continuar, Volver
    ''' and the closes started from Load.
    ''' </summary>
    Private Sub frmReportCDCC_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ActivarEntorno()
    End Sub


    ''' <summary>
    ''' Lists the codes of the top-level chapters, which are the children of concept 0, in order.
    ''' Entry i in both combos is chapter i+1 for GuardarOpciones. The default is the whole range,
    ''' with both combos locked to match rbTodos.
    ''' </summary>
    Private Sub CargarCapitulos()
        Dim cap As clsConcepto
        Dim descomp As clsDescomposicion = pmt.Concepto(0).Descomposicion()
        Dim hijo As Long
        Dim cod As String

        For i = 0 To descomp.numeroHijos - 1
            ' Each row of the root's descomposition view gives, in its "hijo" column, the concept
            ' number of one chapter.
            hijo = descomp.data_view(i)("hijo")
            cap = pmt.Concepto(hijo)
            cod = cap.GetDataCodigo
            cbDesde.Items.Add(cod)
            cbHasta.Items.Add(cod)
        Next

        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        cbDesde.Enabled = False
        cbHasta.Enabled = False
        ' With a single chapter, choosing a range would mean nothing, so that option is disabled.
        If cbDesde.Items.Count = 1 Then
            rbCapitulos.Enabled = False
        End If

        ' Printing a selection is offered only when rows are selected in the main grid. In that
        ' case it also becomes the default choice instead of all chapters.
        rbSeleccion.Enabled = frmGrid1.FlexGrid.Rows.Selected.Count > 0
        rbSeleccion.Checked = frmGrid1.FlexGrid.Rows.Selected.Count > 0
    End Sub

#Region "DISEÑO"

    ''' <summary>
    ''' Opens the margins form and returns at once; nothing here waits for it.
    ''' </summary>
    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    ''' <summary>
    ''' All chapters means resetting the range to first–last and locking both combos.
    ''' </summary>
    Private Sub rbTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTodos.Click
        If isOpening = False Then
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1
            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Starts an interval at the full range and unlocks both combos for editing.
    ''' </summary>
    Private Sub rbCapitulos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCapitulos.Click
        If isOpening = False Then
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1
            cbDesde.Enabled = True
            cbHasta.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A selection does not use the combos: GuardarOpciones takes the selection from the grid path,
    ''' so the combos are blanked and locked.
    ''' </summary>
    Private Sub rbSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSeleccion.Click
        If isOpening = False Then
            cbDesde.Text = ""
            cbHasta.Text = ""
            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Compact format forces long texts off, prices on and lines off, and locks them. Unchecking
    ''' restores the user's saved choices. GuardarOpciones skips saving these three while compact is
    ''' on, so the forced values never overwrite those saved choices.
    ''' </summary>
    Private Sub cbCompacto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCompacto.Click
        If cbCompacto.Checked Then
            cbTextos.Checked = False : cbTextos.Enabled = False
            cbPrecios.Checked = True : cbPrecios.Enabled = False
            cbLineas.Checked = False : cbLineas.Enabled = False
        Else
            cbTextos.Enabled = True
            cbPrecios.Enabled = True
            cbLineas.Enabled = True
            cbTextos.Checked = IIf(GetSetting("NORNEDOR", "Variables", "con_textolargo2", "SI") = "SI", True, False)
            cbPrecios.Checked = IIf(GetSetting("NORNEDOR", "Variables", "con_precios2", "SI") = "SI", True, False)
            cbLineas.Checked = IIf(GetSetting("NORNEDOR", "Variables", "con_lineas2", "SI") = "SI", True, False)
        End If
    End Sub


    ''' <summary>
    ''' Order matters. Saving first reads the controls while the form is still open, then closing
    ''' re-enables the environment, and only then is the listing built from the saved state.
    ''' </summary>
    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        GuardarOpciones()
        Me.Close()
        CargarListado_Certificaciones()
    End Sub


    ''' <summary>
    ''' Writes every option to the budget data and, for most options, also to the user settings. In
    ''' free text, apostrophes become dots, e.g. "it's" is stored as "it.s".
    ''' </summary>
    Private Sub GuardarOpciones()
        'RECOGEMOS LOS DATOS Y LOS TRATAMOS

        Dim titulo_cert As String = tbTituloCert.Text.Replace("'", ".")
        pmt.UpdateOtrosDatos("tituloCert", titulo_cert)
        SaveSetting("NORNEDOR", "Variables", "tituloCert", titulo_cert)

        If cbPorcentajes.Checked Then
            pmt.UpdateOtrosDatos("con_porcentajes", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes2", "SI")
        Else
            pmt.UpdateOtrosDatos("con_porcentajes", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes2", "NO")
        End If

        If cbCantidades.Checked Then
            pmt.UpdateOtrosDatos("con_cantidades", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_cantidades2", "SI")
        Else
            pmt.UpdateOtrosDatos("con_cantidades", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_cantidades2", "NO")
        End If

        ' Converts the radio choice into tipo_seleccion for the listing code.
        If rbTodos.Checked Then
            tipo_seleccion = "TODO"
        ElseIf rbCapitulos.Checked Then
            tipo_seleccion = "INTERVALO"
            ' The +1 turns the 0-based combo index into a 1-based chapter number, e.g. the second
            ' and fourth entries give chapters 2 to 4.
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        Else
            ' A grid path of "/" means the selection was made at the root, so the selected rows
            ' are chapters.
            If ruta_grid1 = "/" Then
                tipo_seleccion = "SELECCION_CAPITULOS"
            Else
                ' Below the root, the concept at the end of the path decides the type: if it
                ' contains subchapters, the selected rows are chapters; otherwise they are
                ' partidas.
                Dim cod_seleccion As Long = GetLastNode(ruta_grid1)
                Dim concepto As clsConcepto = pmt.Concepto(cod_seleccion)
                If concepto.contieneSubcapitulos Then
                    tipo_seleccion = "SELECCION_CAPITULOS"
                Else
                    tipo_seleccion = "SELECCION_PARTIDAS"
                End If
            End If
        End If

        ' Only the compact flag is stored while compact is on. The three forced checkboxes are
        ' left alone, as described at cbCompacto_Click.
        If cbCompacto.Checked = True Then
            pmt.UpdateOtrosDatos("formato_compacto", "SI")
        Else
            pmt.UpdateOtrosDatos("formato_compacto", "NO")
            If cbTextos.Checked Then
                pmt.UpdateOtrosDatos("con_textolargo", "SI")
                SaveSetting("NORNEDOR", "Variables", "con_textolargo2", "SI")
            Else
                pmt.UpdateOtrosDatos("con_textolargo", "NO")
                SaveSetting("NORNEDOR", "Variables", "con_textolargo2", "NO")
            End If
            If cbPrecios.Checked Then
                pmt.UpdateOtrosDatos("con_precios", "SI")
                SaveSetting("NORNEDOR", "Variables", "con_precios2", "SI")
            Else
                pmt.UpdateOtrosDatos("con_precios", "NO")
                SaveSetting("NORNEDOR", "Variables", "con_precios2", "NO")
            End If
            If cbLineas.Checked Then
                pmt.UpdateOtrosDatos("con_lineas", "SI")
                SaveSetting("NORNEDOR", "Variables", "con_lineas2", "SI")
            Else
                pmt.UpdateOtrosDatos("con_lineas", "NO")
                SaveSetting("NORNEDOR", "Variables", "con_lineas2", "NO")
            End If

        End If

        'COLUMNAS DE CONTROL
        If cbCC.CheckState = CheckState.Checked Then
            ' The control-column filter is written only to the budget data, through SetOtrosDatos.
            ' filtroCC is the column name, filtroTCC is the combo text (possibly "(cualquier
            ' texto)") and filtroCCC is the colour button's caption. The radios are exclusive, so
            ' at most one block below writes.
            pmt.SetOtrosDatos("filtro_columnas_control", "SI")
            If rbCC1.Checked Then
                pmt.SetOtrosDatos("filtroCC", "cc1")
                pmt.SetOtrosDatos("filtroTCC", cbTCC1.Text)
                pmt.SetOtrosDatos("filtroCCC", btCCC1.Text)
            End If
            If rbCC2.Checked Then
                pmt.SetOtrosDatos("filtroCC", "cc2")
                pmt.SetOtrosDatos("filtroTCC", cbTCC2.Text)
                pmt.SetOtrosDatos("filtroCCC", btCCC2.Text)
            End If
            If rbCC3.Checked Then
                pmt.SetOtrosDatos("filtroCC", "cc3")
                pmt.SetOtrosDatos("filtroTCC", cbTCC3.Text)
                pmt.SetOtrosDatos("filtroCCC", btCCC3.Text)
            End If
            If rbCC4.Checked Then
                pmt.SetOtrosDatos("filtroCC", "cc4")
                pmt.SetOtrosDatos("filtroTCC", cbTCC4.Text)
                pmt.SetOtrosDatos("filtroCCC", btCCC4.Text)
            End If
        Else
            pmt.SetOtrosDatos("filtro_columnas_control", "NO")
        End If

        ' This choice lives only in the user settings and is not written to the budget.
        If cbUltimaCert.Checked Then
            SaveSetting("NORNEDOR", "Variables", "mostrar_ultima_cert", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "mostrar_ultima_cert", "NO")
        End If

        ' Header texts go both to GuardarCabeceras and to the budget's cab1 and cab2 entries.
        Dim cab1 As String = cbCab1.Text.Replace("'", ".")
        Dim cab2 As String = cbCab2.Text.Replace("'", ".")
        Dim cab3 As String = cbCab3.Text.Replace("'", ".")
        GuardarCabeceras(cab1, cab2)
        pmt.UpdateOtrosDatos("cab1", cab1)
        pmt.UpdateOtrosDatos("cab2", cab2)
        ' An empty third header is stored as "#Null#", so CargarCabeceras can tell a header
        ' blanked on purpose from one never set, which falls back to the budget title.
        If cab3 = "" Then cab3 = "#Null#"
        pmt.UpdateOtrosDatos("NombreCabecera", cab3)

        ' The date is saved to the user settings as UltFecha and to the budget data, but Load
        ' reads it back only from the budget.
        Dim fecha As String = tbFecha.Text.Replace("'", ".")
        SaveSetting("NORNEDOR", "Variables", "UltFecha", fecha)
        pmt.UpdateOtrosDatos("fecha", fecha)

        ' Any non-numeric text, or a number outside the Integer range, becomes page 1, e.g. "abc"
        ' gives 1. The text is stored as typed while pagina_listado gets the CInt result.
        Dim pag As String = tbPag.Text
        If Not esValidaPagina(pag) Then pag = "1"
        pagina_listado(numero_listado) = CInt(pag)
        pmt.UpdateOtrosDatos("pagina", pag)

        ' Both the budget flag and the per-user default are updated, so the next opening of this
        ' form starts from this choice.
        If cbLogotipo.Checked = True Then
            pmt.UpdateOtrosDatos("con_logo", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_logo2", "SI")
        Else
            pmt.UpdateOtrosDatos("con_logo", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_logo2", "NO")
        End If


    End Sub

    ''' <summary>
    ''' Closes without saving; FormClosed still re-enables the environment.
    ''' </summary>
    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Each of the first two header combos offers up to four saved alternatives (keys ImpCabOpc1,
    ''' 1a, 1b, 1c and the same for 2), skipping empty ones. The current text comes from the budget
    ''' and need not be one of those items.
    ''' </summary>
    Private Sub CargarCabeceras()
        Dim txt As String

        'CABECERAS

        'ENCABEZADOS OPCIONALES DEL LISTADO (COMBOS)
        txt = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
        If txt <> "" Then cbCab1.Items.Add(txt)
        txt = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
        If txt <> "" Then cbCab1.Items.Add(txt)
        txt = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
        If txt <> "" Then cbCab1.Items.Add(txt)
        txt = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
        If txt <> "" Then cbCab1.Items.Add(txt)

        txt = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
        If txt <> "" Then cbCab2.Items.Add(txt)
        txt = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
        If txt <> "" Then cbCab2.Items.Add(txt)
        txt = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
        If txt <> "" Then cbCab2.Items.Add(txt)
        txt = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
        If txt <> "" Then cbCab2.Items.Add(txt)

        cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
        cbCab2.Text = pmt.GetOtrosDatos("cab2", "")

        ' The third header offers the budget title. A stored "#Null#" shows blank, and a missing
        ' or empty value shows the title.
        cbCab3.Items.Add(pmt.titulo)
        Dim cpto As String = pmt.GetOtrosDatos("NombreCabecera", "")
        If cpto <> "" Then
            If cpto = "#Null#" Then
                cbCab3.Text = ""
            Else
                cbCab3.Text = cpto
            End If
        Else
            cbCab3.Text = pmt.titulo
        End If
    End Sub

    ''' <summary>
    ''' Saves the options before going back, so reopening this form from frmReports shows the same
    ''' choices.
    ''' </summary>
    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub

    ''' <summary>
    ''' frmLogo opens without waiting, and the logo option is enabled and checked at once, whether
    ''' or not a logo is then set.
    ''' </summary>
    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

    ''' <summary>
    ''' Growing the form uncovers the control-column controls; unchecking returns it to the
    ''' collapsed height used by Load.
    ''' </summary>
    Private Sub cbCC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCC.CheckedChanged
        If cbCC.Checked Then
            Me.Height = 500
        Else
            Me.Height = 380
        End If
    End Sub


    ''' <summary>
    ''' The radios are in one group, so checking another one fires this handler with Checked False
    ''' and hides this column's controls.
    ''' </summary>
    Private Sub rbCC1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCC1.CheckedChanged
        If rbCC1.Checked Then
            cbTCC1.Visible = True
            btCCC1.Visible = True
        Else
            cbTCC1.Visible = False
            btCCC1.Visible = False
        End If
    End Sub

    Private Sub rbCC2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCC2.CheckedChanged
        If rbCC2.Checked Then
            cbTCC2.Visible = True
            btCCC2.Visible = True
        Else
            cbTCC2.Visible = False
            btCCC2.Visible = False
        End If
    End Sub

    Private Sub rbCC3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCC3.CheckedChanged
        If rbCC3.Checked Then
            cbTCC3.Visible = True
            btCCC3.Visible = True
        Else
            cbTCC3.Visible = False
            btCCC3.Visible = False
        End If
    End Sub

    Private Sub rbCC4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCC4.CheckedChanged
        If rbCC4.Checked Then
            cbTCC4.Visible = True
            btCCC4.Visible = True
        Else
            cbTCC4.Visible = False
            btCCC4.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The index is recorded before the menu opens, so a colour picked from it goes to this
    ''' column's button. Only the left button opens it here, at a fixed point on the form. The point
    ''' moves down 20 pixels for each column: 340, 360, 380, 400.
    ''' </summary>
    Private Sub btCCC1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btCCC1.MouseDown
        filtro_activado = 1
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btCCC1.ContextMenuStrip.Show(Me, 400, 340)
        End If
    End Sub

    Private Sub btCCC2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btCCC2.MouseDown
        filtro_activado = 2
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btCCC2.ContextMenuStrip.Show(Me, 400, 360)
        End If
    End Sub

    Private Sub btCCC3_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btCCC3.MouseDown
        filtro_activado = 3
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btCCC3.ContextMenuStrip.Show(Me, 400, 380)
        End If
    End Sub

    Private Sub btCCC4_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btCCC4.MouseDown
        filtro_activado = 4
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btCCC4.ContextMenuStrip.Show(Me, 400, 400)
        End If
    End Sub

#End Region

#Region "SELECCION DE COLOR FILTRADO"

    ''' <summary>
    ''' Every colour item handles MouseDown. It copies its own colours and caption to the button
    ''' chosen by filtro_activado. The caption is what GuardarOpciones stores as filtroCCC; this
    ''' item sets the caption "Color".
    ''' </summary>
    Private Sub tsmiCualquiera_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsmiCualquiera.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiCualquiera.BackColor
            btCCC1.ForeColor = tsmiCualquiera.ForeColor
            btCCC1.Text = "Color"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiCualquiera.BackColor
            btCCC2.ForeColor = tsmiCualquiera.ForeColor
            btCCC2.Text = "Color"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiCualquiera.BackColor
            btCCC3.ForeColor = tsmiCualquiera.ForeColor
            btCCC3.Text = "Color"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiCualquiera.BackColor
            btCCC4.ForeColor = tsmiCualquiera.ForeColor
            btCCC4.Text = "Color"
        End If
    End Sub

    ''' <summary>
    ''' Same pattern; the active column's button gets the caption "Blanco", which becomes filtroCCC.
    ''' </summary>
    Private Sub tsmiBlanco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiBlanco.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiBlanco.BackColor
            btCCC1.ForeColor = tsmiBlanco.ForeColor
            btCCC1.Text = "Blanco"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiBlanco.BackColor
            btCCC2.ForeColor = tsmiBlanco.ForeColor
            btCCC2.Text = "Blanco"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiBlanco.BackColor
            btCCC3.ForeColor = tsmiBlanco.ForeColor
            btCCC3.Text = "Blanco"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiBlanco.BackColor
            btCCC4.ForeColor = tsmiBlanco.ForeColor
            btCCC4.Text = "Blanco"
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, giving the caption "Amarillo" to the active column's button.
    ''' </summary>
    Private Sub tsmiAmarillo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiAmarillo.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiAmarillo.BackColor
            btCCC1.ForeColor = tsmiAmarillo.ForeColor
            btCCC1.Text = "Amarillo"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiAmarillo.BackColor
            btCCC2.ForeColor = tsmiAmarillo.ForeColor
            btCCC2.Text = "Amarillo"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiAmarillo.BackColor
            btCCC3.ForeColor = tsmiAmarillo.ForeColor
            btCCC3.Text = "Amarillo"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiAmarillo.BackColor
            btCCC4.ForeColor = tsmiAmarillo.ForeColor
            btCCC4.Text = "Amarillo"
        End If
    End Sub

    Private Sub tsmiNaranja_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiNaranja.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiNaranja.BackColor
            btCCC1.ForeColor = tsmiNaranja.ForeColor
            btCCC1.Text = "Naranja"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiNaranja.BackColor
            btCCC2.ForeColor = tsmiNaranja.ForeColor
            btCCC2.Text = "Naranja"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiNaranja.BackColor
            btCCC3.ForeColor = tsmiNaranja.ForeColor
            btCCC3.Text = "Naranja"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiNaranja.BackColor
            btCCC4.ForeColor = tsmiNaranja.ForeColor
            btCCC4.Text = "Naranja"
        End If
    End Sub

    Private Sub tsmiRosa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiRosa.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiRosa.BackColor
            btCCC1.ForeColor = tsmiRosa.ForeColor
            btCCC1.Text = "Rosa"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiRosa.BackColor
            btCCC2.ForeColor = tsmiRosa.ForeColor
            btCCC2.Text = "Rosa"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiRosa.BackColor
            btCCC3.ForeColor = tsmiRosa.ForeColor
            btCCC3.Text = "Rosa"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiRosa.BackColor
            btCCC4.ForeColor = tsmiRosa.ForeColor
            btCCC4.Text = "Rosa"
        End If
    End Sub

    Private Sub tsmiRojo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiRojo.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiRojo.BackColor
            btCCC1.ForeColor = tsmiRojo.ForeColor
            btCCC1.Text = "Rojo"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiRojo.BackColor
            btCCC2.ForeColor = tsmiRojo.ForeColor
            btCCC2.Text = "Rojo"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiRojo.BackColor
            btCCC3.ForeColor = tsmiRojo.ForeColor
            btCCC3.Text = "Rojo"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiRojo.BackColor
            btCCC4.ForeColor = tsmiRojo.ForeColor
            btCCC4.Text = "Rojo"
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, giving the caption "Verde" to the active column's button.
    ''' </summary>
    Private Sub tsmiVerde_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiVerde.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiVerde.BackColor
            btCCC1.ForeColor = tsmiVerde.ForeColor
            btCCC1.Text = "Verde"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiVerde.BackColor
            btCCC2.ForeColor = tsmiVerde.ForeColor
            btCCC2.Text = "Verde"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiVerde.BackColor
            btCCC3.ForeColor = tsmiVerde.ForeColor
            btCCC3.Text = "Verde"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiVerde.BackColor
            btCCC4.ForeColor = tsmiVerde.ForeColor
            btCCC4.Text = "Verde"
        End If
    End Sub

    Private Sub tsmiAzul_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiAzul.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiAzul.BackColor
            btCCC1.ForeColor = tsmiAzul.ForeColor
            btCCC1.Text = "Azul"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiAzul.BackColor
            btCCC2.ForeColor = tsmiAzul.ForeColor
            btCCC2.Text = "Azul"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiAzul.BackColor
            btCCC3.ForeColor = tsmiAzul.ForeColor
            btCCC3.Text = "Azul"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiAzul.BackColor
            btCCC4.ForeColor = tsmiAzul.ForeColor
            btCCC4.Text = "Azul"
        End If
    End Sub

    Private Sub tsmiCyan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiCyan.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiCyan.BackColor
            btCCC1.ForeColor = tsmiCyan.ForeColor
            btCCC1.Text = "Cyan"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiCyan.BackColor
            btCCC2.ForeColor = tsmiCyan.ForeColor
            btCCC2.Text = "Cyan"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiCyan.BackColor
            btCCC3.ForeColor = tsmiCyan.ForeColor
            btCCC3.Text = "Cyan"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiCyan.BackColor
            btCCC4.ForeColor = tsmiCyan.ForeColor
            btCCC4.Text = "Cyan"
        End If
    End Sub

    Private Sub tsmiMagenta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiMagenta.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiMagenta.BackColor
            btCCC1.ForeColor = tsmiMagenta.ForeColor
            btCCC1.Text = "Magenta"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiMagenta.BackColor
            btCCC2.ForeColor = tsmiMagenta.ForeColor
            btCCC2.Text = "Magenta"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiMagenta.BackColor
            btCCC3.ForeColor = tsmiMagenta.ForeColor
            btCCC3.Text = "Magenta"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiMagenta.BackColor
            btCCC4.ForeColor = tsmiMagenta.ForeColor
            btCCC4.Text = "Magenta"
        End If
    End Sub

    ''' <summary>
    ''' The caption "Marrón" is stored with its accent, exactly as written here.
    ''' </summary>
    Private Sub tsmiMarron_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiMarron.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiMarron.BackColor
            btCCC1.ForeColor = tsmiMarron.ForeColor
            btCCC1.Text = "Marrón"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiMarron.BackColor
            btCCC2.ForeColor = tsmiMarron.ForeColor
            btCCC2.Text = "Marrón"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiMarron.BackColor
            btCCC3.ForeColor = tsmiMarron.ForeColor
            btCCC3.Text = "Marrón"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiMarron.BackColor
            btCCC4.ForeColor = tsmiMarron.ForeColor
            btCCC4.Text = "Marrón"
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, giving the caption "Negro". With filtro_activado still 0, none of the four
    ''' blocks matches, and no button changes.
    ''' </summary>
    Private Sub tsmiNegro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiNegro.MouseDown
        If filtro_activado = 1 Then
            btCCC1.BackColor = tsmiNegro.BackColor
            btCCC1.ForeColor = tsmiNegro.ForeColor
            btCCC1.Text = "Negro"
        End If
        If filtro_activado = 2 Then
            btCCC2.BackColor = tsmiNegro.BackColor
            btCCC2.ForeColor = tsmiNegro.ForeColor
            btCCC2.Text = "Negro"
        End If
        If filtro_activado = 3 Then
            btCCC3.BackColor = tsmiNegro.BackColor
            btCCC3.ForeColor = tsmiNegro.ForeColor
            btCCC3.Text = "Negro"
        End If
        If filtro_activado = 4 Then
            btCCC4.BackColor = tsmiNegro.BackColor
            btCCC4.ForeColor = tsmiNegro.ForeColor
            btCCC4.Text = "Negro"
        End If
    End Sub

#End Region


End Class
