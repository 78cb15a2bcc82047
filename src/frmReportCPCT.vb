''' <summary>
''' Collects the options for a report that compares the open budget (A, held in pmt) with one or two
''' other budget files (B and C). Load fills the controls from user settings and from
''' pmt.GetOtrosDatos, builds the chapter list and hides the form until everything is set. The
''' isOpening flag stops the radio-button Click handlers from resetting the chapter range while Load
''' runs. GuardarOpciones writes the choices back to settings, to pmt.UpdateOtrosDatos and to global
''' variables (tipo_seleccion, capitulo_inicial, capitulo_final, pagina_listado). Continuar
''' validates the B and C files, saves, closes and then calls CargarListado_ComparativaPresupuestos,
''' which reads what was saved. Load's DesactivarEntorno is paired with ActivarEntorno in
''' FormClosed.
''' </summary>
Public Class frmReportCPCT

    ''' <summary>
    ''' It is True from the constructor until the very end of a successful Load. If Load exits early
    ''' or throws, it stays True, so the range Click handlers never act on that instance.
    ''' </summary>
    Private isOpening As Boolean 'Variable añadida para evitar problemas con los eventos Click / SelectedIndexChanged del combobox

    Public Sub New()
        MyBase.New()
        ' This is set before InitializeComponent so that any events raised while the designer code
        ' and Load assign initial values are ignored by the guarded handlers.
        isOpening = True
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub


    ''' <summary>
    ''' Carga el formulario y actualiza los controles.
    ''' </summary>
    Private Sub frmReportCPCT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden while it is being filled and is shown again near the end of
            ' Load, so the user never sees half-loaded controls.
            Me.Visible = False
            ' The dataset is refreshed before numeroCapitulos and the stored OtrosDatos values are
            ' read below.
            pmt.UpdateDataSet("PMT")
            ' The value 13 is the index into pagina_listado for this report. It matches the "13"
            ' suffix on the con_porcentajes13 and con_logo13 setting keys.
            numero_listado = 13

            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Even on this early exit, FormClosed still runs ActivarEntorno, although
                ' DesactivarEntorno was never called.
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If

            ' From here on the environment is disabled until FormClosed runs ActivarEntorno, so
            ' any way of closing the form restores it.
            DesactivarEntorno()

            CargarCapitulos()

            'establecer check y habilitar o no porcentajes
            cbPorcentajes.Checked = (GetSetting("NORNEDOR", "Variables", "con_porcentajes13", "SI") = "SI")

            'establecer check y habilitar o no logotipo
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                ' The logo option is only available when a logo image path exists. That path comes
                ' from the shared setting when imgLogoAll is "SI", and from this budget's own
                ' stored data otherwise.
                cbLogotipo.Enabled = (GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> "")
            Else
                cbLogotipo.Enabled = (pmt.GetOtrosDatos("imagenLogo", "") <> "")
            End If
            If cbLogotipo.Enabled = True Then
                ' The remembered choice (default "SI") is applied only when a logo exists;
                ' otherwise the box is forced off, so the report can't ask for a missing logo.
                cbLogotipo.Checked = (GetSetting("NORNEDOR", "Variables", "con_logo13", "SI") = "SI")
            Else
                cbLogotipo.Checked = False
            End If

            'cargar cabecera 
            CargarCabeceras()

            'cargar fecha y página
            tbFecha.Text = pmt.GetOtrosDatos("fecha", _
                                             Now.Day & " de " & StrConv(MonthName(Now.Month), VbStrConv.ProperCase) & " de " & Now.Year)
            ' GuardarOpciones stores the last page used here. A value of zero or below, such as
            ' the unset default, falls back to page 1.
            If pagina_listado(numero_listado) > 0 Then
                tbPag.Text = CStr(pagina_listado(numero_listado))
            Else
                tbPag.Text = "1"
            End If

            'cargar rutas
            tbRutaB.Text = GetSetting("NORNEDOR", "Variables", "rutaB", "")
            tbRutaC.Text = GetSetting("NORNEDOR", "Variables", "rutaC", "")

            'cargar titulos
            Dim tapa1, tapa2, tapa3 As String

            ' The list holds a fixed "A. Proyecto (title)" entry, then the saved title if there is
            ' one, then "Proyecto A". The box text is set to the saved title, so an empty setting
            ' leaves it blank rather than picking an item.
            cbTituloA.Items.Add("A. Proyecto (" & pmt.titulo & ")")
            tapa1 = GetSetting("NORNEDOR", "Variables", "tituloA", "")
            If tapa1 <> "" Then cbTituloA.Items.Add(tapa1)
            cbTituloA.Items.Add("Proyecto A")

            cbTituloA.Text = GetSetting("NORNEDOR", "Variables", "tituloA", "")

            ' The "B. Modificado" suggestion is offered only when the remembered file still
            ' exists. Replace removes every ".pm7" in the name, so "obra.pm7" gives "B. Modificado
            ' (obra)".
            If ExisteArchivo(tbRutaB.Text) Then
                cbTituloB.Items.Add("B. Modificado (" & My.Computer.FileSystem.GetFileInfo(tbRutaB.Text).Name.Replace(".pm7", "") & ")")
            End If
            tapa2 = GetSetting("NORNEDOR", "Variables", "tituloB", "")
            If tapa2 <> "" Then cbTituloB.Items.Add(tapa2)
            cbTituloB.Items.Add("Proyecto B")
            cbTituloB.Text = GetSetting("NORNEDOR", "Variables", "tituloB", "")

            If ExisteArchivo(tbRutaC.Text) Then
                cbTituloC.Items.Add("C. Modificado (" & My.Computer.FileSystem.GetFileInfo(tbRutaC.Text).Name.Replace(".pm7", "") & ")")
            End If
            tapa3 = GetSetting("NORNEDOR", "Variables", "tituloC", "")
            If tapa3 <> "" Then cbTituloC.Items.Add(tapa3)
            cbTituloC.Items.Add("Proyecto C")
            cbTituloC.Text = GetSetting("NORNEDOR", "Variables", "tituloC", "")

            'cargar tooltips
            ToolTip1.SetToolTip(tbRutaB, tbRutaB.Text)
            ' The tooltips show the full remembered paths, which may be longer than the text
            ' boxes.
            ToolTip1.SetToolTip(tbRutaC, tbRutaC.Text)

            'habilitar las columnas del presupuesto C si hay ruta
            If tbRutaC.Text <> "" Then
                ' The C-related difference options are switched on here only when a C path was
                ' remembered. btRutaC_Click and cbPresupuestoC_Click also toggle them later.
                cbColumna2.Enabled = True
                rb1AC.Enabled = True
                rb1CA.Enabled = True
                rb1BC.Enabled = True
                rb1CB.Enabled = True
            End If

            'cargar calificativos
            Dim tipoA As String = GetSetting("NORNEDOR", "Variables", "tipoA", "REAL")
            ' A stored value other than REAL, TIPO or CERT checks none of the three buttons here
            ' and leaves their design-time state. The same holds for B and C below.
            If tipoA = "REAL" Then
                rbTipoA1.Checked = True
            ElseIf tipoA = "TIPO" Then
                rbTipoA2.Checked = True
            ElseIf tipoA = "CERT" Then
                rbTipoA3.Checked = True
            End If

            Dim tipoB As String = GetSetting("NORNEDOR", "Variables", "tipoB", "REAL")
            If tipoB = "REAL" Then
                rbTipoB1.Checked = True
            ElseIf tipoB = "TIPO" Then
                rbTipoB2.Checked = True
            ElseIf tipoB = "CERT" Then
                rbTipoB3.Checked = True
            End If


            Dim tipoC As String = GetSetting("NORNEDOR", "Variables", "tipoC", "REAL")
            If tipoC = "REAL" Then
                rbTipoC1.Checked = True
            ElseIf tipoC = "TIPO" Then
                rbTipoC2.Checked = True
            ElseIf tipoC = "CERT" Then
                rbTipoC3.Checked = True
            End If


            'habilitar el grupo si hay ruta del presupuesto C
            If tbRutaC.Text <> "" Then
                ' When a C path was remembered, the C group is enabled and ticked. The second
                ' difference column is restored only if con_columna2 was saved as "SI".
                gbPresupuestoC.Enabled = True
                cbPresupuestoC.Checked = True

                If GetSetting("NORNEDOR", "Variables", "con_columna2", "NO") = "SI" Then
                    cbColumna2.Checked = True
                    gbColumna2.Enabled = True
                End If

            End If


            ' isOpening is cleared only after Show, so from now on clicks on the range radio
            ' buttons reset cbDesde and cbHasta.
            Me.Show()
            isOpening = False

        Catch ex As Exception
            ' On any failure the close is queued rather than done inline, and only the exception
            ' message is logged.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportCPCT.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportCPCT_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This undoes the DesactivarEntorno call made in Load.
        ActivarEntorno()
    End Sub

    ''' <summary>
    ''' Carga los capítulos y deshabilita los combos del intervalo.
    ''' </summary>
    Private Sub CargarCapitulos()
        Dim cod_aux As String
        Dim conc_aux As clsConcepto
        Dim desc_aux As clsDescomposicion

        ' Concepto(0) is taken as the root. Each row of its decomposition gives, in the "hijo"
        ' column, the index of a child concept, and that child's code becomes one chapter entry in
        ' both combos, in row order.
        desc_aux = pmt.Concepto(0).Descomposicion
        For i As Integer = 0 To desc_aux.numeroHijos - 1
            conc_aux = pmt.Concepto(CLng(desc_aux.data_view.Item(i).Item("hijo")))
            cod_aux = conc_aux.GetDataCodigo
            cbDesde.Items.Add(cod_aux)
            cbHasta.Items.Add(cod_aux)
        Next

        ' The default is the full range, first to last. Load calls this only after numeroCapitulos
        ' was found to be nonzero.
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        cbDesde.Enabled = False
        cbHasta.Enabled = False

        'Deshabilitar capítulos si no hay más que UNO
        If cbDesde.Items.Count = 1 Then
            ' With only one chapter, a chapter range adds nothing, so that option is disabled.
            rbCapitulos.Enabled = False
        End If

        'Deshabilitar selección si no hay conceptos seleccionados.
        If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then
            ' Selection mode needs at least one selected row in frmGrid1's grid. When rows are
            ' selected, it becomes the default mode.
            rbSeleccion.Enabled = False
        Else
            rbSeleccion.Checked = True
        End If
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        ' Margins are edited in a separate form; this one stays open.
        frmMargins.Show()
    End Sub

    Private Sub rbTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTodos.Click
        ' Ignored while Load is still running (see isOpening).
        If Not isOpening Then
            ' All chapters means the full range, with both combos locked.
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1
            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If
    End Sub

    Private Sub rbCapitulos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCapitulos.Click
        If Not isOpening Then
            ' The range starts as the full list and both ends become editable.
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1
            cbDesde.Enabled = True
            cbHasta.Enabled = True
        End If
    End Sub

    Private Sub rbSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSeleccion.Click
        If Not isOpening Then
            ' Selection mode uses no range, so both combos are blanked and locked.
            cbDesde.Text = ""
            cbHasta.Text = ""
            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        Dim version As Integer

        'Comprobar que la ruta B existe y es un presupuesto de NORNEDOR v7
        If tbRutaB.Text = "" Then
            MessageBox.Show("Debe indicar la ruta del presupuesto B para continuar.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf Not ExisteArchivo(tbRutaB.Text) Then
            MessageBox.Show("No se encuentra el presupuesto B.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' versionPMT must report PMTv7. Older files have to be opened once in the program
            ' before they can be compared.
            version = versionPMT(tbRutaB.Text)
            If version <> PMTv7 Then
                MessageBox.Show("El presupuesto B no tiene el formato correcto, " & vbCrLf & _
                "Deberá abrir el presupuesto antes de utilizarlo.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                'Comprobar que la ruta C existe y es un presupuesto de NORNEDOR v7
                If cbPresupuestoC.Checked Then
                    ' C is checked only when its box is ticked and a path is typed. A ticked box
                    ' with an empty path passes.
                    If tbRutaC.Text <> "" Then
                        If Not ExisteArchivo(tbRutaC.Text) Then
                            MessageBox.Show("No se encuentra el presupuesto C.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        version = versionPMT(tbRutaC.Text)
                        If version <> PMTv7 Then
                            MessageBox.Show("El presupuesto C no tiene el formato correcto, " & vbCrLf & _
                            "Deberá abrir el presupuesto antes de utilizarlo.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                End If

                'Guardar opciones y cargar el listado
                GuardarOpciones()
                ' Options are saved before closing, because CargarListado_ComparativaPresupuestos
                ' reads them from the settings and globals.
                Me.Close()
                CargarListado_ComparativaPresupuestos()
            End If
        End If

    End Sub

    Private Sub GuardarOpciones()
        Dim cab1, cab2, cab3 As String

        ' tipo_seleccion tells the listing which chapters to print. capitulo_inicial and
        ' capitulo_final are set only for INTERVALO and are 1-based: picking the third code in
        ' cbDesde (index 2) stores 3.
        If rbTodos.Checked = True Then
            tipo_seleccion = "TODO"
        ElseIf rbCapitulos.Checked Then
            tipo_seleccion = "INTERVALO"
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        Else
            tipo_seleccion = "SELECCION"
        End If

        ' Apostrophes are turned into periods, so "l'obra" is stored as "l.obra".
        cab1 = cbCab1.Text.Replace("'", ".")
        cab2 = cbCab2.Text.Replace("'", ".")
        cab3 = cbCab3.Text.Replace("'", ".")

        ' Only the first two headers go to GuardarCabeceras; the third is stored only in the
        ' budget below.
        GuardarCabeceras(cab1, cab2)

        pmt.UpdateOtrosDatos("cab1", cab1)
        pmt.UpdateOtrosDatos("cab2", cab2)
        ' An empty third header is stored as the "#Null#" marker. CargarCabeceras reads that back
        ' as a deliberate blank, while a missing value defaults to the budget title.
        If cab3 = "" Then cab3 = "#Null#"
        pmt.UpdateOtrosDatos("NombreCabecera", cab3)

        'guardar la fecha
        SaveSetting("NORNEDOR", "Variables", "UltFecha", tbFecha.Text)
        pmt.UpdateOtrosDatos("fecha", tbFecha.Text)

        'guardar página
        If tbPag.Text = "" OrElse Not esValidaPagina(tbPag.Text) Then tbPag.Text = "1"
        ' An empty or invalid page is replaced by "1" both in the box and in the stored value, so
        ' CInt always gets a valid page.
        pagina_listado(numero_listado) = CInt(tbPag.Text)
        pmt.UpdateOtrosDatos("pagina", tbPag.Text)

        'Guardar porcentajes
        If cbPorcentajes.Checked Then
            ' The choice goes both to the budget's data, for the listing, and to the
            ' con_porcentajes13 setting, which Load uses next time.
            pmt.UpdateOtrosDatos("con_porcentajes", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes13", "SI")
        Else
            pmt.UpdateOtrosDatos("con_porcentajes", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes13", "NO")
        End If

        'Guardar logotipo
        If cbLogotipo.Checked Then
            ' Saved in the same two places as the percentages choice.
            pmt.UpdateOtrosDatos("con_logo", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_logo13", "SI")
        Else
            pmt.UpdateOtrosDatos("con_logo", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_logo13", "NO")
        End If

        'Guardar calificativos y rutas
        If rbTipoA1.Checked Then
            ' CERT is written whenever neither of the first two buttons is checked, including when
            ' none is checked. B and C follow the same rule.
            SaveSetting("NORNEDOR", "Variables", "tipoA", "REAL")
        ElseIf rbTipoA2.Checked Then
            SaveSetting("NORNEDOR", "Variables", "tipoA", "TIPO")
        Else
            SaveSetting("NORNEDOR", "Variables", "tipoA", "CERT")
        End If

        ' The B path is saved even when it is empty, so the next Load starts from exactly what was
        ' typed.
        SaveSetting("NORNEDOR", "Variables", "rutaB", tbRutaB.Text)
        If rbTipoB1.Checked Then
            SaveSetting("NORNEDOR", "Variables", "tipoB", "REAL")
        ElseIf rbTipoB2.Checked Then
            SaveSetting("NORNEDOR", "Variables", "tipoB", "TIPO")
        Else
            SaveSetting("NORNEDOR", "Variables", "tipoB", "CERT")
        End If

        ' An unticked C box clears the saved path, so the next Load keeps the C controls disabled
        ' and the C box unticked.
        If cbPresupuestoC.Checked Then
            SaveSetting("NORNEDOR", "Variables", "rutaC", tbRutaC.Text)
        Else
            SaveSetting("NORNEDOR", "Variables", "rutaC", "")
        End If
        If rbTipoC1.Checked Then
            SaveSetting("NORNEDOR", "Variables", "tipoC", "REAL")
        ElseIf rbTipoC2.Checked Then
            SaveSetting("NORNEDOR", "Variables", "tipoC", "TIPO")
        Else
            SaveSetting("NORNEDOR", "Variables", "tipoC", "CERT")
        End If

        'Guardar título
        pmt.UpdateOtrosDatos("tituloComp", cbTituloA.Text)
        ' The A title is written to both the budget (tituloComp) and the settings; B and C titles
        ' go only to the settings.
        SaveSetting("NORNEDOR", "Variables", "tituloA", cbTituloA.Text)
        SaveSetting("NORNEDOR", "Variables", "tituloB", cbTituloB.Text)
        SaveSetting("NORNEDOR", "Variables", "tituloC", cbTituloC.Text)


        ' The first difference column is saved as a pair such as "A-B" for A minus B. When no
        ' button is checked, the final Else stores "C-B".
        If cbColumna1.Checked Then
            SaveSetting("NORNEDOR", "Variables", "con_columna1", "SI")

            If rb1AB.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia1", "A-B")
            ElseIf rb1AC.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia1", "A-C")
            ElseIf rb1BA.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia1", "B-A")
            ElseIf rb1BC.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia1", "B-C")
            ElseIf rb1CA.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia1", "C-A")
            Else
                SaveSetting("NORNEDOR", "Variables", "diferencia1", "C-B")
            End If
        Else
            SaveSetting("NORNEDOR", "Variables", "con_columna1", "NO")
        End If

        ' Same encoding as the first column, under the diferencia2 key.
        If cbColumna2.Checked Then
            SaveSetting("NORNEDOR", "Variables", "con_columna2", "SI")

            If rb2AB.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia2", "A-B")
            ElseIf rb2AC.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia2", "A-C")
            ElseIf rb2BA.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia2", "B-A")
            ElseIf rb2BC.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia2", "B-C")
            ElseIf rb2CA.Checked Then
                SaveSetting("NORNEDOR", "Variables", "diferencia2", "C-A")
            Else
                SaveSetting("NORNEDOR", "Variables", "diferencia2", "C-B")
            End If
        Else
            SaveSetting("NORNEDOR", "Variables", "con_columna2", "NO")
        End If
    End Sub

    Private Sub btRutaC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRutaC.Click
        Dim ruta_opt As String
        Dim nombre As String

        ' B is required before a C file can be chosen.
        If tbRutaB.Text = "" Then
            MessageBox.Show("Indique primero la ruta del presupuesto B", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            With frmMain.ofdAbrir
                .Title = "Seleccione el presupuesto C"
                .Filter = "Presupuestos de NORNEDOR v7(*.pm7)|*.pm7"
                ' When confUltimoDir is "SI", the dialog opens in the last folder used and falls
                ' back to the Presupuestos folder under the program directory.
                If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                    'Establecer el último directorio como InitialDirectory
                    ruta_opt = My.Application.Info.DirectoryPath & "\Presupuestos\"
                    .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", ruta_opt)
                Else
                    'Utilizar el directorio por defecto
                    .InitialDirectory = My.Application.Info.DirectoryPath & "\Presupuestos\"
                End If
                .FileName = ""
                ' The dialog does not check that the file exists; ExisteArchivo does that below,
                ' with its own error message.
                .CheckFileExists = False

                'Cuadro de diálogo
                If .ShowDialog = DialogResult.Cancel Then
                    ' Cancel or an empty name leaves the current C path unchanged.
                    Exit Sub
                ElseIf .FileName = "" Then
                    Exit Sub
                ElseIf Not ExisteArchivo(.FileName) Then
                    MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    tbRutaC.Text = .FileName
                    nombre = My.Computer.FileSystem.GetFileInfo(.FileName).Name
                    ' The C title is replaced with "C. " plus the file name without ".pm7",
                    ' overwriting any title already typed.
                    cbTituloC.Text = "C. " & nombre.Replace(".pm7", "")
                    ToolTip1.SetToolTip(tbRutaC, tbRutaC.Text)

                    ' This enables the C-related difference options but does not tick
                    ' cbPresupuestoC or enable its group.
                    cbColumna2.Enabled = True
                    rb1AC.Enabled = True
                    rb1CA.Enabled = True
                    rb1BC.Enabled = True
                    rb1CB.Enabled = True
                End If
            End With


        End If
    End Sub

    Private Sub btRutaB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRutaB.Click
        Dim ruta_opt, nombre As String
        With frmMain.ofdAbrir
            .Title = "Seleccione el presupuesto B"
            .Filter = "Presupuestos de NORNEDOR v7(*.pm7)|*.pm7"
            If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                'Establecer el último directorio como InitialDirectory
                ruta_opt = My.Application.Info.DirectoryPath & "\Presupuestos\"
                .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", ruta_opt)
            Else
                'Utilizar el directorio por defecto
                .InitialDirectory = My.Application.Info.DirectoryPath & "\Presupuestos\"
            End If
            .FileName = ""
            .CheckFileExists = False

            'Cuadro de diálogo
            If .ShowDialog = DialogResult.Cancel Then
            ' Cancel falls through every branch and changes nothing.
            ElseIf .FileName = "" Then
                Exit Sub
            ElseIf Not ExisteArchivo(.FileName) Then
                MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                tbRutaB.Text = .FileName
                nombre = My.Computer.FileSystem.GetFileInfo(.FileName).Name
                ' As for C, the B title is overwritten with "B. " plus the file name without
                ' ".pm7".
                cbTituloB.Text = "B. " & nombre.Replace(".pm7", "")
                ToolTip1.SetToolTip(tbRutaB, tbRutaB.Text)
            End If
        End With

    End Sub

    Private Sub cbColumna1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbColumna1.Click
        ' The difference choices apply only while the column is ticked.
        gbColumna1.Enabled = cbColumna1.Checked
    End Sub

    Private Sub cbColumna2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbColumna2.Click
        gbColumna2.Enabled = cbColumna2.Checked
    End Sub

    Private Sub cbPresupuestoC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPresupuestoC.Click
        gbPresupuestoC.Enabled = cbPresupuestoC.Checked
        cbColumna2.Enabled = cbPresupuestoC.Checked
        ' Column 2 stays editable only when both boxes are ticked; cbColumna2's own check is left
        ' as it was.
        gbColumna2.Enabled = cbColumna2.Checked And cbPresupuestoC.Checked
        rb1AC.Enabled = cbPresupuestoC.Checked
        rb1BC.Enabled = cbPresupuestoC.Checked
        rb1CA.Enabled = cbPresupuestoC.Checked
        rb1CB.Enabled = cbPresupuestoC.Checked

    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Nothing is saved. FormClosed still restores the environment.
        Me.Close()
    End Sub

    Private Sub CargarCabeceras()
        Dim aux As String
        ' Each header combo offers up to four remembered options; empty ones are skipped.
        aux = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
        If aux <> "" Then cbCab1.Items.Add(aux)
        aux = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
        If aux <> "" Then cbCab1.Items.Add(aux)
        aux = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
        If aux <> "" Then cbCab1.Items.Add(aux)
        aux = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
        If aux <> "" Then cbCab1.Items.Add(aux)

        aux = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
        If aux <> "" Then cbCab2.Items.Add(aux)
        aux = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
        If aux <> "" Then cbCab2.Items.Add(aux)
        aux = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
        If aux <> "" Then cbCab2.Items.Add(aux)
        aux = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
        If aux <> "" Then cbCab2.Items.Add(aux)

        ' The current header texts come from the budget's stored data, even if they match none of
        ' the offered options.
        cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
        cbCab2.Text = pmt.GetOtrosDatos("cab2", "")

        ' The budget title is always offered as the third header.
        cbCab3.Items.Add(pmt.titulo)
        Dim nombre_cabecera As String = pmt.GetOtrosDatos("NombreCabecera", "")
        If nombre_cabecera <> "" Then
            ' "#Null#" means the third header was saved as empty on purpose; a missing value means
            ' never saved, which defaults to the title.
            If nombre_cabecera = "#Null#" Then
                cbCab3.Text = ""
            Else
                cbCab3.Text = nombre_cabecera
            End If
        Else
            cbCab3.Text = pmt.titulo
        End If
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        ' Going back saves the options first, so they are kept when the report picker reopens.
        GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub

    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        ' The logo box is enabled and ticked as soon as the logo form opens, without checking that
        ' a logo path gets set.
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub
End Class
