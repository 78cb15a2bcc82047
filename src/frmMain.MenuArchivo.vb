' Runs the main MDI window's startup, layout and shutdown, and handles the File and Edit menu
' commands. Load resets shared flags, reads the price base, recent files and registry view
' settings, deletes stale temp files and fills the price-base menu. It clears isOpening last,
' which lets Resize start laying out grids. Most File handlers act on the open budget grid
' (frmGrid1), or, when one is already open, start another instance of the executable with a
' command-line switch instead of replacing it. Edit commands pick the target grid form by the
' active MDI child's name, and closing is coordinated through isClosing, frmGrid1 and Timer1.
Imports ADODB
Imports System.IO
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Parks the progress bar far below the visible area. Resize treats a visible progress
            ' bar as a reason to hide the status bar.
            ProgressBar1.Top = 3000
            Me.WindowState = FormWindowState.Maximized

            ' The search box and its toolbar sit 160 pixels from the right edge. Resize repeats
            ' the same offsets so they follow the window width.
            tbBusqueda.Left = Me.Width - 160
            tsBusqueda.Left = Me.Width - 160
            tbBusqueda.Top = 24

            panelAA.Left = Me.Width - 42
            panelAA.Top = 21
            ' Brought to front so these controls are not hidden beneath other controls at the same
            ' positions.
            tsBusqueda.BringToFront() : tbBusqueda.BringToFront() : panelAA.BringToFront()

            ' The search controls start disabled; assigning 0 converts to False.
            btShowHideAdds.Enabled = 0
            tbBusqueda.Enabled = 0
            tsbBuscar.Enabled = 0

            ' DoEvents lets pending paint messages run, so the layout changes show before the
            ' slower loading steps below.
            My.Application.DoEvents()
            txtInfo.Text = ""
            txtInfo.Visible = 1

            ' Shared session flags are reset to their idle values before any budget is loaded; the
            ' listing type starts as REAL.
            arbol_precios_cargado = 0
            pegado_especial = 0
            numero_listado = 0

            grabar_deshacer = 0
            generando_automatico = 0
            tipo_listado = "REAL"

            '/ Base Tarifa
            LeerBaseFuente()
            '/ Tablas
            InicializarMenusBotones()
            '/ Archivos recientes
            LeerArchivosRecientes()

            '/ borrar informes de temp
            Dim path As String = My.Application.Info.DirectoryPath + "\Temp\listados"
            ' Deletes every report in Temp\listados except those whose name starts with informe_
            ' followed by the current time with slashes, colons and spaces removed. Because that
            ' stamp includes seconds, only reports stamped in the same second survive. GetFiles
            ' throws if the folder is missing, which jumps to the catch and skips the rest of
            ' Load.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchTopLevelOnly)
                Dim myFile As String = foundFile
                Dim name As String = My.Computer.FileSystem.GetFileInfo(myFile).Name
                If (Not (name.StartsWith("informe_" & Now.ToString.Replace("/", "").Replace(":", "").Replace(" ", "")))) Then
                    EliminarArchivo(myFile)
                End If
            Next

            '/ borrar logos de temp
            Dim path2 As String = My.Application.Info.DirectoryPath + "\Temp\logos"
            ' Logos follow the same rule, using the imagen_logo_ prefix and the current time
            ' stamp.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(path2, FileIO.SearchOption.SearchTopLevelOnly)
                Dim myFile As String = foundFile
                Dim name As String = My.Computer.FileSystem.GetFileInfo(myFile).Name
                If (Not (name.StartsWith("imagen_logo_" & Now.ToString.Replace("/", "").Replace(":", "").Replace(" ", "")))) Then
                    EliminarArchivo(myFile)
                End If
            Next
            ' There are three display states. A title containing VER_PELVORO uses tsbBase. The
            ' title "[]" means no price base and shows an empty tsbBase. Any other title uses
            ' tsbBase2 and hides tsbBase.
            If (db_pmt.titulo.Contains(VER_PELVORO)) Then
                tsbBase2.Visible = False
                tsbBase.Text = db_pmt.titulo
                tsbBase.ToolTipText = "Visualizar la base " + tsbBase.Text
            Else
                If (db_pmt.titulo = "[]") Then
                    tsbBase2.Visible = False
                    tsbBase.Visible = True
                    tsbBase.Text = ""
                    tsbBase.ToolTipText = "Base de precios Ø"
                Else
                    tsbBase.Visible = 0
                    tsbBase2.Visible = True
                    tsbBase2.Text = db_pmt.titulo
                    tsbBase2.ToolTipText = "Visualizar la base " + tsbBase2.Text
                End If
            End If
            ' The base menu entry always shows the title, whichever toolbar button was chosen
            ' above.
            mnuBase3.Text = db_pmt.titulo
            Me.Text = version_parcial + " (PELVORO MEDICIONES TIPO)"

            ' The bottom-right buttons sit 70 pixels above the bottom edge and 30 pixels apart.
            ' Unlike the search controls, Resize does not move them.
            btConceptos.Top = Me.Height - 70
            btConceptos.Left = Me.Width - 150
            btVerPruebas.Top = Me.Height - 70
            btVerPruebas.Left = Me.Width - 120
            ' The NTCI listing menu is made visible only when the version string contains NTCI; it
            ' is never hidden here.
            If (VER_NORNEDOR.Contains("NTCI")) Then
                mnuListadoNTCI.Visible = True
            End If
            ' Registry values are stored as SI/NO strings. Missing grid-view keys default to SI
            ' (checked), and the empty-rows key defaults to NO (unchecked).
            mnuViewRejilla2.Checked = GetSetting("NORNEDOR", "Settings", "VerRejilla2", "SI") = "SI"
            mnuViewRejillaM.Checked = GetSetting("NORNEDOR", "Settings", "VerRejillaM", "SI") = "SI"
            mnuViewRejillaC.Checked = GetSetting("NORNEDOR", "Settings", "VerRejillaC", "SI") = "SI"
            mnuViewFilasVacias.Checked = GetSetting("NORNEDOR", "CfgUser", "confRellenarVacios", "NO") = "SI"

            'Leer Lista de Librerías
            bgwLibrerias.RunWorkerAsync()


            ' hacer un backup de la base de precios
            If (realizar_backup_base) Then
                ' The price base is backed up before the window is shown, and only when
                ' realizar_backup_base is set.
                BackupArchivo(db_pmt.titulo, db_pmt.rutaOriginal, False, True)
            End If

            ' Show runs here, before the base menu is filled and before the dialogs below, so
            ' those messages appear over a visible main window.
            Me.Show()

            '//cargar bases de datos
            Dim ruta_bases As String = My.Application.Info.DirectoryPath + "\Bases\"
            ' Each .pm7 file in Bases becomes a change-base menu entry named without the
            ' extension, so obra.pm7 becomes obra. The selection item is added after the loop, so
            ' it always ends the list.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(ruta_bases, FileIO.SearchOption.SearchTopLevelOnly)
                Dim name As String = My.Computer.FileSystem.GetFileInfo(foundFile).Name
                If name.EndsWith(".pm7") Then
                    mnuToolsCambiarBasePrecios.DropDownItems.Add(name.Replace(".pm7", ""))
                End If
            Next
            mnuToolsCambiarBasePrecios.DropDownItems.Add("(seleccionar nueva base)")
            ' This notice about the two save modes appears only when primera_ejecucion_2014 is
            ' set.
            If (primera_ejecucion_2014) Then
                MessageBox.Show("NORNEDOR incluye ahora dos maneras de guardar el presupuesto:" + vbCrLf + vbCrLf + _
                               "  - forma original (se guarda según se va modificando) " + vbCrLf + _
                               "  - forma nueva (se guarda a petición del usuario, botón Guardar)" + vbCrLf + vbCrLf + _
                               "  (la configuración actual es la indicada en la ""forma original"")" + vbCrLf + vbCrLf + _
                               "Para cambiarlo vaya a: Archivo » Configuración general » Varios" + vbCrLf + vbCrLf + vbCrLf + _
                               "NUEVO PRESUPUESTO AUTOMÁTICO: Reforma de vivienda (piso)" + vbCrLf + vbCrLf + _
                               "  · Usted dispone desde este momento de un completo presupuesto automático para reforma de una vivienda (piso), parcial o total." + vbCrLf + vbCrLf + vbCrLf + _
                               "Consulte el resto de novedades en nuestra web (www.presupuestos.example)", _
                               "Información NORNEDOR 2017", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            resolucion_inferior = False
            ' On screens narrower than 1024 pixels, frmResolution is shown unless the user turned
            ' that check off. In that case resolucion_inferior records the small screen instead.
            If (Screen.PrimaryScreen.Bounds.Width < 1024) Then
                If (GetSetting("NORNEDOR", "CfgUser", "chkResolution", "yes") = "yes") Then
                    frmResolution.Show()
                Else
                    resolucion_inferior = True
                End If
            End If

            ' Cleared last so Resize begins calling ColocarGrids. An exception above jumps past
            ' this and leaves isOpening set.
            isOpening = False
            Me.AllowDrop = True

        Catch ex As Exception
            AddLog("frmMain.Load: " + ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' A disabled grid always blocks closing and resets isClosing. An enabled grid lets the close
    ''' go ahead while isClosing is False; when it is True, the main close is cancelled and the grid
    ''' is closed instead. With no grid, a close while isClosing is False is cancelled and handed to
    ''' Timer1, and a close while it is True proceeds.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If (isOpen("frmGrid1")) Then
                If (Not (frmGrid1.Enabled)) Then
                    isClosing = False
                    e.Cancel = True
                    Exit Sub
                ElseIf (Not (isClosing)) Then
                    Exit Sub
                End If

                ' The main window's close is cancelled here, and frmGrid1.Close runs the grid's
                ' own closing handlers.
                e.Cancel = True
                frmGrid1.Close()
            Else
                If (Not (isClosing)) Then
                    e.Cancel = True
                    ' The close is deferred: cancelled now, with Timer1 enabled.
                    Timer1.Enabled = True
                End If
            End If
        Catch ex As Exception
            AddLog("frmMain.FormClosing: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies the right-edge offsets used in Load, so the search box, panelAA and panelCerrar
    ''' stay pinned as the width changes.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        tbBusqueda.Left = Me.Width - 160
        tsBusqueda.Left = Me.Width - 160
        tbBusqueda.Top = 24

        panelCerrar.Top = -2
        panelCerrar.Left = Me.Width - 42

        panelAA.Left = Me.Width - 42
        panelAA.Top = 21

        ' Grid layout is skipped until Load has finished and cleared isOpening.
        If (Not (isOpening)) Then
            ColocarGrids()
        End If
        ' While the progress bar is visible or the report viewer is open, the status bar is
        ' hidden. The viewer is pinned top-left at the grid's width and at the main window height
        ' minus 95 pixels.
        If (ProgressBar1.Visible) Or (isOpen("frmReportViewer")) Then
            ssBarraEstado.Visible = 0
            If (isOpen("frmReportViewer")) Then
                frmReportViewer.WindowState = FormWindowState.Normal
                frmReportViewer.Left = 0
                frmReportViewer.Top = 0
                frmReportViewer.Width = frmGrid1.Width
                frmReportViewer.Height = Me.Bounds.Height - 95
            End If
        End If

    End Sub

    ''' <summary>
    ''' Both database handles are closed before temp cleanup. The inner Try swallows deletion
    ''' errors, such as a report still in use, so CloseAcceso and End still run.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Cursor = Cursors.WaitCursor

            db_pmt.Cerrar()
            xp_pmt.Cerrar()

            'BORRAR INFORMES DE TEMP
            Try

                Dim path As String = My.Application.Info.DirectoryPath + "\Temp\listados\"
                For Each foundFile As String In My.Computer.FileSystem.GetFiles(path)
                    Dim name As String = My.Computer.FileSystem.GetFileInfo(foundFile).Name
                    ' Unlike Load, this deletes every informe_ file, whatever its time stamp.
                    If (name.StartsWith("informe_")) Then
                        My.Computer.FileSystem.DeleteFile(foundFile)
                    End If
                Next
            Catch ex As Exception

            End Try
            ' End follows on both the normal and the error path, terminating the process at once.
            CloseAcceso()
            End
        Catch ex As Exception
            AddLog("frmMain.FormClosed: " + ex.Message)
            End
        End Try

    End Sub

    ''' <summary>
    ''' One-shot timer: it closes the help window and disables itself.
    ''' </summary>
    Private Sub timerInfo_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerInfo.Tick
        frmAyuda.Close()
        timerInfo.Enabled = False
    End Sub

    ''' <summary>
    ''' Hides the info panel and returns keyboard focus to the active grid's FlexGrid. Any other
    ''' active child, or none, gets no focus change.
    ''' </summary>
    Private Sub btCerrarInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCerrarInfo.Click

        Dim frm As Form = Me.ActiveMdiChild
        panelInfo.Visible = False
        If (frm Is Nothing) Then
            Exit Sub
        End If

        Select Case frm.Name
            Case "frmGrid1"
                frmGrid1.FlexGrid.Focus()
            Case "frmGrid2"
                frmGrid2.FlexGrid.Focus()
            Case "frmGridM"
                frmGridM.FlexGrid.Focus()

            Case "frmGridC"
                frmGridC.FlexGrid.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Developer builds, or any case with a budget open, start another minimized instance with /s;
    ''' otherwise the automatic-budget form opens in this window.
    ''' </summary>
    Public Sub mnuFileAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileAuto.Click
        If (version_desarrolladores = True Or isOpen("frmGrid1")) Then
            Shell(Application.ExecutablePath + " /s", AppWinStyle.MinimizedFocus)
        Else
            frmInitAuto.Show()
        End If
    End Sub


    Private Sub mnuFileConfigPresupuesto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileConfigPresupuesto.Click
        frmConfigPMT.Show()
    End Sub

    Public Sub mnuFileConfigGeneral_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileConfigGeneral.Click
        frmConfigGral.Show()
    End Sub

    ''' <summary>
    ''' Closes the current budget, lets the user pick an Excel budget, opens it in Excel and then
    ''' shows the chapter-mapping form; errors are only logged.
    ''' </summary>
    Public Sub mnuFileImportarExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileImportarExcel.Click
        Try
            If (isOpen("frmGrid1")) Then
                frmGrid1.Close()
            End If

            ' If the grid is still open after Close was requested, the import stops here.
            If (isOpen("frmGrid1")) Then
                Exit Sub
            End If

            With ofdAbrir
                .Title = "Seleccione el presupuesto a importar"
                .Filter = "Presupuestos en formato Excel (*.xls,*.xlsx)|*.xls;*.xlsx"

                ' The dialog starts in the last used folder only when confUltimoDir is SI;
                ' otherwise it starts in the Presupuestos folder under the application directory.
                If (GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI") Then
                    .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
                Else
                    .InitialDirectory = My.Application.Info.DirectoryPath + "\Presupuestos\"
                End If

                .FileName = ""
                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                If (.FileName = "") Then
                    Exit Sub
                End If

                ' A name typed into the dialog may not exist, so this is checked before anything
                ' is opened.
                If (Not (ExisteArchivo(.FileName))) Then
                    MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' The chosen file's folder is saved as ultimoDir for the next dialog, whether or
                ' not confUltimoDir is on.
                Dim path As String = (New FileInfo(.FileName)).DirectoryName
                SaveSetting("NORNEDOR", "CfgUser", "ultimoDir", path)


                ' The path is stored in ruta_excel before the workbook is opened and
                ' frmExcel_Capitulos is shown.
                ruta_excel = .FileName
            End With
            MessageBox.Show("A continuación se abrirá el presupuesto en Excel, vuelva a NORNEDOR" + vbCrLf + "para rellenar las posiciones que se le piden sobre dicho presupuesto.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The workbook opens before the mapping form, matching the message telling the user to
            ' return once Excel shows the budget.
            EjecutarArchivo(ruta_excel)
            frmExcel_Capitulos.Show()
        Catch ex As Exception
            AddLog("frmMain.mnuFileImportarExcel_Click: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' With a budget open, developer builds only warn, and other builds start another instance with
    ''' their own argument. NuevoPresupuestoClasico runs in this window only when no budget is open.
    ''' </summary>
    Public Sub mnuFileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click

        If (isOpen("frmGrid1")) Then
            If (version_desarrolladores) Then
                MessageBox.Show("Debe cerrar primero el presupuesto actual.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf (version_super_usuario) Then
                Shell(Application.ExecutablePath + " ""<superuser-argument>""", AppWinStyle.MinimizedFocus)
            Else
                Shell(Application.ExecutablePath + " /m", AppWinStyle.MinimizedFocus)
            End If
            Exit Sub
        End If

        NuevoPresupuestoClasico()
    End Sub


    ''' <summary>
    ''' Follows the same branching as New, but minimizes this window before starting the other
    ''' instance.
    ''' </summary>
    Public Sub mnuFileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        If (isOpen("frmGrid1")) Then
            If (version_desarrolladores) Then
                MessageBox.Show("Debe cerrar primero el presupuesto actual.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf (version_super_usuario) Then
                Me.WindowState = FormWindowState.Minimized
                Shell(Application.ExecutablePath + " ""<superuser-argument>""", AppWinStyle.MinimizedFocus)
            Else
                Me.WindowState = FormWindowState.Minimized
                Shell(Application.ExecutablePath + " /a", AppWinStyle.MinimizedFocus)
            End If
            Exit Sub
        End If

        Try
            ' Errors from opening are logged and reported with a generic message.
            AbrirPresupuesto("")
        Catch ex As Exception
            AddLog("frmMain.mnuFileOpen_Click: " + ex.Message)
            MessageBox.Show("Error abriendo el proyecto. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub mnuFilePrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        frmReports.Show()
    End Sub


    Public Sub mnuFileClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileClose.Click
        If (isOpen("frmGrid1")) Then
            frmGrid1.Close()
        End If
    End Sub

    ''' <summary>
    ''' Counts concepts with a non-empty code to tell whether the open budget has content. If it
    ''' does, the user either merges the import into it, with agregando_bc3 True during the import,
    ''' or gets a new instance started with /b. An empty open budget, or no budget, imports
    ''' directly.
    ''' </summary>
    Public Sub mnuFileImportarBC3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileImportarBC3.Click
        If (isOpen("frmGrid1")) Then
            Dim query As String = "SELECT COUNT(*) AS total FROM Conceptos WHERE LEN(codigo)>0"
            Dim cmd As New OleDb.OleDbCommand(query, pmt.cnn)
            ' ExecuteScalar returns an Object, which is converted implicitly to Integer.
            Dim c As Integer = cmd.ExecuteScalar
            If (c > 0) Then
                If (MessageBox.Show("¿Desea añadir el presupuesto a importar al presupuesto actual?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No) Then
                    Shell(Application.ExecutablePath + " /b", AppWinStyle.MinimizedFocus)
                    Exit Sub
                End If
                agregando_bc3 = True
                ImportarPresupuestoBC3("")
                agregando_bc3 = False
            Else
                ImportarPresupuestoBC3("")
            End If
        Else
            ImportarPresupuestoBC3("")
        End If
    End Sub

    ''' <summary>
    ''' Goes through FormClosing, so the same grid and isClosing rules apply.
    ''' </summary>
    Public Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub mnuFileRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileRename.Click
        frmRename.Show()
    End Sub

    Public Sub mnuFileSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        GuardarPresupuestoComo()
    End Sub


    ''' <summary>
    ''' REAL and TIPO select which measurement set GenerarBC3 exports.
    ''' </summary>
    Public Sub mnuFileExpMedReal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExpMedReal.Click
        GenerarBC3("REAL")
    End Sub

    Public Sub mnuFileExpMedTipo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExpMedTipo.Click
        GenerarBC3("TIPO")
    End Sub

    ''' <summary>
    ''' For a price base, the certification export falls back to the REAL export.
    ''' </summary>
    Public Sub mnuFileExpCert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExpCert.Click
        If (pmt.esBasePrecios) Then
            GenerarBC3("REAL")
        Else
            GenerarBC3("CERT")
        End If
    End Sub

    ''' <summary>
    ''' Each recent-file item passes its fixed slot index, 0 to 9, to AbrirArchivoReciente.
    ''' </summary>
    Public Sub mnuFileRecent0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent0.Click
        AbrirArchivoReciente(0)
    End Sub

    Public Sub mnuFileRecent1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent1.Click
        AbrirArchivoReciente(1)
    End Sub

    Public Sub mnuFileRecent2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent2.Click
        AbrirArchivoReciente(2)
    End Sub

    Public Sub mnuFileRecent3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent3.Click
        AbrirArchivoReciente(3)
    End Sub

    Public Sub mnuFileRecent4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent4.Click
        AbrirArchivoReciente(4)
    End Sub

    Public Sub mnuFileRecent5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent5.Click
        AbrirArchivoReciente(5)
    End Sub

    Public Sub mnuFileRecent6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent6.Click
        AbrirArchivoReciente(6)
    End Sub

    Public Sub mnuFileRecent7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent7.Click
        AbrirArchivoReciente(7)
    End Sub

    Public Sub mnuFileRecent8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent8.Click
        AbrirArchivoReciente(8)
    End Sub

    Public Sub mnuFileRecent9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileRecent9.Click
        AbrirArchivoReciente(9)
    End Sub


    ''' <summary>
    ''' insertandoF8 is True only while the active grid's InsertarRegistro runs, and Finally clears
    ''' it even if the insert throws. Active children not named in the Select are ignored.
    ''' </summary>
    Public Sub mnuEditInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditInsert.Click

        'VERIFICAR QUE EXISTE ALGUN PRESUPUESTO ABIERTO
        Try
            If (ActiveMdiChild Is Nothing) Then
                Exit Sub
            End If

            insertandoF8 = True
            Select Case ActiveMdiChild.Name
                Case "frmGrid1"
                    frmGrid1.InsertarRegistro()
                Case "frmGrid2"
                    frmGrid2.InsertarRegistro()
                Case "frmGridM"
                    frmGridM.InsertarRegistro()
                Case "frmGridC"
                    frmGridC.InsertarRegistro()
            End Select
        Catch ex As Exception
            AddLog("frmMain.mnuEditInsert_Click: " + ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        Finally
            insertandoF8 = False
        End Try
    End Sub


    ''' <summary>
    ''' With no active search and an empty box, the first click only focuses the box. Otherwise the
    ''' search becomes active, the base viewer and the M and C grids close, frmSearch is shown and
    ''' laid out, and any typed text is copied and searched at once.
    ''' </summary>
    Public Sub mnuEditSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditSearch.Click
        If (Not (busqueda_activada)) And (tbBusqueda.Text = "") Then
            tbBusqueda.Focus()
            Exit Sub
        End If

        busqueda_activada = True
        If (isOpen("frmViewBase")) Then
            frmViewBase.Close()
        End If

        If (isOpen("frmGridM")) Then
            frmGridM.Close()
        End If
        If (isOpen("frmGridC")) Then
            frmGridC.Close()
        End If
        frmSearch.Show()
        ColocarGrids()
        If (tbBusqueda.Text <> "") Then
            frmSearch.tbBusqueda.Text = tbBusqueda.Text
            frmSearch.BuscarTexto()
        End If
        frmSearch.tvBusqueda.ExpandAll()
        ' Send queues the Home key without waiting, so it is handled after the Focus calls below
        ' and lands on the tree view, moving to its first node.
        SendKeys.Send("{Home}")
        frmSearch.Focus()
        frmSearch.tvBusqueda.Focus()
    End Sub

    Private Sub mnuEditReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditReplace.Click
        frmReplace.Show()
    End Sub


    '/ GoTo
    Public Sub mnuEditGoToInicio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditGoToInicio.Click
        Try
            GoTo_Inicio()
        Catch ex As Exception
            AddLog("frmMain.mnuEditGoToInicio_Click: " + ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to the code item, so both entries share one handler path.
    ''' </summary>
    Private Sub mnuEditGoTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditGoTo.Click
        mnuEditGoToCodigo.PerformClick()
    End Sub

    Public Sub mnuEditGoToCodigo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditGoToCodigo.Click
        If (isOpen("frmGrid1")) Then
            frmGoTo.Show()
        End If
    End Sub

    ''' <summary>
    ''' Like the code item, this opens frmGoTo only when a budget is open.
    ''' </summary>
    Private Sub mnuEditGoToHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditGoToHistory.Click
        If (isOpen("frmGrid1")) Then
            frmGoTo.Show()
        End If
    End Sub

    ''' <summary>
    ''' The clicked history entry's text is used as the concept code. After jumping to it, the grid
    ''' descends one level; any failure shows a generic message.
    ''' </summary>
    Private Sub mnuEditGoToHistory_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuEditGoToHistory.DropDownItemClicked
        Try
            Dim codigo As String = e.ClickedItem.Text
            Goto_Codigo(codigo)
            frmGrid1.BajarNivel()
        Catch ex As Exception
            AddLog("frmMain.mnuEditGoToHistory_DropDownItemClicked: " + ex.Message)
            MessageBox.Show("No se pudo acceder al elemento")
        End Try
    End Sub


    ''' <summary>
    ''' Dispatches to the active grid's CogerTextoSuperior using the same name-based Select as
    ''' Insert; other children and no child do nothing.
    ''' </summary>
    Public Sub mnuEditCopyUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopyUp.Click
        Try

            If (ActiveMdiChild Is Nothing) Then
                Exit Sub
            End If

            Select Case ActiveMdiChild.Name
                Case "frmGrid1"
                    frmGrid1.CogerTextoSuperior()
                Case "frmGrid2"
                    frmGrid2.CogerTextoSuperior()
                Case "frmGridM"
                    frmGridM.CogerTextoSuperior()
                Case "frmGridC"
                    frmGridC.CogerTextoSuperior()
            End Select
        Catch ex As Exception
            AddLog("frmMain.mnuEditCopyUp_Click: " + ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub


End Class
