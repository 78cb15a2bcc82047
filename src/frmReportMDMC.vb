' A budget report options dialog: it loads defaults from the open budget (pmt) and from registry
' settings, lets the user choose amounts, the chapter range or grid selection, control-column
' filters, headers, date, page and logo, then writes the choices back. Load fills every control
' while isOpening is True, so the radio Click handlers ignore programmatic changes until the form
' is shown. GuardarOpciones is the single place that turns control state into the shared variables
' (tipo_listado, tipo_seleccion, capitulo_inicial/final, pagina_listado) and the budget's stored
' options. Continuar and Volver both call it before closing, and Continuar then starts the report
' from modReports.
Imports System.Data.OleDb

Public Class frmReportMDMC
    ''' <summary>
    ''' True from the constructor until the end of Load; rbTodos, rbCapitulos and rbSeleccion Click
    ''' handlers exit while it is set, so the range combos keep the state CargarCapitulos gave them.
    ''' </summary>
    Dim isOpening As Boolean

    Public Sub New()

        ' Set before InitializeComponent so that any handler raised while the designer assigns
        ' control properties already sees the form as opening.
        isOpening = True

        ' Esta llamada es exigida por el diseñador
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet

    End Sub

    Private Sub frmReportMDMC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Hidden while the options are filled in and shown at the end of Load. When Load
            ' returns early for an empty budget the form is closed.
            Me.Visible = False


            ' Called before any pmt total, chapter count or stored option is read below.
            Call modKernel.UpdateDataSetPMT()

            ' This dialog always uses slot 0 of the shared pagina_listado array; Load reads it and
            ' GuardarOpciones writes it back, so the page number persists between openings.
            numero_listado = 0


            'si el presupuesto está vacío
            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If


            '/////////////////////////////////////////////////////////////////////////////////
            Call modTools.DesactivarEntorno()

            ' Real amounts are the default. Standard amounts are used only when the real total is
            ' zero and the standard total is not. For example, real 0 and standard 1500 gives
            ' TIPO; real 0 and standard 0 gives REAL and stores con_conceptosNulos = SI.
            If pmt.totalReal() <> 0 Or pmt.totalTipo() = 0 Then
                tipo_listado = "REAL"
                rbReal.Checked = True
                ' With both totals zero every concept would be null, so the flag is stored before
                ' the check below, and the "show null concepts" box then comes up ticked.
                If pmt.totalReal() = 0 And pmt.totalTipo() = 0 Then pmt.SetOtrosDatos("con_conceptosNulos", "SI")
            Else
                tipo_listado = "TIPO"
                rbTipo.Checked = True
            End If

            'mostrar o no mostrar conceptos con importe nulo en el listado
            If pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI" Then
                ' Only ever ticks the box here; when the stored value is not SI the designer's
                ' state is kept.
                Me.ckMostrarNulos.CheckState = CheckState.Checked
            End If

            '
            '
            'establecer los capitulos iniciales y finales para el intervalo de capitulos, en los comboBox
            Call CargarCapitulos()


            'establecer textos largos, etc...
            cbTextos.Checked = GetSetting("NORNEDOR", "Variables", "con_textolargo0", "SI") = "SI" 'valor por defecto
            ' Registry keys ending in 0 hold the user's last choices across budgets; texts, prices
            ' and lines default to ticked and observations to unticked when no value has been
            ' saved.
            cbPrecios.Checked = GetSetting("NORNEDOR", "Variables", "con_precios0", "SI") = "SI"
            cbLineas.Checked = GetSetting("NORNEDOR", "Variables", "con_lineas0", "SI") = "SI"
            cbObservaciones.Checked = GetSetting("NORNEDOR", "Variables", "con_observaciones0", "NO") = "SI"
            ' With imgLogoAll set to SI the logo comes from the global registry setting; otherwise
            ' from the budget's own data. The logo box is enabled only when the chosen source has
            ' a non-empty image value.
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                cbLogotipo.Enabled = GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> ""
            Else
                cbLogotipo.Enabled = pmt.GetOtrosDatos("imagenLogo", "") <> "" 'si no hay ningun logotipo para el presupuesto, no dejar al usuario imprimirlo
            End If
            ' The saved logo preference is applied only when a logo exists; a disabled box is
            ' always left unticked, so GuardarOpciones then stores con_logo = NO.
            If cbLogotipo.Enabled Then
                cbLogotipo.Checked = GetSetting("NORNEDOR", "Variables", "con_logo0", "SI") = "SI"
            Else
                cbLogotipo.Checked = False
            End If
            cbCompacto.Checked = GetSetting("NORNEDOR", "Variables", "formato_compacto0", "SI") = "NO"
            ' The codes option is read from the budget itself, defaulting to SI, not from the
            ' registry.
            cbCodigos.Checked = pmt.GetOtrosDatos("con_codigos", "SI") = "SI"

            'columnas de control
            Me.cbTCC1.Visible = False
            Me.btCCC1.Visible = False
            ' Each of the four control columns follows the same pattern: its text combo and colour
            ' button start hidden, and the radio is enabled and titled only when the budget
            ' enables that column.
            If pmt.GetOtrosDatos("confCC1", "NO") = "SI" Then
                rbCC1.Enabled = True
                rbCC1.Text = pmt.GetOtrosDatos("conf_tituloCC1", "CC1")
                'cargar los textos posibles en el combobox
                '
                Dim elComando As OleDbCommand
                Dim elDataview As DataView
                Dim cadenasql As String
                '
                cadenasql = "SELECT DISTINCT(cc1) FROM Descomposiciones WHERE NOT (cc1='') ORDER BY cc1 "
                ' Reads the distinct, non-empty, sorted values of column cc1 from Descomposiciones
                ' through the budget connection into a local DataSet used only to fill the combo.
                elComando = New OleDbCommand(cadenasql, pmt.cnn)
                Dim elAdaptador = New OleDbDataAdapter(elComando)
                Dim elDataset = New DataSet
                '
                elAdaptador.Fill(elDataset, "CC1")
                elDataview = New DataView(elDataset.Tables("CC1"))
                '
                '
                Me.cbTCC1.Items.Add("(cualquier texto)")
                '
                For i = 0 To elDataview.Count - 1
                    ' Values are added after the wildcard entry, so index 0 of the combo is always
                    ' "(cualquier texto)".
                    Me.cbTCC1.Items.Add(elDataview.Item(i)("cc1").ToString)
                Next
                ' The wildcard entry is selected by default, meaning no text filter;
                ' GuardarOpciones stores whatever text is shown as filtroTCC.
                Me.cbTCC1.Text = "(cualquier texto)"
                '
            Else
                rbCC1.Enabled = False
            End If

            Me.cbTCC2.Visible = False
            Me.btCCC2.Visible = False
            ' Same as the CC1 block, using column cc2, title conf_tituloCC2 and combo cbTCC2.
            If pmt.GetOtrosDatos("confCC2", "NO") = "SI" Then
                rbCC2.Enabled = True
                rbCC2.Text = pmt.GetOtrosDatos("conf_tituloCC2", "CC2")
                'cargar los textos posibles en el combobox
                '
                Dim elComando As OleDbCommand
                Dim elDataview As DataView
                Dim cadenasql As String
                '
                cadenasql = "SELECT DISTINCT(cc2) FROM Descomposiciones WHERE NOT (cc2='') ORDER BY cc2 "
                elComando = New OleDbCommand(cadenasql, pmt.cnn)
                Dim elAdaptador = New OleDbDataAdapter(elComando)
                Dim elDataset = New DataSet
                '
                elAdaptador.Fill(elDataset, "CC2")
                elDataview = New DataView(elDataset.Tables("CC2"))
                '
                '
                Me.cbTCC2.Items.Add("(cualquier texto)")
                '
                For i = 0 To elDataview.Count - 1
                    Me.cbTCC2.Items.Add(elDataview.Item(i)("cc2").ToString)
                Next
                Me.cbTCC2.Text = "(cualquier texto)"
                '
            Else
                rbCC2.Enabled = False
            End If

            Me.cbTCC3.Visible = False
            Me.btCCC3.Visible = False
            ' Same as the CC1 block, using column cc3, title conf_tituloCC3 and combo cbTCC3.
            If pmt.GetOtrosDatos("confCC3", "NO") = "SI" Then
                rbCC3.Enabled = True
                rbCC3.Text = pmt.GetOtrosDatos("conf_tituloCC3", "CC3")
                'cargar los textos posibles en el combobox
                '
                Dim elComando As OleDbCommand
                Dim elDataview As DataView
                Dim cadenasql As String
                '
                cadenasql = "SELECT DISTINCT(cc3) FROM Descomposiciones WHERE NOT (cc3='') ORDER BY cc3 "
                elComando = New OleDbCommand(cadenasql, pmt.cnn)
                Dim elAdaptador = New OleDbDataAdapter(elComando)
                Dim elDataset = New DataSet
                '
                elAdaptador.Fill(elDataset, "CC3")
                elDataview = New DataView(elDataset.Tables("CC3"))
                '
                '
                Me.cbTCC3.Items.Add("(cualquier texto)")
                '
                For i = 0 To elDataview.Count - 1
                    Me.cbTCC3.Items.Add(elDataview.Item(i)("cc3").ToString)
                Next
                Me.cbTCC3.Text = "(cualquier texto)"
                '
            Else
                rbCC3.Enabled = False
            End If

            Me.cbTCC4.Visible = False
            Me.btCCC4.Visible = False
            ' Same as the CC1 block, using column cc4, title conf_tituloCC4 and combo cbTCC4.
            If pmt.GetOtrosDatos("confCC4", "NO") = "SI" Then
                rbCC4.Enabled = True
                rbCC4.Text = pmt.GetOtrosDatos("conf_tituloCC4", "CC4")
                'cargar los textos posibles en el combobox
                '
                Dim elComando As OleDbCommand
                Dim elDataview As DataView
                Dim cadenasql As String
                '
                cadenasql = "SELECT DISTINCT(cc4) FROM Descomposiciones WHERE NOT (cc4='') ORDER BY cc4 "
                elComando = New OleDbCommand(cadenasql, pmt.cnn)
                Dim elAdaptador = New OleDbDataAdapter(elComando)
                Dim elDataset = New DataSet
                '
                elAdaptador.Fill(elDataset, "CC4")
                elDataview = New DataView(elDataset.Tables("CC4"))
                '
                '
                Me.cbTCC4.Items.Add("(cualquier texto)")
                '
                For i = 0 To elDataview.Count - 1
                    Me.cbTCC4.Items.Add(elDataview.Item(i)("cc4").ToString)
                Next
                Me.cbTCC4.Text = "(cualquier texto)"
                '
            Else
                rbCC4.Enabled = False
            End If


            ' The lowest-numbered enabled column is preselected; checking it raises its
            ' CheckedChanged handler, which shows the matching combo and colour button. If no
            ' column is enabled, no radio is checked.
            If rbCC1.Enabled Then
                rbCC1.Checked = True
            ElseIf rbCC2.Enabled Then
                rbCC2.Checked = True
            ElseIf rbCC3.Enabled Then
                rbCC3.Checked = True
            ElseIf rbCC4.Enabled Then
                rbCC4.Checked = True
            End If

            'establecer cabeceras, página inicial, fecha,...
            Call CargarCabeceras()

            ' When the budget has no stored date, the default is the current day, the month name
            ' in proper case and the year joined by " de "; MonthName follows the current culture.
            Me.tbFecha.Text = pmt.GetOtrosDatos("fecha", DateAndTime.Day(Now()) & " de " & StrConv(MonthName(Month(Now())), VbStrConv.ProperCase) & " de " & Year(Now()))

            ' A page number of zero or less in slot 0 means none was set yet, so the listing
            ' starts at page 1.
            If pagina_listado(numero_listado) > 0 Then
                Me.tbPag.Text = pagina_listado(numero_listado)
            Else
                Me.tbPag.Text = "1"
            End If


            'muestra del formulario
            Me.Height = 360
            ' The form is shown at the collapsed height of 360; cbCC_CheckedChanged switches to
            ' 480 to reveal the control-column section. Only after this do the radio Click
            ' handlers react.
            Me.Show()
            isOpening = False
            '
            '
        Catch ex As Exception
            ' Any failure while loading closes the dialog and logs the message with the method
            ' name as prefix.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportMDMC.Load: " & ex.Message)
        End Try
        '
    End Sub

    ''' <summary>
    ''' Undoes DesactivarEntorno from Load; it runs on every close, whichever button or path closed
    ''' the form.
    ''' </summary>
    Private Sub frmReportMDMC_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Call modTools.ActivarEntorno()
    End Sub


    ''' <summary>
    ''' Fills both chapter combos with the codes of the top-level chapters, in the same order, so
    ''' index i in cbDesde and cbHasta names the same chapter. Load exits before calling this when
    ''' pmt.numeroCapitulos is zero.
    ''' </summary>
    Private Sub CargarCapitulos()
        '
        'establecer los capitulos iniciales y finales para el intervalo de capitulos, en los comboBox
        '
        Dim codigo As String
        Dim codigoC As clsConcepto
        Dim d As clsDescomposicion
        Dim id_cap As Long

        ' Concept 0 is the budget root; its decomposition's children (column "hijo" of data_view)
        ' are the ids of the chapters.
        d = pmt.Concepto(0).Descomposicion
        For i = 0 To d.numeroHijos - 1
            id_cap = d.data_view(i).Item("hijo")
            codigoC = pmt.Concepto(id_cap)
            codigo = codigoC.GetDataCodigo
            ' Each id is resolved through pmt.Concept and its code text is what the user sees in
            ' both combos.
            cbDesde.Items.Add(codigo)
            cbHasta.Items.Add(codigo)
        Next
        '
        cbDesde.SelectedIndex = 0
        ' The default range is the whole budget: first chapter to last. For three chapters,
        ' cbDesde shows index 0 and cbHasta index 2.
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        '
        cbDesde.Enabled = False
        cbHasta.Enabled = False
        '
        If cbDesde.Items.Count = 1 Then
            ' A range makes no sense with a single chapter, so the interval option is disabled.
            rbCapitulos.Enabled = False
        End If

        ' Selection mode is offered, and preselected, only when rows are selected in frmGrid1's
        ' grid; otherwise the form's designer default for the other radios applies.
        rbSeleccion.Enabled = frmGrid1.FlexGrid.Rows.Selected.Count > 0
        rbSeleccion.Checked = frmGrid1.FlexGrid.Rows.Selected.Count > 0


    End Sub


    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub


    Private Sub rbTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTodos.Click
        ' Choosing all chapters resets the range to first–last and locks the combos.
        If isOpening Then Exit Sub
        '
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        '
        cbDesde.Enabled = False
        cbHasta.Enabled = False
        '
    End Sub

    Private Sub rbCapitulos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCapitulos.Click
        ' Choosing an interval starts from the full range and unlocks both combos for editing.
        If isOpening Then Exit Sub
        '
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        '
        cbDesde.Enabled = True
        cbHasta.Enabled = True
        '
    End Sub

    Private Sub rbSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSeleccion.Click
        ' For a grid selection the range combos are blanked and locked; GuardarOpciones does not
        ' read them in this mode.
        If isOpening Then Exit Sub
        '
        cbDesde.Text = ""
        cbHasta.Text = ""
        '
        cbDesde.Enabled = False
        cbHasta.Enabled = False
        '
    End Sub


    Private Sub cbCompacto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCompacto.Click
        ' Compact format forces prices on and long texts, lines and observations off, and locks
        ' those boxes.
        If cbCompacto.Checked Then
            cbTextos.Checked = False
            cbTextos.Enabled = False
            cbPrecios.Checked = True
            cbPrecios.Enabled = False
            cbLineas.Checked = False
            cbLineas.Enabled = False
            cbObservaciones.Checked = False
            cbObservaciones.Enabled = False
        Else
            ' Leaving compact format restores the saved registry preferences, not the states the
            ' boxes had before compact was ticked.
            cbTextos.Enabled = True
            cbPrecios.Enabled = True
            cbLineas.Enabled = True
            cbObservaciones.Enabled = True
            '
            cbTextos.Checked = GetSetting("NORNEDOR", "Variables", "con_textolargo0", "SI") = "SI" 'valor por defecto
            cbPrecios.Checked = GetSetting("NORNEDOR", "Variables", "con_precios0", "SI") = "SI"
            cbLineas.Checked = GetSetting("NORNEDOR", "Variables", "con_lineas0", "SI") = "SI"
            cbObservaciones.Checked = GetSetting("NORNEDOR", "Variables", "con_observaciones0", "NO") = "SI"
            '
        End If
    End Sub


    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub


    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click

        ' Options must be saved while the controls still hold the user's choices, before Close
        ' disposes the form.
        Call GuardarOpciones()

        Call modTools.SetToolTip("ImportarExcel")

        ' The form is closed before the measurements and budget listing is started, so the report
        ' runs with this dialog already gone.
        Me.Close()
        'lanzar el listado de mediciones y presupuestos
        Call modReports.CargarListado_Mediciones(False)

    End Sub


    ''' <summary>
    ''' Translates control state into the shared report variables, the budget's stored options and
    ''' registry defaults, and is called by both Continuar and Volver before closing.
    ''' </summary>
    Private Sub GuardarOpciones()
        '
        If rbReal.Checked Then
            tipo_listado = "REAL"
        Else
            tipo_listado = "TIPO"
        End If

        If rbTodos.Checked Then
            tipo_seleccion = "TODO"
        ElseIf rbCapitulos.Checked Then
            tipo_seleccion = "INTERVALO"
            ' Combo indexes are zero-based and chapters are stored one-based: picking the second
            ' and fourth chapters gives capitulo_inicial = 2 and capitulo_final = 4.
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        ElseIf ruta_grid1 = "/" Then
            'si se selecciona todo el presupuesto se haya marcado el último capítulo o no
            tipo_seleccion = "SELECCION_CAPITULOS"
        Else
            Dim id_del_nodo As Long
            Dim elConcepto As clsConcepto

            ' A grid path of "/" means the root is selected; otherwise the last node of the path
            ' decides whether the selection lists chapters (it contains subchapters) or items.
            id_del_nodo = GetLastNode(ruta_grid1)
            elConcepto = pmt.Concepto(id_del_nodo)
            If elConcepto.contieneSubcapitulos() Then
                tipo_seleccion = "SELECCION_CAPITULOS"
            Else
                tipo_seleccion = "SELECCION_PARTIDAS"
            End If

        End If

        'mostrar o no mostrar conceptos con importe nulo en el listado
        If ckMostrarNulos.CheckState = CheckState.Checked Then
            ' Written every time, so the next Load restores the checkbox from this value.
            pmt.SetOtrosDatos("con_conceptosNulos", "SI")
        Else
            pmt.SetOtrosDatos("con_conceptosNulos", "NO")
        End If

        'columnas de control
        If Me.cbCC.CheckState = CheckState.Checked Then
            ' When filtering is on, the checked column's name, its text (the wildcard entry or a
            ' cc value) and the colour name shown on its button are stored. With no column radio
            ' checked only the flag is written and the earlier filtroCC values remain.
            pmt.SetOtrosDatos("filtro_columnas_control", "SI")
            If rbCC1.Checked Then
                pmt.SetOtrosDatos("filtroCC", "cc1")
                pmt.SetOtrosDatos("filtroTCC", cbTCC1.Text)
                pmt.SetOtrosDatos("filtroCCC", btCCC1.Text)
            End If
            If Me.rbCC2.Checked Then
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

        'establecer textos largos, etc... 
        If Me.cbCompacto.Checked Then 'si se marca "formato compacto" se fija que no se incluyan textos largos, ni líneas, ni precios, ni observaciones
            ' In compact format only the compact flag is written; the texts, prices, lines,
            ' observations and codes options keep their earlier stored and registry values.
            pmt.UpdateOtrosDatos("formato_compacto", "SI")
        Else
            pmt.UpdateOtrosDatos("formato_compacto", "NO")
            '
            If cbTextos.Checked Then
                pmt.UpdateOtrosDatos("con_textolargo", "SI")
                SaveSetting("NORNEDOR", "Variables", "con_textolargo0", "SI")
            Else
                pmt.UpdateOtrosDatos("con_textolargo", "NO")
                SaveSetting("NORNEDOR", "Variables", "con_textolargo0", "NO")
            End If
            If cbPrecios.Checked Then
                pmt.UpdateOtrosDatos("con_precios", "SI")
                SaveSetting("NORNEDOR", "Variables", "con_precios0", "SI")
            Else
                pmt.UpdateOtrosDatos("con_precios", "NO")
                SaveSetting("NORNEDOR", "Variables", "con_precios0", "NO")
            End If
            If cbLineas.Checked Then
                pmt.UpdateOtrosDatos("con_lineas", "SI")
                SaveSetting("NORNEDOR", "Variables", "con_lineas0", "SI")
            Else
                pmt.UpdateOtrosDatos("con_lineas", "NO")
                SaveSetting("NORNEDOR", "Variables", "con_lineas0", "NO")
            End If
            If cbObservaciones.Checked Then
                pmt.UpdateOtrosDatos("con_observaciones", "SI")
                SaveSetting("NORNEDOR", "Variables", "con_observaciones0", "SI")
            Else
                pmt.UpdateOtrosDatos("con_observaciones", "NO")
                SaveSetting("NORNEDOR", "Variables", "con_observaciones0", "NO")
            End If

            ' The codes choice is stored in the budget and also mirrored to the registry, though
            ' Load reads it from the budget only.
            If cbCodigos.Checked Then
                pmt.SetOtrosDatos("con_codigos", "SI")
                SaveSetting("NORNEDOR", "Variables", "con_codigos0", "SI")
            Else
                pmt.SetOtrosDatos("con_codigos", "NO")
                SaveSetting("NORNEDOR", "Variables", "con_codigos0", "NO")
            End If
        End If 'si presentación compacta

        'obtener selección de capítulos, cabeceras, página, fecha,...
        Dim sCab1, sCab2, sCab3, sFecha, sPag As String

        ' Single quotes in the header texts are turned into periods, so the stored values never
        ' contain a quote character.
        sCab1 = cbCab1.Text.Replace("'", ".")
        sCab2 = cbCab2.Text.Replace("'", ".")
        sCab3 = cbCab3.Text.Replace("'", ".")

        ' Receives the first two headers after quote replacement.
        Call GuardarCabeceras(sCab1, sCab2)

        pmt.UpdateOtrosDatos("cab1", sCab1)
        pmt.UpdateOtrosDatos("cab2", sCab2)
        ' An empty third header is stored as the marker #Null#, so CargarCabeceras can tell
        ' "deliberately blank" from "never set", which falls back to the budget title.
        If sCab3 = "" Then sCab3 = "#Null#"
        pmt.UpdateOtrosDatos("NombreCabecera", sCab3)

        sFecha = tbFecha.Text.Replace("'", ".")

        ' The date is kept both in the registry as the last date used and in the budget, which is
        ' what Load reads back.
        SaveSetting("NORNEDOR", "Variables", "UltFecha", sFecha)
        pmt.UpdateOtrosDatos("fecha", sFecha)

        sPag = tbPag.Text
        ' Page text rejected by esValidaPagina is replaced by 1 before it is stored in the shared
        ' array and the budget.
        If Not esValidaPagina(sPag) Then
            sPag = "1"
        End If
        pagina_listado(numero_listado) = sPag
        pmt.UpdateOtrosDatos("pagina", sPag)

        ' A disabled logo box is always unticked, so a budget without a logo always stores NO
        ' here.
        If cbLogotipo.Checked Then
            pmt.UpdateOtrosDatos("con_logo", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_logo0", "SI")
        Else
            pmt.UpdateOtrosDatos("con_logo", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_logo0", "NO")
        End If

        'fin
    End Sub


    ''' <summary>
    ''' Fills header combos 1 and 2 from up to four saved registry options each, skipping empty
    ''' ones, then sets the displayed texts from the budget, which may differ from every listed
    ''' option.
    ''' </summary>
    Private Sub CargarCabeceras()
        '
        'mostrar los combobox de cabeceras progresivamente, en función de que el usuario elija
        'al menos una cabecera en cada uno de ellos
        '
        Dim texto As String
        '
        texto = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
        ' Keys ImpCabOpc1, 1a, 1b and 1c feed cbCab1; the same pattern with 2 feeds cbCab2.
        If texto <> "" Then
            cbCab1.Items.Add(texto)
        End If
        texto = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
        If texto <> "" Then
            cbCab1.Items.Add(texto)
        End If
        texto = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
        If texto <> "" Then
            cbCab1.Items.Add(texto)
        End If
        texto = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
        If texto <> "" Then
            cbCab1.Items.Add(texto)
        End If
        '
        texto = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
        If texto <> "" Then
            cbCab2.Items.Add(texto)
        End If
        texto = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
        If texto <> "" Then
            cbCab2.Items.Add(texto)
        End If
        texto = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
        If texto <> "" Then
            cbCab2.Items.Add(texto)
        End If
        texto = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
        If texto <> "" Then
            cbCab2.Items.Add(texto)
        End If
        'agregar la cabecera 3
        '
        '
        cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
        ' Texts are assigned after the items so the budget's stored headers win over the option
        ' lists.
        cbCab2.Text = pmt.GetOtrosDatos("cab2", "")
        ' The budget title is the only list option offered for the third header.
        cbCab3.Items.Add(pmt.titulo)
        texto = pmt.GetOtrosDatos("NombreCabecera", "")
        ' A missing value shows the budget title; #Null# shows an empty header; any other stored
        ' text is shown as is.
        If texto <> "" Then
            If texto = "#Null#" Then
                cbCab3.Text = ""
            Else
                cbCab3.Text = texto
            End If
        Else
            cbCab3.Text = pmt.titulo
        End If
        '
    End Sub

    ''' <summary>
    ''' Saving first keeps the user's choices when going back to the report list.
    ''' </summary>
    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        'volver a mostrar los informes
        Call GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub


    ''' <summary>
    ''' The logo form is shown without waiting, and the logo option is enabled and ticked at once,
    ''' whether or not a logo is then chosen.
    ''' </summary>
    Private Sub btConfigurarLogo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        'mostrar el formulario para elegir o modificar el logotipo
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

    Private Sub btConfigurarColores_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarColores.Click
        'mostrar el formulario de colores
        frmColors.Show()
    End Sub

    ''' <summary>
    ''' The extra 120 pixels expose the control-column filter section; unticking collapses back to
    ''' the height set in Load.
    ''' </summary>
    Private Sub cbCC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCC.CheckedChanged
        If cbCC.Checked Then
            Me.Height = 480
        Else
            Me.Height = 360
        End If
    End Sub

    ''' <summary>
    ''' The text combo and colour button are shown only for the checked column, so at most one
    ''' column's filter controls are visible per checked radio.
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
    ''' Holds 1 to 4 after a colour button is pressed; the colour menu handlers use it to decide
    ''' which button to restyle. At 0 no button changes.
    ''' </summary>
    Dim filtro_activado As Integer 'contendrá el número de filtro activado para el menú contextual

    ''' <summary>
    ''' Any mouse button records filter 1, but only the left button opens the menu; the right button
    ''' opens an assigned ContextMenuStrip by the usual WinForms behaviour.
    ''' </summary>
    Private Sub btCCC1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btCCC1.MouseDown

        filtro_activado = 1
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The menu opens at fixed form coordinates; each of the four buttons uses a y 20
            ' pixels lower than the previous one, 340 to 400.
            btCCC1.ContextMenuStrip.Show(Me, 400, 340)
        End If

    End Sub

    Private Sub btCCC2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btCCC2.MouseDown

        filtro_activado = 2
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btCCC2.ContextMenuStrip.Show(Me, 400, 360)
        End If

    End Sub

    Private Sub btCCC3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btCCC3.MouseDown

        filtro_activado = 3
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btCCC3.ContextMenuStrip.Show(Me, 400, 380)
        End If

    End Sub

    Private Sub btCCC4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btCCC4.MouseDown

        filtro_activado = 4
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btCCC4.ContextMenuStrip.Show(Me, 400, 400)
        End If

    End Sub

    ''' <summary>
    ''' Each colour item copies its own back and fore colours to the active filter's button and sets
    ''' the button text, which GuardarOpciones stores as filtroCCC; for example with filtro_activado
    ''' = 3 and Verde, btCCC3 reads "Verde". "Color" is the text for the any-colour entry.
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
    ''' Runs on mouse down of the menu item, like the other colour entries, and stores "Blanco" as
    ''' the button text.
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

    ''' <summary>
    ''' Same pattern with "Rojo"; changing these texts changes the value saved in filtroCCC.
    ''' </summary>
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

    ''' <summary>
    ''' Same pattern, storing "Cyan" on the active filter's button.
    ''' </summary>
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
    ''' Same pattern; the stored text includes the accented "Marrón".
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
    ''' Same pattern with "Negro", the last colour entry.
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


End Class
