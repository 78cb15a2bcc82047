' Handlers for the main form's menu, toolbar, timer and search-box events, most of which hand off
' to helper routines and to the shared project object pmt that holds the open budget or price base
' and its OtrosDatos settings. Several actions need the grid window frmGrid1 open, or a base path
' in db_pmt, before they run, and they check this before calling their helper. Listing handlers
' store their choices in shared variables (numero_listado, codigo_listado, tipo_listado,
' tipo_seleccion) and in OtrosDatos before calling the listing loader. Three timers handle
' deferred work: a one-shot close, a deferred change of price base, and a periodic access check
' that can end the program.
Imports System.Data.OleDb
Imports System.Threading
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the main window to its idle look after a long task: the bar's Maximum goes back to
    ''' 100, the info text is cleared, the progress timer stops and the status bar is shown.
    ''' DoEvents repaints these changes at once instead of waiting for the caller's work to return.
    ''' </summary>
    Sub DesactivarBarraProgreso()
        Try
            ProgressBar1.Visible = False
            ProgressBar1.Maximum = 100
            txtInfo.Text = ""
            tmrProgress.Enabled = False
            lblPorcentaje.Visible = False
            tStatusLabel1.Enabled = True
            ssBarraEstado.Visible = True
            My.Application.DoEvents()
        Catch ex As Exception
            AddLog("frmMain.DesactivarBarraProgreso: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The search box is tinted while it has focus, and tbBusqueda_LostFocus sets it back to white.
    ''' </summary>
    Private Sub tbBusqueda_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbBusqueda.GotFocus
        tbBusqueda.BackColor = Color.Honeydew
    End Sub

    ''' <summary>
    ''' Enter runs the search through the toolbar button, but only when the box holds text. Ctrl+X,
    ''' Ctrl+C and Ctrl+V are handled here on the selected text, through SetTextClipboard and the
    ''' Windows clipboard.
    ''' </summary>
    Private Sub tbBusqueda_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBusqueda.KeyUp
        Try
            If e.KeyCode = Keys.Enter And tbBusqueda.Text <> "" Then
                tsbBuscar.PerformClick()
            Else
                ' no se ha pulsado una tecla que active la búsqueda
            End If

            ' Ctrl+X copies the selection and then blanks it. Ctrl+V replaces the selection with
            ' the clipboard text, or inserts it at the caret when nothing is selected.
            If e.Control = True Then
                If e.KeyCode = Keys.X Then
                    Call SetTextClipboard(tbBusqueda.SelectedText)
                    tbBusqueda.SelectedText = ""
                ElseIf e.KeyCode = Keys.C Then
                    Call SetTextClipboard(tbBusqueda.SelectedText)
                ElseIf e.KeyCode = Keys.V Then
                    tbBusqueda.SelectedText = Windows.Forms.Clipboard.GetText()
                End If
            Else
                ' no se ha pulsado la tecla Control
            End If
        Catch ex As Exception
            AddLog("frmMain.tbBusqueda_KeyUp: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the dataset, writes tables of the open project as XML files into its directory, then
    ''' works out the path parts from the project title and opens one of two optimizer windows.
    ''' </summary>
    Private Sub mnuDALRODEX_ProbarPresupuesto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_ProbarPresupuesto.Click
        Try
            ' The dataset is written back first, so the SELECTs below read the latest edits.
            pmt.UpdateDataSet("PMT")

            Dim strSource As String
            Dim cmd As OleDbCommand
            Dim sql_select As String
            Dim adp As OleDbDataAdapter
            Dim ds As DataSet

            ' Each table goes to its own file named after it, e.g. OtrosDatos becomes
            ' rutaDirectorio\OtrosDatos.xml and is overwritten if it already exists. A failure in
            ' OtrosDatos, Preguntas or Calidades ends the whole handler through the outer Catch.
            sql_select = "SELECT * FROM OtrosDatos"
            cmd = New OleDbCommand(sql_select, pmt.cnn)
            adp = New OleDbDataAdapter(cmd)
            ds = New DataSet
            adp.Fill(ds, "OtrosDatos")
            strSource = pmt.rutaDirectorio & "\OtrosDatos.xml"
            ds.WriteXml(strSource)
            '-----------------------------------------------

            sql_select = "SELECT * FROM Preguntas"
            cmd = New OleDbCommand(sql_select, pmt.cnn)
            adp = New OleDbDataAdapter(cmd)
            ds = New DataSet
            adp.Fill(ds, "Preguntas")
            strSource = pmt.rutaDirectorio & "\Preguntas.xml"
            ds.WriteXml(strSource)
            '-----------------------------------------------

            Try
                sql_select = "SELECT * FROM Superficies"
                cmd = New OleDbCommand(sql_select, pmt.cnn)
                adp = New OleDbDataAdapter(cmd)
                ds = New DataSet
                adp.Fill(ds, "Superficies")
                strSource = pmt.rutaDirectorio & "\Superficies.xml"
                ds.WriteXml(strSource)
                '-----------------------------------------------
            Catch ex1 As Exception
                ' la tabla no existe
            End Try


            Try
                sql_select = "SELECT * FROM Trabajos"
                cmd = New OleDbCommand(sql_select, pmt.cnn)
                adp = New OleDbDataAdapter(cmd)
                ds = New DataSet
                adp.Fill(ds, "Trabajos")
                strSource = pmt.rutaDirectorio & "\Trabajos.xml"
                ds.WriteXml(strSource)
                '-----------------------------------------------
            Catch ex2 As Exception
                ' la tabla no existe
            End Try

            sql_select = "SELECT * FROM Calidades"
            cmd = New OleDbCommand(sql_select, pmt.cnn)
            adp = New OleDbDataAdapter(cmd)
            ds = New DataSet
            adp.Fill(ds, "Calidades")
            strSource = pmt.rutaDirectorio & "\Calidades.xml"
            ds.WriteXml(strSource)
            '-----------------------------------------------

            strSource = pmt.titulo
            ' The title is split by position: for a title "H03-12", codigo_indice is "H",
            ' base_tipo is "H03", codigo_opciones is "12" (the fourth character is skipped), and
            ' ruta_tipo becomes "H/H03/H03-12.tdb". A title shorter than four characters throws in
            ' Substring; the error is logged and no window opens.
            codigo_indice = strSource.Substring(0, 1)
            base_tipo = strSource.Substring(0, 3)
            codigo_opciones = strSource.Substring(4)
            ruta_tipo = codigo_indice & "/" & base_tipo & "/" & base_tipo & "-" & codigo_opciones & ".tdb"

            ' Only base type "H03" opens the solutions window; every other type opens the details
            ' window.
            If base_tipo = "H03" Then
                ' Optimizador de soluciones
                frmSupsAuto.Show()
            Else
                ' Optimizador de presupuestos
                frmDetailsAuto.Show()
            End If

        Catch ex As Exception
            AddLog("frmMain.mnuDALRODEX_ProbarPresupuesto_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuDALRODEX_ComprobarIntegridadPresupuesto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_ComprobarIntegridadPresupuesto.Click
        Try
            pmt.ComprobarIntegridadPresupuesto()
        Catch ex As Exception
            AddLog("frmMain.mnuDALRODEX_VerificarErrores_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuDALRODEX_GenerarURLs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_GenerarURLs.Click
        Call GenerarURLsArchivosAdjuntos()
    End Sub

    Private Sub mnuDALRODEX_GenerarAA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_GenerarAA.Click
        Call GenerarAA_BaseURLs()
    End Sub

    ''' <summary>
    ''' The recovered attachments need a destination, so the user is told to open the budget or base
    ''' first when frmGrid1 is not open.
    ''' </summary>
    Private Sub mnuDALRODEX_RecuperarAA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_RecuperarAA.Click
        If Not isOpen("frmGrid1") Then
            MessageBox.Show("Debe abrir el presupuesto/base destino", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
        End If

        Call RecuperarArchivosAdjuntosBase()
    End Sub

    ''' <summary>
    ''' Same precondition as attachment recovery: nothing happens without an open frmGrid1.
    ''' </summary>
    Private Sub mnuDALRODEX_RecuperarVinculos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_RecuperarVinculos.Click
        If Not isOpen("frmGrid1") Then
            MessageBox.Show("Debe abrir el presupuesto/base destino", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
        End If

        Call RecuperarVinculosBase()

    End Sub

    Private Sub mnuDALRODEX_RecuperarImportancia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_RecuperarImportancia.Click
        ' When db_pmt points at a real base (its path differs from the one in null_pmt), the base
        ' is opened for editing through its menu item before the recovery runs.
        If db_pmt.rutaOriginal <> null_pmt.rutaOriginal Then
            mnuBaseEditar.PerformClick()
        Else
        End If

        Call RecuperarImportanciaBase()
    End Sub

    Private Sub mnuDALRODEX_IndiceCTE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_IndiceCTE.Click
        Call CrearIndices_CTE()
    End Sub

    Private Sub mnuDALRODEX_IndicePliego_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_IndicePliego.Click
        Call CrearIndices_Pliego()
    End Sub

    Private Sub mnuDALRODEX_IndiceProyecto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_IndiceProyecto.Click
        Call CrearIndices_Proyecto()
    End Sub

    Private Sub mnuDALRODEX_IndiceNormativa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_IndiceNormativa.Click
        Call CrearIndices_Normativa()
    End Sub

    Private Sub mnuDALRODEX_IndiceInformes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_IndiceInformes.Click
        Call CrearIndices_Informes()
    End Sub

    Private Sub mnuDALRODEX_IndicePymes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_IndicePymes.Click
        Call CrearIndices_Pymes()
    End Sub

    Private Sub mnuDALRODEX_DirectorioEmpresas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_DirectorioEmpresas.Click
        Call CrearIndices_Directorio()
    End Sub

    Private Sub mnuDALRODEX_ListadoCTE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_ListadoCTE.Click
        ' The six documentation listings share one loader; each sets numero_listado to -1 and
        ' picks its set through codigo_listado (CTE, INF, NOR, PLG, DPR, PYM) before the call.
        numero_listado = -1
        codigo_listado = "CTE"
        Call CargarListado_Documentacion()
    End Sub

    Private Sub mnuDALRODEX_ListadoInformes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_ListadoInformes.Click
        numero_listado = -1
        codigo_listado = "INF"
        Call CargarListado_Documentacion()
    End Sub

    Private Sub mnuDALRODEX_ListadoNormativa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_ListadoNormativa.Click
        numero_listado = -1
        codigo_listado = "NOR"
        Call CargarListado_Documentacion()
    End Sub

    Private Sub mnuDALRODEX_ListadoPliego_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_ListadoPliego.Click
        numero_listado = -1
        codigo_listado = "PLG"
        Call CargarListado_Documentacion()
    End Sub

    Private Sub mnuDALRODEX_ListadoProyecto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_ListadoProyecto.Click
        numero_listado = -1
        codigo_listado = "DPR"
        Call CargarListado_Documentacion()
    End Sub

    Private Sub mnuDALRODEX_ListadoPymes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_ListadoPymes.Click
        numero_listado = -1
        codigo_listado = "PYM"
        Call CargarListado_Documentacion()
    End Sub

    ''' <summary>
    ''' With frmGrid1 open, the check only runs if the open file is a price base; a budget makes the
    ''' handler return without a message. With no grid open, the selected base is opened first when
    ''' db_pmt holds a path.
    ''' </summary>
    Private Sub mnuDALRODEX_ComprobarIntegridadBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_ComprobarIntegridadBase.Click
        If isOpen("frmGrid1") Then
            If Not pmt.esBasePrecios Then
                Exit Sub
            End If
        Else
            If db_pmt.rutaOriginal <> null_pmt.rutaOriginal Then
                mnuBaseEditar.PerformClick()
            Else
            End If
        End If

        ' Shown again while hidden, its Load does not run: the summary is read anew here.
        If isOpen("frmBaseCheck") Then frmBaseCheck.MostrarResumen()
        frmBaseCheck.Show()
    End Sub


    ''' <summary>
    ''' The four volume listings below need capitals selected in the grid. They set the listing
    ''' number, REAL type and chapter selection, reset the headers, date and starting page in
    ''' OtrosDatos, and turn off the logo in the stored user settings before loading the listing.
    ''' </summary>
    Private Sub mnuDALRODEX_TomoI_Auxiliares_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_TomoI_Auxiliares.Click
        With frmGrid1.FlexGrid
            If .Rows.Selected.Count = 0 Then
                MessageBox.Show("Para utilizar este listado seleccione los capítulos auxiliares a exportar", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
            End If
        End With

        ' Tomo I Auxiliares and Tomo I Descompuestos use the same number (-1) and the same
        ' settings, so the two items give the same listing.
        numero_listado = -1 ' Auxiliares/Descompuestos
        tipo_listado = "REAL"
        tipo_seleccion = "SELECCION_CAPITULOS"

        pmt.SetOtrosDatos("formato_compacto", "SI")
        pmt.SetOtrosDatos("con_textolargo", "SI")
        pmt.SetOtrosDatos("con_precios", "SI")
        pmt.SetOtrosDatos("con_lineas", "SI")
        pmt.SetOtrosDatos("cab1", "")
        pmt.SetOtrosDatos("cab2", "")
        pmt.SetOtrosDatos("fecha", "")
        pmt.SetOtrosDatos("pagina", "1")

        ' SaveSetting keeps con_logo0 in the per-user application settings (under the VB and VBA
        ' program settings in the registry), so "NO" also applies to later sessions.
        SaveSetting("NORNEDOR", "Variables", "con_logo0", "NO")

        CargarListado_Mediciones(False)
    End Sub

    Private Sub mnuDALRODEX_TomoI_Descompuestos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_TomoI_Descompuestos.Click
        With frmGrid1.FlexGrid
            If .Rows.Selected.Count = 0 Then
                MessageBox.Show("Para utilizar este listado seleccione los capítulos auxiliares a exportar", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
            End If
        End With

        numero_listado = -1 ' Auxiliares/Descompuestos
        tipo_listado = "REAL"
        tipo_seleccion = "SELECCION_CAPITULOS"

        pmt.SetOtrosDatos("formato_compacto", "SI")
        pmt.SetOtrosDatos("con_textolargo", "SI")
        pmt.SetOtrosDatos("con_precios", "SI")
        pmt.SetOtrosDatos("con_lineas", "SI")
        pmt.SetOtrosDatos("cab1", "")
        pmt.SetOtrosDatos("cab2", "")
        pmt.SetOtrosDatos("fecha", "")
        pmt.SetOtrosDatos("pagina", "1")

        SaveSetting("NORNEDOR", "Variables", "con_logo0", "NO")

        CargarListado_Mediciones(False)
    End Sub

    Private Sub mnuDALRODEX_TomoII_Unitarios_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_TomoII_Unitarios.Click
        With frmGrid1.FlexGrid
            If .Rows.Selected.Count = 0 Then
                MessageBox.Show("Para utilizar este listado seleccione los capítulos auxiliares a exportar", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
            End If
        End With

        ' -2 goes through the same measurements loader as -1, with the same compact format and
        ' options.
        numero_listado = -2 ' Unitarios
        tipo_listado = "REAL"
        tipo_seleccion = "SELECCION_CAPITULOS"

        pmt.SetOtrosDatos("formato_compacto", "SI")
        pmt.SetOtrosDatos("con_textolargo", "SI")
        pmt.SetOtrosDatos("con_precios", "SI")
        pmt.SetOtrosDatos("con_lineas", "SI")
        pmt.SetOtrosDatos("cab1", "")
        pmt.SetOtrosDatos("cab2", "")
        pmt.SetOtrosDatos("fecha", "")
        pmt.SetOtrosDatos("pagina", "1")

        SaveSetting("NORNEDOR", "Variables", "con_logo0", "NO")

        CargarListado_Mediciones(False)

    End Sub

    Private Sub mnuDALRODEX_TomoII_Auxiliares_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_TomoII_Auxiliares.Click
        With frmGrid1.FlexGrid
            If .Rows.Selected.Count = 0 Then
                MessageBox.Show("Para utilizar este listado seleccione los capítulos a exportar", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
            End If
        End With

        ' -3 and -4 use the decompositions loader instead. They leave formato_compacto as it is
        ' and clear con_logo8 rather than con_logo0.
        numero_listado = -3 ' Auxiliares
        tipo_listado = "REAL"
        tipo_seleccion = "SELECCION_CAPITULOS"

        pmt.SetOtrosDatos("con_textolargo", "SI")
        pmt.SetOtrosDatos("con_precios", "SI")
        pmt.SetOtrosDatos("con_lineas", "SI")
        pmt.SetOtrosDatos("cab1", "")
        pmt.SetOtrosDatos("cab2", "")
        pmt.SetOtrosDatos("fecha", "")
        pmt.SetOtrosDatos("pagina", "1")

        SaveSetting("NORNEDOR", "Variables", "con_logo8", "NO")

        CargarListado_Descompuestos()

    End Sub

    Private Sub mnuDALRODEX_TomoII_Descompuestos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_TomoII_Descompuestos.Click
        With frmGrid1.FlexGrid
            If .Rows.Selected.Count = 0 Then
                MessageBox.Show("Para utilizar este listado seleccione los capítulos a exportar", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
            End If
        End With

        numero_listado = -4 ' Descompuestos
        tipo_listado = "REAL"
        tipo_seleccion = "SELECCION_CAPITULOS"

        pmt.SetOtrosDatos("con_textolargo", "SI")
        pmt.SetOtrosDatos("con_precios", "SI")
        pmt.SetOtrosDatos("con_lineas", "SI")
        pmt.SetOtrosDatos("cab1", "")
        pmt.SetOtrosDatos("cab2", "")
        pmt.SetOtrosDatos("fecha", "")
        pmt.SetOtrosDatos("pagina", "1")

        SaveSetting("NORNEDOR", "Variables", "con_logo8", "NO")

        CargarListado_Descompuestos()
    End Sub

    Private Sub mnuDALRODEX_IndiceProductos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_IndiceProductos.Click
        Call CrearIndiceConceptos()
    End Sub

    Private Sub mnuDALRODEX_CrearMiniaturas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_CrearMiniaturas.Click
        ' Every image attached to the open budget or base that has no "name.thumb.jpg" beside it gets one.
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Walks every file under the attachments folder and its subfolders. The extension is
            ' lower-cased, so "Plano.PNG" counts as an image.
            For Each archivo As String In IO.Directory.GetFiles(RutaLocal(pmt.rutaAdjuntos), "*", IO.SearchOption.AllDirectories)
                Dim extension As String = IO.Path.GetExtension(archivo).ToLower
                ' A thumbnail is named after its image plus ".thumb.jpg", e.g. plano.png gets
                ' plano.png.thumb.jpg. Files that are themselves thumbnails, and images that
                ' already have one, are skipped, so running this again only fills the gaps.
                If (extension = ".jpg" Or extension = ".gif" Or extension = ".bmp" Or extension = ".png" Or extension = ".tif" Or extension = ".jpeg") _
                    And Not archivo.EndsWith(".thumb.jpg") And Not ExisteArchivo(archivo & ".thumb.jpg") Then CrearMiniatura(archivo)
                ' Keeps the window responsive while a large folder is processed.
                Application.DoEvents()
            Next
        Catch ex As Exception
            AddLog("frmMain.mnuDALRODEX_CrearMiniaturas_Click: " & ex.Message)
        End Try
        ' Placed after the Try so the cursor is restored even when listing or thumbnail creation
        ' fails.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuDALRODEX_CatalogarDirectorio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_CatalogarDirectorio.Click
        ' The flag tells the catalog routine whether it may skip asking about the repository: True
        ' when a grid is already open.
        If isOpen("frmGrid1") Then
            ' no preguntar sobre el depósito
            Call CatalogarDirectorioImagenes(True)
        Else
            ' es posible que quiera elegir el depósito
            Call CatalogarDirectorioImagenes(False)
        End If
    End Sub

    Private Sub mnuDALRODEX_SincronizarDirectorio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_SincronizarDirectorio.Click
        If isOpen("frmGrid1") Then
            Call SincronizarDirectorioImagenes()
        Else
            MessageBox.Show("Abra primero el catálogo a sincronizar", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub btConceptos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConceptos.Click
        mnuViewSpecial.PerformClick()

        btConceptos.Visible = False
    End Sub

    ''' <summary>
    ''' Brings back the hidden check window and turns off the rest of the interface while it is in
    ''' use.
    ''' </summary>
    Private Sub btVerPruebas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVerPruebas.Click
        frmBaseCheck.Visible = True

        DesactivarEntorno()
        btVerPruebas.Visible = False
    End Sub

    Private Sub mnuEditNextCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditNextCode.Click
        Try
            ' Next-code and move-to only act on the grid window; any other active child, or none,
            ' is ignored.
            If (Me.ActiveMdiChild Is Nothing) Then
                Exit Sub
            Else
            End If

            If Me.ActiveMdiChild.Name = "frmGrid1" Then
                frmGrid1.SiguienteCodigo()
            Else
                ' no se ha encontrado ninguna forma donde insertar renglones o columnas o mover el focus
            End If
        Catch ex As Exception
            AddLog("frmMain.mnuEditNextCode_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuEditMoveTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditMoveTo.Click
        Try
            If (Me.ActiveMdiChild Is Nothing) Then
                Exit Sub
            Else
            End If

            If Me.ActiveMdiChild.Name = "frmGrid1" Then
                frmMoveTo.Show()
            Else
                ' no se ha encontrado ninguna forma donde insertar renglones o columnas o mover el focus
            End If
        Catch ex As Exception
            AddLog("frmMain.mnuEditNextCode_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub bgwLibrerias_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwLibrerias.DoWork
        frmLoad.Show()
    End Sub

    Private Sub mnuDALRODEX_VerPartidas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_VerPartidas.Click
        CargarListado_PartidasAuto()
    End Sub

    Private Sub mnuDALRODEX_GeneracionWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_GeneracionWeb.Click
        ' Web generation is offered only when some child window is active.
        If Me.ActiveMdiChild Is Nothing Then
        Else
            frmWeb.Show()
        End If
    End Sub

    Private Sub tbBusqueda_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbBusqueda.LostFocus
        tbBusqueda.BackColor = Color.White
    End Sub

    Private Sub mnuToolsDeleteCant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsDeleteCant.Click
        frmDeleteCant.Show()
    End Sub

    Private Sub mnuToolsTransform_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsTransform.Click
        frmTransform.Show()
    End Sub

    Private Sub tsbImprimir_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbImprimir.Click
        mnuFilePrint.PerformClick()
    End Sub

    Private Sub btCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCerrar.Click
        mnuFileClose.PerformClick()
    End Sub

    ''' <summary>
    ''' The long-text and notes windows are closed first, then the attachments panel is toggled. Its
    ''' state is kept in OtrosDatos as showAA ("SI"/"NO", "NO" when missing).
    ''' </summary>
    Private Sub mnuViewArchivosAdjuntos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewArchivosAdjuntos.Click
        If isOpen("frmLongText") Then
            frmLongText.Close()
        Else
        End If
        If isOpen("frmNotes") Then
            frmNotes.Close()
        Else
        End If

        If pmt.GetOtrosDatos("showAA", "NO") = "SI" Then
            pmt.UpdateOtrosDatos("showAA", "NO")
            mnuViewArchivosAdjuntos.Checked = False
        Else
            mnuViewArchivosAdjuntos.Checked = True

            ' On working areas 1024 pixels wide or less, showing attachments also turns off the
            ' type columns, both the menu check and the stored con_columnas_tipo. Hiding
            ' attachments does not turn them back on.
            With My.Computer.Screen.WorkingArea
                If .Width <= 1024 Then
                    If mnuViewColsTipo.Checked Then
                        mnuViewColsTipo.Checked = False
                        pmt.UpdateOtrosDatos("con_columnas_tipo", "NO")
                        con_columnas_tipo = False
                    Else
                    End If
                Else
                End If
            End With

            pmt.UpdateOtrosDatos("showAA", "SI")
        End If

        ' The windows are laid out again for the new panel state, then the grid view is refreshed
        ' at its current row and column.
        ColocarGrids()

        frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' One-shot: the timer is stopped and isClosing is set before Close, so code run while
        ' closing can see that the close came from here.
        Timer1.Enabled = False
        isClosing = True
        Me.Close()
    End Sub

    Private Sub mnuDALRODEX_OperacionesEspeciales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_OperacionesEspeciales.Click
        Call Generar_Base_Completa()
    End Sub

    ''' <summary>
    ''' Restores the window from the tray icon, stops Timer2 and turns the interface back on.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        NotifyIcon1.Visible = False
        Timer2.Enabled = False
        Me.Visible = True

        ActivarEntorno()
    End Sub

    Private Sub mnuDALRODEX_MoverIzq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_MoverIzq.Click
        Dim inAltoDisponible As Integer, inAnchoDisponible As Integer

        ' The available area is measured by maximizing briefly and taking 20 pixels off each side.
        ' The window then takes the left half: a maximized width of 1940 leaves 1920, giving a
        ' width of 960 at Left 0.
        Me.WindowState = FormWindowState.Maximized
        inAltoDisponible = Me.Height - 20 ' no controlable
        inAnchoDisponible = Me.Width - 20 ' no controlable
        Me.WindowState = FormWindowState.Normal

        Me.Left = 0
        Me.Top = 0
        Me.Width = CInt(inAnchoDisponible / 2)
        Me.Height = inAltoDisponible
    End Sub

    Private Sub mnuDALRODEX_MoverDer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_MoverDer.Click
        Dim inAltoDisponible As Integer, inAnchoDisponible As Integer

        Me.WindowState = FormWindowState.Maximized
        inAltoDisponible = Me.Height - 20 ' no controlable
        inAnchoDisponible = Me.Width - 20 ' no controlable
        Me.WindowState = FormWindowState.Normal

        ' Mirror of the left move: with 1920 available the window starts at 961 and is 960 wide.
        ' CInt rounds halves to even, so 1921 available gives 960, not 961.
        Me.Left = CInt(inAnchoDisponible / 2) + 1
        Me.Top = 0
        Me.Width = CInt(inAnchoDisponible / 2)
        Me.Height = inAltoDisponible
    End Sub

    Private Sub tsbGuardar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGuardar.Click
        mnuFileSave.PerformClick()
    End Sub

    ''' <summary>
    ''' Editing happens on a working copy (rutaPresupuesto); saving copies it over the original
    ''' file. Equal paths mean no working copy exists, so nothing is done.
    ''' </summary>
    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click

        If pmt.rutaPresupuesto <> pmt.rutaOriginal Then
            pmt.UpdateDataSet("PMT")

            If Not pmt.esBasePrecios Then
                ' Rows whose ids are negative are removed before the copy so they never reach the
                ' saved file. Budgets lose measurement and certification lines and decompositions
                ' where both ids are negative; price bases only lose negative attachment rows.
                pmt.Ejecutar("DELETE * FROM LineasMedicion WHERE [partida]<0")
                pmt.Ejecutar("DELETE * FROM LineasCertificacion WHERE [partida]<0")
                pmt.Ejecutar("DELETE * FROM Descomposiciones WHERE [padre]<0 AND [hijo]<0")
            Else
            End If

            pmt.Ejecutar("DELETE * FROM Adjuntos WHERE [id_concepto]<0")

            Me.Cursor = Cursors.WaitCursor

            ' The copy overwrites the original. If it throws, the save button and
            ' presupuesto_modificado are left unchanged.
            My.Computer.FileSystem.CopyFile(pmt.rutaPresupuesto, pmt.rutaOriginal, True)

            ' variables globales
            tsbGuardar.Enabled = False
            presupuesto_modificado = False

            Thread.Sleep(500)
            Me.Cursor = Cursors.Default
        Else
            ' Si 'rutaPresupuesto' es igual a 'rutaOriginal' entonces no se han
            ' cargado aún los datos en 'dataset'.
        End If
    End Sub

    Private Sub mnuDALRODEX_RevisarCondiciones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_RevisarCondiciones.Click
        pmt.ComprobarCondicionesFormulas()
    End Sub

    ''' <summary>
    ''' Toggles attachments through the menu item, then lays out the windows again, reloads the
    ''' attachments panel with an empty argument and recalculates the grid column widths.
    ''' </summary>
    Private Sub btShowHideAdds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btShowHideAdds.Click
        mnuViewArchivosAdjuntos.PerformClick()

        ColocarGrids()

        frmAA.ActualizarAdjuntos("")

        frmGrid1.ConfigurarAnchoColumnas()
    End Sub

    Private Sub mnuDALRODEX_CorregirPosicionesAA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_CorregirPosicionesAA.Click
        Call CorregirPosicionesAdjuntos()
    End Sub

    ''' <summary>
    ''' The same handler serves both the menu item and the file menu entry, and logs any failure.
    ''' </summary>
    Private Sub mnuDALRODEX_DescargarAA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDALRODEX_DescargarAA.Click, mnuFileGenerarADs.Click
        Try
            pmt.GenerarAA()
        Catch ex As Exception
            AddLog("frmMain.mnuDALRODEX_DescargarAA_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuToolsCambiarBasePrecios_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuToolsCambiarBasePrecios.DropDownItemClicked
        Try
            ' The fixed entry does not change the base here; it starts Timer3, which calls
            ' CambiarBaseFuente("") on its next tick, after this click event has returned. Any
            ' other entry names a file Bases\<entry text>.pm7 under the program folder.
            If e.ClickedItem.Text = "(seleccionar nueva base)" Then
                ' Esto lo que hace es que se seleccione la base de datos
                Timer3.Enabled = True
            Else
                CambiarBaseFuente(My.Application.Info.DirectoryPath & "\Bases\" & e.ClickedItem.Text & ".pm7")
            End If
        Catch ex As Exception
            AddLog("frmMain.mnuToolsCambiarBasePrecios_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        ' Stopped first so the base change runs once per request.
        Timer3.Enabled = False

        CambiarBaseFuente("")
    End Sub

    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        Dim strResultado As String

        ' Beta, student and developer builds skip the access check entirely.
        If version_beta Or version_estudiantes Or version_desarrolladores Then
            ' no hay control ninguno
        Else
            strResultado = GetAcceso()

            ' avisos counts consecutive warnings and is checked before this tick's result is used.
            ' Three ticks with QUOTE_EXC or EXEC_SIM raise it to 3, and the fourth tick ends the
            ' program whatever GetAcceso returned.
            If avisos = 3 Then
                End
            Else
            End If

            ' Once a limit is reported, the check repeats every minute (60000 ms) and the user is
            ' warned to save. Any other result sets avisos back to 0, so a single good check
            ' cancels the countdown.
            If strResultado = "QUOTE_EXC" Then
                Timer4.Interval = 60000
                avisos = avisos + 1
                MessageBox.Show("Ha excedido el número de instalaciones permitidas." & vbCrLf & "Guarde los cambios (el programa se cerrará en unos minutos)." & vbCrLf & "Consulte con nuestro servicio técnico (900000000)")
            ElseIf strResultado = "EXEC_SIM" Then
                Timer4.Interval = 60000
                avisos = avisos + 1
                MessageBox.Show("Ha excedido el número de ejecuciones simultáneas permitidas." & vbCrLf & "Guarde los cambios (el programa se cerrará en unos minutos)." & vbCrLf & "Consulte con nuestro servicio técnico (900000000)")
            Else
                avisos = 0
            End If
        End If
    End Sub

End Class
