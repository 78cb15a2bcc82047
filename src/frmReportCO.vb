''' <summary>
''' Lets the user choose which chapters of the budget go into a bid comparison listing, then exports
''' that listing to Excel. Load refreshes the PMT data, closes the form when there are no chapters,
''' disables the environment and fills the from/to chapter combos from the root concept's children.
''' The isOpening flag keeps the radio button handlers from touching the combos until loading has
''' finished. Continuing saves the options, builds the listing, exports it to a temporary .xls, asks
''' for a destination, stores the paths as settings and opens the macro template; Volver saves the
''' options and goes back to frmReports.
''' </summary>
Public Class frmReportCO
    ''' <summary>
    ''' Stays True until Load has finished, so the radio button Click handlers do nothing while the
    ''' combos are still being filled.
    ''' </summary>
    Dim isOpening As Boolean = True
    Private Sub frmReportCO_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden during loading and is only shown once every step has
            ' succeeded.
            Me.Visible = False
            Call modKernel.UpdateDataSetPMT()
            pmt.UpdateDataSet("PMT")
            ' Used by GuardarOpciones as the index into pagina_listado.
            numero_listado = 18
            If pmt.numeroCapitulos() = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            DesactivarEntorno()
            CargarCapitulos()
            ' A stored value of "0" is shown as an empty box; GuardarOpciones writes back whatever
            ' the box holds through TDec.
            tbGG.Text = pmt.GetOtrosDatos("GG", "")
            If tbGG.Text = "0" Then tbGG.Text = ""
            tbBI.Text = pmt.GetOtrosDatos("BI", "")
            If tbBI.Text = "0" Then tbBI.Text = ""
            tbBaja.Text = pmt.GetOtrosDatos("BAJA", "")
            If tbBaja.Text = "0" Then tbBaja.Text = ""
            isOpening = False
            Me.Show()
        Catch ex As Exception
            ' On any error the form closes without ever being shown, and only the message is
            ' logged.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportCO.Load: " + ex.Message)
        End Try
    End Sub

    Private Sub frmReportCO_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Re-enables the environment that Load disabled.
        ActivarEntorno()
    End Sub

    Private Sub CargarCapitulos()
        Dim n As String
        Dim capitulo As clsConcepto
        ' The chapters are the children of concept 0, and each child row's "hijo" column holds the
        ' chapter's concept id.
        Dim descomp As clsDescomposicion = pmt.Concepto(0).Descomposicion()
        Dim hijo As Long
        For i As Integer = 0 To descomp.numeroHijos() - 1
            hijo = CLng(descomp.data_view(i)("hijo"))
            capitulo = pmt.Concepto(hijo)
            n = capitulo.GetDataCodigo()
            ' Both combos get the same list in the same order, so the same index means the same
            ' chapter in either one.
            cbDesde.Items.Add(n)
            cbHasta.Items.Add(n)
        Next
        ' The default range runs from the first chapter to the last; with 5 chapters that is index
        ' 0 to index 4.
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1
        cbDesde.Enabled = False
        cbHasta.Enabled = False
        ' With only one chapter, choosing an interval is pointless.
        If cbDesde.Items.Count = 1 Then
            rbCapitulos.Enabled = False
        End If
        ' The selection option is enabled, and preselected, only when grid rows are selected.
        rbSeleccion.Enabled = frmGrid1.FlexGrid.Rows.Selected.Count > 0
        rbSeleccion.Checked = frmGrid1.FlexGrid.Rows.Selected.Count > 0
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
            ' Unlike rbTodos, this option leaves the combos editable, starting from the full
            ' range.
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

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        Dim tmp_dir As String
        Dim extension As String
        Dim dir As String
        ' Points the template path at macrosCO.xls under the application folder.
        SaveSetting("NORNEDOR", "CfgXLS", "ruta_plantilla", My.Application.Info.DirectoryPath + "\Plantillas\macrosCO.xls")
        GuardarOpciones()
        ' The options are already stored, so the form can close before the listing is built.
        Me.Close()
        ' The export below reads frmReportViewer.rd_export, so the listing has to be loaded first.
        Call CargarListado_Mediciones(True)
        ComprobarRequisitosExcel()
        ' Builds the temporary name from the current time with slashes, colons and spaces removed,
        ' so the name follows the culture's time format.
        tmp_dir = My.Application.Info.DirectoryPath + "\Temp\listados\excel_" + Now.ToString.Replace("/", "").Replace(":", "").Replace(" ", "") + ".xls"
        frmReportViewer.rd_export.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, tmp_dir)
        frmReportViewer.Close()
        ' Ahora preguntaremos al usuario...
        ' Construimos el SaveFileDialog para que el usuario elija el directorio de destino
        With frmMain.sfdGuardar
            .Title = "Eliga el archivo destino de la exportación"
            .Filter = "Archivo Excel(*.xls)|*.xls"
            ' Starts in the last used folder only when confUltimoDir is "SI"; otherwise it starts
            ' in the Presupuestos folder.
            If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
            Else
                .InitialDirectory = My.Application.Info.DirectoryPath + "\Presupuestos\"
            End If
            extension = ".xls"
            .FileName = pmt.titulo + " (comparativa ofertas)"
            ' Si el usuario pulsa "Cancelar"
            If .ShowDialog() = DialogResult.Cancel Then
                ' After a cancel the temporary export stays on disk, and no settings are saved or
                ' template opened.
                Exit Sub
            End If
            ' Si no se ha indicado ningún directorio
            If .FileName = "" Then
                Exit Sub
            End If
            ' Si no aparece la extensión, la ponemos nosotros
            If Not .FileName.ToLower.EndsWith(extension) Then
                .FileName = .FileName + extension
            End If
            dir = (New System.IO.FileInfo(.FileName)).DirectoryName
            SaveSetting("NORNEDOR", "CfgUser", "ultimoDir", dir)
            ruta_excel = .FileName
        End With
        ' AbrirPlantillaEXCEL runs only after these three values have been saved.
        SaveSetting("NORNEDOR", "CfgXLS", "ruta_tmp", tmp_dir)
        SaveSetting("NORNEDOR", "CfgXLS", "ruta_excel", ruta_excel)
        SaveSetting("NORNEDOR", "CfgXLS", "codigo_listado", codigo_listado)
        AbrirPlantillaEXCEL()
    End Sub

    Private Sub GuardarOpciones()
        tipo_listado = "REAL"
        If rbTodos.Checked Then
            ' Si todos los capítulos están seleccionados
            tipo_seleccion = "TODO"
        ElseIf rbCapitulos.Checked Then
            ' Si es definido el intervalo de capítulos
            tipo_seleccion = "INTERVALO"
            ' Converts the zero-based combo indexes into chapter numbers starting at 1; picking
            ' the second to fourth entries gives 2 and 4.
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        Else
            ' Si seleccionamos un concepto especificado por el usuario
            If ruta_grid1 = "/" Then
                tipo_seleccion = "SELECCION_CAPITULOS"
            Else
                Dim concepto As clsConcepto = pmt.Concepto(CLng(GetLastNode(ruta_grid1)))
                If concepto.contieneSubcapitulos() Then
                    tipo_seleccion = "SELECCION_CAPITULOS"
                Else
                    tipo_seleccion = "SELECCION_PARTIDAS"
                End If
            End If
        End If
        ' This listing always uses compact format, no headers, no date and no logo, whatever was
        ' set before.
        pmt.UpdateOtrosDatos("formato_compacto", "SI")
        pmt.UpdateOtrosDatos("GG", CStr(TDec(tbGG.Text)))
        pmt.UpdateOtrosDatos("BI", CStr(TDec(tbBI.Text)))
        pmt.UpdateOtrosDatos("BAJA", CStr(TDec(tbBaja.Text)))
        pmt.UpdateOtrosDatos("cab1", "")
        pmt.UpdateOtrosDatos("cab2", "")
        pmt.UpdateOtrosDatos("NombreCabecera", pmt.titulo)
        pmt.UpdateOtrosDatos("fecha", "")
        ' Page numbering restarts at 1, both in the global array and in the stored "pagina" value.
        pagina_listado(numero_listado) = 1
        pmt.UpdateOtrosDatos("pagina", "1")
        pmt.UpdateOtrosDatos("con_logo", "NO")
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        ' The options are saved even when going back, so frmReports sees the current selection.
        GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub
End Class
