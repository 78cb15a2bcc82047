Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnuHelpActualizar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpRegistroNornedor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpBar2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpConsultarAuto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpContents = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpBar1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpBuyNORNEDOR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpBar3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpRecover = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.ofdAbrir = New System.Windows.Forms.OpenFileDialog
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDALRODEX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ComprobarIntegridadPresupuesto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ComprobarIntegridadBase = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDALRODEX_VerPartidas = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_RevisarCondiciones = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ProbarPresupuesto = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDALRODEX_RecuperarVinculos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_RecuperarImportancia = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_RecuperarAA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_GenerarURLs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_GenerarAA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_DescargarAA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_CorregirPosicionesAA = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDALRODEX_GeneracionWeb = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_CrearMiniaturas = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_CatalogarDirectorio = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_SincronizarDirectorio = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDALRODEX_CrearIndices = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_IndiceCTE = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_IndicePliego = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_IndiceProyecto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_IndiceNormativa = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_IndiceInformes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_IndicePymes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_IndiceProductos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ExportarListados = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ListadoCTE = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ListadoPliego = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ListadoProyecto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ListadoNormativa = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ListadoInformes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_ListadoPymes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_TomoI_Auxiliares = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_TomoI_Descompuestos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_TomoII_Unitarios = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_TomoII_Auxiliares = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_TomoII_Descompuestos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_DirectorioEmpresas = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDALRODEX_MoverIzq = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_MoverDer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_OperacionesEspeciales = New System.Windows.Forms.ToolStripMenuItem
        Me.txtInfo = New System.Windows.Forms.Label
        Me.tbBusqueda = New System.Windows.Forms.TextBox
        Me.tsBotones = New System.Windows.Forms.ToolStrip
        Me.tsl0 = New System.Windows.Forms.ToolStripLabel
        Me.tsbNuevo = New System.Windows.Forms.ToolStripButton
        Me.tsbAbrir = New System.Windows.Forms.ToolStripButton
        Me.tsbGuardar = New System.Windows.Forms.ToolStripButton
        Me.tsbImprimir = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbCortar = New System.Windows.Forms.ToolStripButton
        Me.tsbCopiar = New System.Windows.Forms.ToolStripButton
        Me.tsbPegar = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbDeshacer = New System.Windows.Forms.ToolStripButton
        Me.tsbRehacer = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbSubir = New System.Windows.Forms.ToolStripButton
        Me.tsbBajar = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbAnterior = New System.Windows.Forms.ToolStripButton
        Me.tsbSiguiente = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbInsertarFila = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbVerPlanTiempos = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbBase2 = New System.Windows.Forms.ToolStripSplitButton
        Me.mnuBase2Editar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase2EnviarSeleccion = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase2EnviarTodo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase2EnviarAA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase2Visualizar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase2Configurar = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbBase = New System.Windows.Forms.ToolStripSplitButton
        Me.mnuBaseEditar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBaseEnviarSeleccion = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBaseEnviarTodo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBaseEnviarAA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBaseVisualizar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBaseConfigurar = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbAyuda = New System.Windows.Forms.ToolStripButton
        Me.tsbMensajes = New System.Windows.Forms.ToolStripButton
        Me.tsbOnline = New System.Windows.Forms.ToolStripButton
        Me.tsbOffline = New System.Windows.Forms.ToolStripButton
        Me.tStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ssBarraEstado = New System.Windows.Forms.StatusStrip
        Me.sfdGuardar = New System.Windows.Forms.SaveFileDialog
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditRedo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditBar1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditCopyUp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditNextCode = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditInsert = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditBar2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditSpecialPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditMoveTo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditBar3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditBar4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditReplace = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditGoTo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditGoToInicio = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditGoToCodigo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditGoToHistory = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar1 = New System.Windows.Forms.ToolStripSeparator
        Me.tmrProgress = New System.Windows.Forms.Timer(Me.components)
        Me.msMainMenu = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileAuto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRename = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileImportarBC3 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileGenerarBC3 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExpMedReal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExpMedTipo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExpCert = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileImportarExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBar2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileConfigGeneral = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileConfigPresupuesto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecentFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent0 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent3 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent4 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent5 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent6 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent7 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent8 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileRecent9 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImprimir = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoMDMC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoRM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoNTCI = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuListadoCDCC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoRC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoUC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoFC = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuListadoPC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoRP = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoCPCT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoCT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoCO = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuListadoDU = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoDA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoDD = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuListadoPT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoLO = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoLI = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoIP = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListadoAP = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewSpecial = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewBar1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewFlechas = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewSubir = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewBajar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewAnterior = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewSiguiente = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewMostrar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewRejillaM = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewRejillaC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewRejilla2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewBar0 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewColsTipo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewColsReal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewColsCert = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewColsTA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewBar4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewArchivosAdjuntos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewFilasVacias = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewOtros = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewBaseFuente = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewTL = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewNotes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewPlanTiempos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewBar2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuViewOpcionesAuto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsAjustarPresupuesto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsAplicarBF = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsBar1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToolsMultiplicarFactor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsTransform = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsDeleteCant = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsDeleteDPs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsDeletePrecios = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileGenerarADs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsBar2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToolsCambiarBasePrecios = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsImportarBaseBC3 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase3 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase3Editar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase3EnviarSeleccion = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase3EnviarTodo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase3EnviarAA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase3Visualizar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBase3Configurar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsBar3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToolsNextCert = New System.Windows.Forms.ToolStripMenuItem
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.lblPorcentaje = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.tsBusqueda = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.tsbBuscar = New System.Windows.Forms.ToolStripButton
        Me.ttInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.btCerrar = New System.Windows.Forms.Button
        Me.btShowHideAdds = New System.Windows.Forms.Button
        Me.panelInfo = New System.Windows.Forms.Panel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.btCerrarInfo = New System.Windows.Forms.Button
        Me.tbInfo = New System.Windows.Forms.TextBox
        Me.timerInfo = New System.Windows.Forms.Timer(Me.components)
        Me.btConceptos = New System.Windows.Forms.Button
        Me.bgwLibrerias = New System.ComponentModel.BackgroundWorker
        Me.mnuDALRODEX_webCapitulos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_webPartidas = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_webConceptos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDALRODEX_webDescomposiciones = New System.Windows.Forms.ToolStripMenuItem
        Me.panelCerrar = New System.Windows.Forms.Panel
        Me.fbdDestino = New System.Windows.Forms.FolderBrowserDialog
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblCodigoCatalogo = New System.Windows.Forms.Label
        Me.btVerPruebas = New System.Windows.Forms.Button
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon2 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.NotifyIcon3 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.panelAA = New System.Windows.Forms.Panel
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.mnuListadoLC = New System.Windows.Forms.ToolStripMenuItem
        Me.tsBotones.SuspendLayout()
        Me.ssBarraEstado.SuspendLayout()
        Me.msMainMenu.SuspendLayout()
        Me.tsBusqueda.SuspendLayout()
        Me.panelInfo.SuspendLayout()
        Me.panelCerrar.SuspendLayout()
        Me.panelAA.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuHelpActualizar
        '
        Me.mnuHelpActualizar.Name = "mnuHelpActualizar"
        Me.mnuHelpActualizar.Size = New System.Drawing.Size(289, 22)
        Me.mnuHelpActualizar.Text = "Buscar actualizaciones"
        '
        'mnuHelpRegistroNornedor
        '
        Me.mnuHelpRegistroNornedor.Name = "mnuHelpRegistroNornedor"
        Me.mnuHelpRegistroNornedor.Size = New System.Drawing.Size(289, 22)
        Me.mnuHelpRegistroNornedor.Text = "Registrarse"
        '
        'mnuHelpBar2
        '
        Me.mnuHelpBar2.Name = "mnuHelpBar2"
        Me.mnuHelpBar2.Size = New System.Drawing.Size(286, 6)
        '
        'mnuHelpConsultarAuto
        '
        Me.mnuHelpConsultarAuto.Name = "mnuHelpConsultarAuto"
        Me.mnuHelpConsultarAuto.Size = New System.Drawing.Size(289, 22)
        Me.mnuHelpConsultarAuto.Text = "Consultar automáticos"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContents, Me.mnuHelpBar1, Me.mnuHelpRegistroNornedor, Me.mnuHelpActualizar, Me.mnuHelpBar2, Me.mnuHelpConsultarAuto, Me.mnuHelpBuyNORNEDOR, Me.mnuHelpBar3, Me.mnuHelpRecover, Me.mnuHelpAbout})
        Me.mnuHelp.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(53, 20)
        Me.mnuHelp.Text = "Ay&uda"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Image = CType(resources.GetObject("mnuHelpContents.Image"), System.Drawing.Image)
        Me.mnuHelpContents.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuHelpContents.Name = "mnuHelpContents"
        Me.mnuHelpContents.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelpContents.Size = New System.Drawing.Size(289, 22)
        Me.mnuHelpContents.Text = "&Guía del usuario"
        '
        'mnuHelpBar1
        '
        Me.mnuHelpBar1.Name = "mnuHelpBar1"
        Me.mnuHelpBar1.Size = New System.Drawing.Size(286, 6)
        '
        'mnuHelpBuyNORNEDOR
        '
        Me.mnuHelpBuyNORNEDOR.Name = "mnuHelpBuyNORNEDOR"
        Me.mnuHelpBuyNORNEDOR.Size = New System.Drawing.Size(289, 22)
        Me.mnuHelpBuyNORNEDOR.Text = "Adquirir versión completa"
        Me.mnuHelpBuyNORNEDOR.Visible = False
        '
        'mnuHelpBar3
        '
        Me.mnuHelpBar3.Name = "mnuHelpBar3"
        Me.mnuHelpBar3.Size = New System.Drawing.Size(286, 6)
        '
        'mnuHelpRecover
        '
        Me.mnuHelpRecover.Name = "mnuHelpRecover"
        Me.mnuHelpRecover.Size = New System.Drawing.Size(289, 22)
        Me.mnuHelpRecover.Text = "Recuperar versión inicial del presupuesto"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(289, 22)
        Me.mnuHelpAbout.Text = "&Acerca de NORNEDOR"
        '
        'ofdAbrir
        '
        Me.ofdAbrir.FileName = "OpenFileDialog1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'mnuDALRODEX
        '
        Me.mnuDALRODEX.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDALRODEX_ComprobarIntegridadPresupuesto, Me.mnuDALRODEX_ComprobarIntegridadBase, Me.ToolStripSeparator9, Me.mnuDALRODEX_VerPartidas, Me.mnuDALRODEX_RevisarCondiciones, Me.mnuDALRODEX_ProbarPresupuesto, Me.ToolStripSeparator10, Me.mnuDALRODEX_RecuperarVinculos, Me.mnuDALRODEX_RecuperarImportancia, Me.mnuDALRODEX_RecuperarAA, Me.mnuDALRODEX_GenerarURLs, Me.mnuDALRODEX_GenerarAA, Me.mnuDALRODEX_DescargarAA, Me.mnuDALRODEX_CorregirPosicionesAA, Me.ToolStripSeparator12, Me.mnuDALRODEX_GeneracionWeb, Me.mnuDALRODEX_CrearMiniaturas, Me.mnuDALRODEX_CatalogarDirectorio, Me.mnuDALRODEX_SincronizarDirectorio, Me.ToolStripSeparator13, Me.mnuDALRODEX_CrearIndices, Me.mnuDALRODEX_ExportarListados, Me.mnuDALRODEX_DirectorioEmpresas, Me.ToolStripSeparator14, Me.mnuDALRODEX_MoverIzq, Me.mnuDALRODEX_MoverDer, Me.mnuDALRODEX_OperacionesEspeciales})
        Me.mnuDALRODEX.Name = "mnuDALRODEX"
        Me.mnuDALRODEX.Size = New System.Drawing.Size(66, 20)
        Me.mnuDALRODEX.Text = "(DALRODEX)"
        '
        'mnuDALRODEX_ComprobarIntegridadPresupuesto
        '
        Me.mnuDALRODEX_ComprobarIntegridadPresupuesto.Name = "mnuDALRODEX_ComprobarIntegridadPresupuesto"
        Me.mnuDALRODEX_ComprobarIntegridadPresupuesto.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_ComprobarIntegridadPresupuesto.Text = "Comprobar integridad del presupuesto actual"
        '
        'mnuDALRODEX_ComprobarIntegridadBase
        '
        Me.mnuDALRODEX_ComprobarIntegridadBase.Name = "mnuDALRODEX_ComprobarIntegridadBase"
        Me.mnuDALRODEX_ComprobarIntegridadBase.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_ComprobarIntegridadBase.Text = "Comprobar integridad de la base de precios"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(311, 6)
        '
        'mnuDALRODEX_VerPartidas
        '
        Me.mnuDALRODEX_VerPartidas.Name = "mnuDALRODEX_VerPartidas"
        Me.mnuDALRODEX_VerPartidas.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_VerPartidas.Text = "Ver partidas del presupuesto automático"
        '
        'mnuDALRODEX_RevisarCondiciones
        '
        Me.mnuDALRODEX_RevisarCondiciones.Name = "mnuDALRODEX_RevisarCondiciones"
        Me.mnuDALRODEX_RevisarCondiciones.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_RevisarCondiciones.Text = "Revisar condiciones y fórmulas"
        '
        'mnuDALRODEX_ProbarPresupuesto
        '
        Me.mnuDALRODEX_ProbarPresupuesto.Name = "mnuDALRODEX_ProbarPresupuesto"
        Me.mnuDALRODEX_ProbarPresupuesto.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_ProbarPresupuesto.Text = "Probar presupuesto automático"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(311, 6)
        '
        'mnuDALRODEX_RecuperarVinculos
        '
        Me.mnuDALRODEX_RecuperarVinculos.Name = "mnuDALRODEX_RecuperarVinculos"
        Me.mnuDALRODEX_RecuperarVinculos.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_RecuperarVinculos.Text = "Recuperar vínculos base anterior"
        '
        'mnuDALRODEX_RecuperarImportancia
        '
        Me.mnuDALRODEX_RecuperarImportancia.Name = "mnuDALRODEX_RecuperarImportancia"
        Me.mnuDALRODEX_RecuperarImportancia.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_RecuperarImportancia.Text = "Recuperar importancia base anterior"
        '
        'mnuDALRODEX_RecuperarAA
        '
        Me.mnuDALRODEX_RecuperarAA.Name = "mnuDALRODEX_RecuperarAA"
        Me.mnuDALRODEX_RecuperarAA.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_RecuperarAA.Text = "Recuperar archivos adjuntos base anterior"
        '
        'mnuDALRODEX_GenerarURLs
        '
        Me.mnuDALRODEX_GenerarURLs.Name = "mnuDALRODEX_GenerarURLs"
        Me.mnuDALRODEX_GenerarURLs.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_GenerarURLs.Text = "Generar URL archivos adjuntos"
        '
        'mnuDALRODEX_GenerarAA
        '
        Me.mnuDALRODEX_GenerarAA.Name = "mnuDALRODEX_GenerarAA"
        Me.mnuDALRODEX_GenerarAA.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_GenerarAA.Text = "Generar archivos adjuntos"
        '
        'mnuDALRODEX_DescargarAA
        '
        Me.mnuDALRODEX_DescargarAA.Name = "mnuDALRODEX_DescargarAA"
        Me.mnuDALRODEX_DescargarAA.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_DescargarAA.Text = "Descargar archivos adjuntos"
        '
        'mnuDALRODEX_CorregirPosicionesAA
        '
        Me.mnuDALRODEX_CorregirPosicionesAA.Name = "mnuDALRODEX_CorregirPosicionesAA"
        Me.mnuDALRODEX_CorregirPosicionesAA.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_CorregirPosicionesAA.Text = "Corregir posiciones adjuntos"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(311, 6)
        '
        'mnuDALRODEX_GeneracionWeb
        '
        Me.mnuDALRODEX_GeneracionWeb.Name = "mnuDALRODEX_GeneracionWeb"
        Me.mnuDALRODEX_GeneracionWeb.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_GeneracionWeb.Text = "Generación Web"
        '
        'mnuDALRODEX_CrearMiniaturas
        '
        Me.mnuDALRODEX_CrearMiniaturas.Name = "mnuDALRODEX_CrearMiniaturas"
        Me.mnuDALRODEX_CrearMiniaturas.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_CrearMiniaturas.Text = "Crear miniaturas"
        '
        'mnuDALRODEX_CatalogarDirectorio
        '
        Me.mnuDALRODEX_CatalogarDirectorio.Name = "mnuDALRODEX_CatalogarDirectorio"
        Me.mnuDALRODEX_CatalogarDirectorio.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_CatalogarDirectorio.Text = "Catalogar directorio de imágenes"
        '
        'mnuDALRODEX_SincronizarDirectorio
        '
        Me.mnuDALRODEX_SincronizarDirectorio.Name = "mnuDALRODEX_SincronizarDirectorio"
        Me.mnuDALRODEX_SincronizarDirectorio.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_SincronizarDirectorio.Text = "Sincronizar directorio"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(311, 6)
        '
        'mnuDALRODEX_CrearIndices
        '
        Me.mnuDALRODEX_CrearIndices.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDALRODEX_IndiceCTE, Me.mnuDALRODEX_IndicePliego, Me.mnuDALRODEX_IndiceProyecto, Me.mnuDALRODEX_IndiceNormativa, Me.mnuDALRODEX_IndiceInformes, Me.mnuDALRODEX_IndicePymes, Me.mnuDALRODEX_IndiceProductos})
        Me.mnuDALRODEX_CrearIndices.Name = "mnuDALRODEX_CrearIndices"
        Me.mnuDALRODEX_CrearIndices.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_CrearIndices.Text = "PREOC . Crear archivos índice ..."
        '
        'mnuDALRODEX_IndiceCTE
        '
        Me.mnuDALRODEX_IndiceCTE.Name = "mnuDALRODEX_IndiceCTE"
        Me.mnuDALRODEX_IndiceCTE.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_IndiceCTE.Text = "A. CTE"
        '
        'mnuDALRODEX_IndicePliego
        '
        Me.mnuDALRODEX_IndicePliego.Name = "mnuDALRODEX_IndicePliego"
        Me.mnuDALRODEX_IndicePliego.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_IndicePliego.Text = "B. Pliego de condiciones"
        '
        'mnuDALRODEX_IndiceProyecto
        '
        Me.mnuDALRODEX_IndiceProyecto.Name = "mnuDALRODEX_IndiceProyecto"
        Me.mnuDALRODEX_IndiceProyecto.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_IndiceProyecto.Text = "C. Documentación proyecto"
        '
        'mnuDALRODEX_IndiceNormativa
        '
        Me.mnuDALRODEX_IndiceNormativa.Name = "mnuDALRODEX_IndiceNormativa"
        Me.mnuDALRODEX_IndiceNormativa.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_IndiceNormativa.Text = "D. Normativa"
        '
        'mnuDALRODEX_IndiceInformes
        '
        Me.mnuDALRODEX_IndiceInformes.Name = "mnuDALRODEX_IndiceInformes"
        Me.mnuDALRODEX_IndiceInformes.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_IndiceInformes.Text = "E. Informes"
        '
        'mnuDALRODEX_IndicePymes
        '
        Me.mnuDALRODEX_IndicePymes.Name = "mnuDALRODEX_IndicePymes"
        Me.mnuDALRODEX_IndicePymes.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_IndicePymes.Text = "F. Pymes"
        '
        'mnuDALRODEX_IndiceProductos
        '
        Me.mnuDALRODEX_IndiceProductos.Name = "mnuDALRODEX_IndiceProductos"
        Me.mnuDALRODEX_IndiceProductos.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_IndiceProductos.Text = "Web . Todos los conceptos"
        '
        'mnuDALRODEX_ExportarListados
        '
        Me.mnuDALRODEX_ExportarListados.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDALRODEX_ListadoCTE, Me.mnuDALRODEX_ListadoPliego, Me.mnuDALRODEX_ListadoProyecto, Me.mnuDALRODEX_ListadoNormativa, Me.mnuDALRODEX_ListadoInformes, Me.mnuDALRODEX_ListadoPymes, Me.mnuDALRODEX_TomoI_Auxiliares, Me.mnuDALRODEX_TomoI_Descompuestos, Me.mnuDALRODEX_TomoII_Unitarios, Me.mnuDALRODEX_TomoII_Auxiliares, Me.mnuDALRODEX_TomoII_Descompuestos})
        Me.mnuDALRODEX_ExportarListados.Name = "mnuDALRODEX_ExportarListados"
        Me.mnuDALRODEX_ExportarListados.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_ExportarListados.Text = "PREOC . Exportar listado ..."
        '
        'mnuDALRODEX_ListadoCTE
        '
        Me.mnuDALRODEX_ListadoCTE.Name = "mnuDALRODEX_ListadoCTE"
        Me.mnuDALRODEX_ListadoCTE.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_ListadoCTE.Text = "A. CTE"
        '
        'mnuDALRODEX_ListadoPliego
        '
        Me.mnuDALRODEX_ListadoPliego.Name = "mnuDALRODEX_ListadoPliego"
        Me.mnuDALRODEX_ListadoPliego.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_ListadoPliego.Text = "B. Pliego de condiciones"
        '
        'mnuDALRODEX_ListadoProyecto
        '
        Me.mnuDALRODEX_ListadoProyecto.Name = "mnuDALRODEX_ListadoProyecto"
        Me.mnuDALRODEX_ListadoProyecto.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_ListadoProyecto.Text = "C. Documentación proyecto"
        '
        'mnuDALRODEX_ListadoNormativa
        '
        Me.mnuDALRODEX_ListadoNormativa.Name = "mnuDALRODEX_ListadoNormativa"
        Me.mnuDALRODEX_ListadoNormativa.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_ListadoNormativa.Text = "D. Normativa"
        '
        'mnuDALRODEX_ListadoInformes
        '
        Me.mnuDALRODEX_ListadoInformes.Name = "mnuDALRODEX_ListadoInformes"
        Me.mnuDALRODEX_ListadoInformes.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_ListadoInformes.Text = "E. Informes"
        '
        'mnuDALRODEX_ListadoPymes
        '
        Me.mnuDALRODEX_ListadoPymes.Name = "mnuDALRODEX_ListadoPymes"
        Me.mnuDALRODEX_ListadoPymes.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_ListadoPymes.Text = "F. Pymes"
        '
        'mnuDALRODEX_TomoI_Auxiliares
        '
        Me.mnuDALRODEX_TomoI_Auxiliares.Name = "mnuDALRODEX_TomoI_Auxiliares"
        Me.mnuDALRODEX_TomoI_Auxiliares.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_TomoI_Auxiliares.Text = "Tomo I . Auxiliares"
        '
        'mnuDALRODEX_TomoI_Descompuestos
        '
        Me.mnuDALRODEX_TomoI_Descompuestos.Name = "mnuDALRODEX_TomoI_Descompuestos"
        Me.mnuDALRODEX_TomoI_Descompuestos.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_TomoI_Descompuestos.Text = "Tomo I . Descompuestos"
        '
        'mnuDALRODEX_TomoII_Unitarios
        '
        Me.mnuDALRODEX_TomoII_Unitarios.Name = "mnuDALRODEX_TomoII_Unitarios"
        Me.mnuDALRODEX_TomoII_Unitarios.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_TomoII_Unitarios.Text = "Tomo II . Unitarios"
        '
        'mnuDALRODEX_TomoII_Auxiliares
        '
        Me.mnuDALRODEX_TomoII_Auxiliares.Name = "mnuDALRODEX_TomoII_Auxiliares"
        Me.mnuDALRODEX_TomoII_Auxiliares.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_TomoII_Auxiliares.Text = "Tomo II . Auxiliares"
        '
        'mnuDALRODEX_TomoII_Descompuestos
        '
        Me.mnuDALRODEX_TomoII_Descompuestos.Name = "mnuDALRODEX_TomoII_Descompuestos"
        Me.mnuDALRODEX_TomoII_Descompuestos.Size = New System.Drawing.Size(223, 22)
        Me.mnuDALRODEX_TomoII_Descompuestos.Text = "Tomo II . Descompuestos"
        '
        'mnuDALRODEX_DirectorioEmpresas
        '
        Me.mnuDALRODEX_DirectorioEmpresas.Name = "mnuDALRODEX_DirectorioEmpresas"
        Me.mnuDALRODEX_DirectorioEmpresas.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_DirectorioEmpresas.Text = "PREOC . Directorio de empresas"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(311, 6)
        '
        'mnuDALRODEX_MoverIzq
        '
        Me.mnuDALRODEX_MoverIzq.Name = "mnuDALRODEX_MoverIzq"
        Me.mnuDALRODEX_MoverIzq.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Left), System.Windows.Forms.Keys)
        Me.mnuDALRODEX_MoverIzq.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_MoverIzq.Text = "Mover pantalla a la izquierda"
        '
        'mnuDALRODEX_MoverDer
        '
        Me.mnuDALRODEX_MoverDer.Name = "mnuDALRODEX_MoverDer"
        Me.mnuDALRODEX_MoverDer.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Right), System.Windows.Forms.Keys)
        Me.mnuDALRODEX_MoverDer.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_MoverDer.Text = "Mover pantalla a la derecha"
        '
        'mnuDALRODEX_OperacionesEspeciales
        '
        Me.mnuDALRODEX_OperacionesEspeciales.Name = "mnuDALRODEX_OperacionesEspeciales"
        Me.mnuDALRODEX_OperacionesEspeciales.Size = New System.Drawing.Size(314, 22)
        Me.mnuDALRODEX_OperacionesEspeciales.Text = "Operaciones especiales"
        '
        'txtInfo
        '
        Me.txtInfo.AutoSize = True
        Me.txtInfo.BackColor = System.Drawing.Color.Transparent
        Me.txtInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtInfo.Location = New System.Drawing.Point(110, 82)
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.Size = New System.Drawing.Size(41, 13)
        Me.txtInfo.TabIndex = 25
        Me.txtInfo.Text = "txtInfo"
        Me.txtInfo.Visible = False
        '
        'tbBusqueda
        '
        Me.tbBusqueda.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbBusqueda.Location = New System.Drawing.Point(652, 74)
        Me.tbBusqueda.Name = "tbBusqueda"
        Me.tbBusqueda.Size = New System.Drawing.Size(90, 23)
        Me.tbBusqueda.TabIndex = 23
        '
        'tsBotones
        '
        Me.tsBotones.AutoSize = False
        Me.tsBotones.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBotones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsl0, Me.tsbNuevo, Me.tsbAbrir, Me.tsbGuardar, Me.ToolStripSeparator1, Me.tsbImprimir, Me.ToolStripSeparator2, Me.tsbCortar, Me.tsbCopiar, Me.tsbPegar, Me.ToolStripSeparator3, Me.tsbDeshacer, Me.tsbRehacer, Me.ToolStripSeparator4, Me.tsbSubir, Me.tsbBajar, Me.ToolStripSeparator5, Me.tsbAnterior, Me.tsbSiguiente, Me.ToolStripSeparator6, Me.tsbInsertarFila, Me.ToolStripSeparator7, Me.tsbVerPlanTiempos, Me.ToolStripSeparator8, Me.tsbBase2, Me.tsbBase, Me.tsbAyuda, Me.tsbMensajes, Me.tsbOnline, Me.tsbOffline})
        Me.tsBotones.Location = New System.Drawing.Point(0, 24)
        Me.tsBotones.Name = "tsBotones"
        Me.tsBotones.Size = New System.Drawing.Size(990, 25)
        Me.tsBotones.TabIndex = 19
        Me.tsBotones.Text = "Barra de herramientas (iconos)"
        '
        'tsl0
        '
        Me.tsl0.AutoSize = False
        Me.tsl0.Enabled = False
        Me.tsl0.Name = "tsl0"
        Me.tsl0.Size = New System.Drawing.Size(6, 22)
        '
        'tsbNuevo
        '
        Me.tsbNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNuevo.Image = CType(resources.GetObject("tsbNuevo.Image"), System.Drawing.Image)
        Me.tsbNuevo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNuevo.Name = "tsbNuevo"
        Me.tsbNuevo.Size = New System.Drawing.Size(24, 22)
        Me.tsbNuevo.Text = "Nuevo presupuesto"
        '
        'tsbAbrir
        '
        Me.tsbAbrir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAbrir.Image = CType(resources.GetObject("tsbAbrir.Image"), System.Drawing.Image)
        Me.tsbAbrir.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbAbrir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAbrir.Name = "tsbAbrir"
        Me.tsbAbrir.Size = New System.Drawing.Size(25, 22)
        Me.tsbAbrir.Text = "Abrir presupuesto existente"
        '
        'tsbGuardar
        '
        Me.tsbGuardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGuardar.Image = CType(resources.GetObject("tsbGuardar.Image"), System.Drawing.Image)
        Me.tsbGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGuardar.Name = "tsbGuardar"
        Me.tsbGuardar.Size = New System.Drawing.Size(23, 22)
        Me.tsbGuardar.Text = "Guardar"
        Me.tsbGuardar.ToolTipText = "Guardar el presupuesto"
        '
        'tsbImprimir
        '
        Me.tsbImprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbImprimir.Image = CType(resources.GetObject("tsbImprimir.Image"), System.Drawing.Image)
        Me.tsbImprimir.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbImprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbImprimir.Name = "tsbImprimir"
        Me.tsbImprimir.Size = New System.Drawing.Size(23, 22)
        Me.tsbImprimir.Text = "Imprimir"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbCortar
        '
        Me.tsbCortar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCortar.Image = CType(resources.GetObject("tsbCortar.Image"), System.Drawing.Image)
        Me.tsbCortar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCortar.Name = "tsbCortar"
        Me.tsbCortar.Size = New System.Drawing.Size(23, 22)
        Me.tsbCortar.Text = "Cortar"
        '
        'tsbCopiar
        '
        Me.tsbCopiar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCopiar.Image = CType(resources.GetObject("tsbCopiar.Image"), System.Drawing.Image)
        Me.tsbCopiar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCopiar.Name = "tsbCopiar"
        Me.tsbCopiar.Size = New System.Drawing.Size(23, 22)
        Me.tsbCopiar.Text = "Copiar"
        '
        'tsbPegar
        '
        Me.tsbPegar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPegar.Image = CType(resources.GetObject("tsbPegar.Image"), System.Drawing.Image)
        Me.tsbPegar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPegar.Name = "tsbPegar"
        Me.tsbPegar.Size = New System.Drawing.Size(23, 22)
        Me.tsbPegar.Text = "Pegar"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbDeshacer
        '
        Me.tsbDeshacer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDeshacer.Image = CType(resources.GetObject("tsbDeshacer.Image"), System.Drawing.Image)
        Me.tsbDeshacer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDeshacer.Name = "tsbDeshacer"
        Me.tsbDeshacer.Size = New System.Drawing.Size(23, 22)
        Me.tsbDeshacer.Text = "Deshacer"
        '
        'tsbRehacer
        '
        Me.tsbRehacer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRehacer.Image = CType(resources.GetObject("tsbRehacer.Image"), System.Drawing.Image)
        Me.tsbRehacer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRehacer.Name = "tsbRehacer"
        Me.tsbRehacer.Size = New System.Drawing.Size(23, 22)
        Me.tsbRehacer.Text = "Rehacer"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsbSubir
        '
        Me.tsbSubir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSubir.Image = CType(resources.GetObject("tsbSubir.Image"), System.Drawing.Image)
        Me.tsbSubir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSubir.Name = "tsbSubir"
        Me.tsbSubir.Size = New System.Drawing.Size(23, 22)
        Me.tsbSubir.Text = "Subir de nivel"
        Me.tsbSubir.ToolTipText = "Subir de nivel"
        '
        'tsbBajar
        '
        Me.tsbBajar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbBajar.Image = CType(resources.GetObject("tsbBajar.Image"), System.Drawing.Image)
        Me.tsbBajar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBajar.Name = "tsbBajar"
        Me.tsbBajar.Size = New System.Drawing.Size(23, 22)
        Me.tsbBajar.Text = "Bajar de nivel"
        Me.tsbBajar.ToolTipText = "Bajar de nivel"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'tsbAnterior
        '
        Me.tsbAnterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAnterior.Image = CType(resources.GetObject("tsbAnterior.Image"), System.Drawing.Image)
        Me.tsbAnterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAnterior.Name = "tsbAnterior"
        Me.tsbAnterior.Size = New System.Drawing.Size(23, 22)
        Me.tsbAnterior.Text = "Ver anterior"
        Me.tsbAnterior.ToolTipText = "Ver anterior"
        '
        'tsbSiguiente
        '
        Me.tsbSiguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSiguiente.Image = CType(resources.GetObject("tsbSiguiente.Image"), System.Drawing.Image)
        Me.tsbSiguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSiguiente.Name = "tsbSiguiente"
        Me.tsbSiguiente.Size = New System.Drawing.Size(23, 22)
        Me.tsbSiguiente.Text = "Ver siguiente"
        Me.tsbSiguiente.ToolTipText = "Ver siguiente"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'tsbInsertarFila
        '
        Me.tsbInsertarFila.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbInsertarFila.Image = CType(resources.GetObject("tsbInsertarFila.Image"), System.Drawing.Image)
        Me.tsbInsertarFila.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbInsertarFila.Name = "tsbInsertarFila"
        Me.tsbInsertarFila.Size = New System.Drawing.Size(23, 22)
        Me.tsbInsertarFila.Text = "Insertar fila"
        Me.tsbInsertarFila.ToolTipText = "Insertar fila"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'tsbVerPlanTiempos
        '
        Me.tsbVerPlanTiempos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbVerPlanTiempos.Image = CType(resources.GetObject("tsbVerPlanTiempos.Image"), System.Drawing.Image)
        Me.tsbVerPlanTiempos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbVerPlanTiempos.Name = "tsbVerPlanTiempos"
        Me.tsbVerPlanTiempos.Size = New System.Drawing.Size(23, 22)
        Me.tsbVerPlanTiempos.Text = "Ver plan de tiempos"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'tsbBase2
        '
        Me.tsbBase2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBase2Editar, Me.mnuBase2EnviarSeleccion, Me.mnuBase2EnviarTodo, Me.mnuBase2EnviarAA, Me.mnuBase2Visualizar, Me.mnuBase2Configurar})
        Me.tsbBase2.Image = CType(resources.GetObject("tsbBase2.Image"), System.Drawing.Image)
        Me.tsbBase2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBase2.Name = "tsbBase2"
        Me.tsbBase2.Size = New System.Drawing.Size(76, 22)
        Me.tsbBase2.Text = "PREOC"
        Me.tsbBase2.Visible = False
        '
        'mnuBase2Editar
        '
        Me.mnuBase2Editar.Name = "mnuBase2Editar"
        Me.mnuBase2Editar.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase2Editar.Text = "Editar base de precios"
        '
        'mnuBase2EnviarSeleccion
        '
        Me.mnuBase2EnviarSeleccion.Name = "mnuBase2EnviarSeleccion"
        Me.mnuBase2EnviarSeleccion.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase2EnviarSeleccion.Text = "Enviar partidas seleccionadas"
        '
        'mnuBase2EnviarTodo
        '
        Me.mnuBase2EnviarTodo.Name = "mnuBase2EnviarTodo"
        Me.mnuBase2EnviarTodo.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase2EnviarTodo.Text = "Enviar todas las partidas nuevas"
        '
        'mnuBase2EnviarAA
        '
        Me.mnuBase2EnviarAA.Name = "mnuBase2EnviarAA"
        Me.mnuBase2EnviarAA.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase2EnviarAA.Text = "Enviar archivos adjuntos"
        '
        'mnuBase2Visualizar
        '
        Me.mnuBase2Visualizar.Name = "mnuBase2Visualizar"
        Me.mnuBase2Visualizar.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase2Visualizar.Text = "Visualizar base de precios"
        '
        'mnuBase2Configurar
        '
        Me.mnuBase2Configurar.Name = "mnuBase2Configurar"
        Me.mnuBase2Configurar.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase2Configurar.Text = "Configuración de la base"
        '
        'tsbBase
        '
        Me.tsbBase.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBaseEditar, Me.mnuBaseEnviarSeleccion, Me.mnuBaseEnviarTodo, Me.mnuBaseEnviarAA, Me.mnuBaseVisualizar, Me.mnuBaseConfigurar})
        Me.tsbBase.Image = CType(resources.GetObject("tsbBase.Image"), System.Drawing.Image)
        Me.tsbBase.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBase.Name = "tsbBase"
        Me.tsbBase.Size = New System.Drawing.Size(76, 22)
        Me.tsbBase.Text = "PREOC"
        '
        'mnuBaseEditar
        '
        Me.mnuBaseEditar.Name = "mnuBaseEditar"
        Me.mnuBaseEditar.Size = New System.Drawing.Size(240, 22)
        Me.mnuBaseEditar.Text = "Editar base de precios"
        '
        'mnuBaseEnviarSeleccion
        '
        Me.mnuBaseEnviarSeleccion.Name = "mnuBaseEnviarSeleccion"
        Me.mnuBaseEnviarSeleccion.Size = New System.Drawing.Size(240, 22)
        Me.mnuBaseEnviarSeleccion.Text = "Enviar partidas seleccionadas"
        '
        'mnuBaseEnviarTodo
        '
        Me.mnuBaseEnviarTodo.Name = "mnuBaseEnviarTodo"
        Me.mnuBaseEnviarTodo.Size = New System.Drawing.Size(240, 22)
        Me.mnuBaseEnviarTodo.Text = "Enviar todas las partidas nuevas"
        '
        'mnuBaseEnviarAA
        '
        Me.mnuBaseEnviarAA.Name = "mnuBaseEnviarAA"
        Me.mnuBaseEnviarAA.Size = New System.Drawing.Size(240, 22)
        Me.mnuBaseEnviarAA.Text = "Enviar archivos adjuntos"
        '
        'mnuBaseVisualizar
        '
        Me.mnuBaseVisualizar.Name = "mnuBaseVisualizar"
        Me.mnuBaseVisualizar.Size = New System.Drawing.Size(240, 22)
        Me.mnuBaseVisualizar.Text = "Visualizar base de precios"
        '
        'mnuBaseConfigurar
        '
        Me.mnuBaseConfigurar.Name = "mnuBaseConfigurar"
        Me.mnuBaseConfigurar.Size = New System.Drawing.Size(240, 22)
        Me.mnuBaseConfigurar.Text = "Configuración de la base"
        '
        'tsbAyuda
        '
        Me.tsbAyuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAyuda.Image = CType(resources.GetObject("tsbAyuda.Image"), System.Drawing.Image)
        Me.tsbAyuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAyuda.Name = "tsbAyuda"
        Me.tsbAyuda.Size = New System.Drawing.Size(23, 22)
        Me.tsbAyuda.Text = "Ayuda"
        Me.tsbAyuda.ToolTipText = "Ayuda"
        '
        'tsbMensajes
        '
        Me.tsbMensajes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMensajes.Image = CType(resources.GetObject("tsbMensajes.Image"), System.Drawing.Image)
        Me.tsbMensajes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMensajes.Name = "tsbMensajes"
        Me.tsbMensajes.Size = New System.Drawing.Size(23, 22)
        Me.tsbMensajes.Text = "Mensajes"
        Me.tsbMensajes.Visible = False
        '
        'tsbOnline
        '
        Me.tsbOnline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOnline.Image = CType(resources.GetObject("tsbOnline.Image"), System.Drawing.Image)
        Me.tsbOnline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOnline.Name = "tsbOnline"
        Me.tsbOnline.Size = New System.Drawing.Size(23, 22)
        Me.tsbOnline.ToolTipText = "Está utilizando la última versión del catálogo"
        Me.tsbOnline.Visible = False
        '
        'tsbOffline
        '
        Me.tsbOffline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOffline.Image = CType(resources.GetObject("tsbOffline.Image"), System.Drawing.Image)
        Me.tsbOffline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOffline.Name = "tsbOffline"
        Me.tsbOffline.Size = New System.Drawing.Size(23, 22)
        Me.tsbOffline.ToolTipText = "La versión actual del catálogo está obsoleta"
        Me.tsbOffline.Visible = False
        '
        'tStatusLabel1
        '
        Me.tStatusLabel1.AutoSize = False
        Me.tStatusLabel1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tStatusLabel1.Name = "tStatusLabel1"
        Me.tStatusLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.tStatusLabel1.Size = New System.Drawing.Size(975, 40)
        Me.tStatusLabel1.Spring = True
        Me.tStatusLabel1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(31, 109)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(190, 13)
        Me.ProgressBar1.TabIndex = 20
        Me.ProgressBar1.Visible = False
        '
        'ssBarraEstado
        '
        Me.ssBarraEstado.AutoSize = False
        Me.ssBarraEstado.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tStatusLabel1})
        Me.ssBarraEstado.Location = New System.Drawing.Point(0, 385)
        Me.ssBarraEstado.Name = "ssBarraEstado"
        Me.ssBarraEstado.Size = New System.Drawing.Size(990, 45)
        Me.ssBarraEstado.TabIndex = 21
        Me.ssBarraEstado.Text = "StatusStrip1"
        '
        'sfdGuardar
        '
        Me.sfdGuardar.OverwritePrompt = False
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileExit.Text = "&Salir"
        '
        'mnuFileBar4
        '
        Me.mnuFileBar4.Name = "mnuFileBar4"
        Me.mnuFileBar4.Size = New System.Drawing.Size(285, 6)
        Me.mnuFileBar4.Visible = False
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditUndo, Me.mnuEditRedo, Me.mnuEditBar1, Me.mnuEditCopyUp, Me.mnuEditNextCode, Me.mnuEditInsert, Me.mnuEditBar2, Me.mnuEditCut, Me.mnuEditCopy, Me.mnuEditPaste, Me.mnuEditSpecialPaste, Me.mnuEditMoveTo, Me.mnuEditDelete, Me.mnuEditBar3, Me.mnuEditSelectAll, Me.mnuEditBar4, Me.mnuEditSearch, Me.mnuEditReplace, Me.mnuEditGoTo})
        Me.mnuEdit.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(58, 20)
        Me.mnuEdit.Text = "&Edición"
        '
        'mnuEditUndo
        '
        Me.mnuEditUndo.Image = CType(resources.GetObject("mnuEditUndo.Image"), System.Drawing.Image)
        Me.mnuEditUndo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEditUndo.Name = "mnuEditUndo"
        Me.mnuEditUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuEditUndo.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditUndo.Text = "&Deshacer"
        '
        'mnuEditRedo
        '
        Me.mnuEditRedo.Image = CType(resources.GetObject("mnuEditRedo.Image"), System.Drawing.Image)
        Me.mnuEditRedo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEditRedo.Name = "mnuEditRedo"
        Me.mnuEditRedo.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditRedo.Text = "&Rehacer"
        '
        'mnuEditBar1
        '
        Me.mnuEditBar1.Name = "mnuEditBar1"
        Me.mnuEditBar1.Size = New System.Drawing.Size(202, 6)
        '
        'mnuEditCopyUp
        '
        Me.mnuEditCopyUp.Name = "mnuEditCopyUp"
        Me.mnuEditCopyUp.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mnuEditCopyUp.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditCopyUp.Text = "Copiar texto superior"
        '
        'mnuEditNextCode
        '
        Me.mnuEditNextCode.Name = "mnuEditNextCode"
        Me.mnuEditNextCode.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.mnuEditNextCode.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditNextCode.Text = "Siguiente código"
        Me.mnuEditNextCode.Visible = False
        '
        'mnuEditInsert
        '
        Me.mnuEditInsert.Image = CType(resources.GetObject("mnuEditInsert.Image"), System.Drawing.Image)
        Me.mnuEditInsert.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEditInsert.Name = "mnuEditInsert"
        Me.mnuEditInsert.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.mnuEditInsert.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditInsert.Text = "Insertar"
        '
        'mnuEditBar2
        '
        Me.mnuEditBar2.Name = "mnuEditBar2"
        Me.mnuEditBar2.Size = New System.Drawing.Size(202, 6)
        '
        'mnuEditCut
        '
        Me.mnuEditCut.Image = CType(resources.GetObject("mnuEditCut.Image"), System.Drawing.Image)
        Me.mnuEditCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEditCut.Name = "mnuEditCut"
        Me.mnuEditCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuEditCut.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditCut.Text = "Cor&tar"
        '
        'mnuEditCopy
        '
        Me.mnuEditCopy.Image = CType(resources.GetObject("mnuEditCopy.Image"), System.Drawing.Image)
        Me.mnuEditCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEditCopy.Name = "mnuEditCopy"
        Me.mnuEditCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuEditCopy.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditCopy.Text = "&Copiar"
        '
        'mnuEditPaste
        '
        Me.mnuEditPaste.Image = CType(resources.GetObject("mnuEditPaste.Image"), System.Drawing.Image)
        Me.mnuEditPaste.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEditPaste.Name = "mnuEditPaste"
        Me.mnuEditPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuEditPaste.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditPaste.Text = "&Pegar"
        '
        'mnuEditSpecialPaste
        '
        Me.mnuEditSpecialPaste.Name = "mnuEditSpecialPaste"
        Me.mnuEditSpecialPaste.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditSpecialPaste.Text = "Pegado especial"
        Me.mnuEditSpecialPaste.Visible = False
        '
        'mnuEditMoveTo
        '
        Me.mnuEditMoveTo.Name = "mnuEditMoveTo"
        Me.mnuEditMoveTo.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditMoveTo.Text = "Mover a ..."
        '
        'mnuEditDelete
        '
        Me.mnuEditDelete.Name = "mnuEditDelete"
        Me.mnuEditDelete.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditDelete.Text = "Eliminar"
        '
        'mnuEditBar3
        '
        Me.mnuEditBar3.Name = "mnuEditBar3"
        Me.mnuEditBar3.Size = New System.Drawing.Size(202, 6)
        '
        'mnuEditSelectAll
        '
        Me.mnuEditSelectAll.Name = "mnuEditSelectAll"
        Me.mnuEditSelectAll.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditSelectAll.Text = "Seleccionar todo"
        '
        'mnuEditBar4
        '
        Me.mnuEditBar4.Name = "mnuEditBar4"
        Me.mnuEditBar4.Size = New System.Drawing.Size(202, 6)
        '
        'mnuEditSearch
        '
        Me.mnuEditSearch.Image = CType(resources.GetObject("mnuEditSearch.Image"), System.Drawing.Image)
        Me.mnuEditSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEditSearch.Name = "mnuEditSearch"
        Me.mnuEditSearch.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.mnuEditSearch.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditSearch.Text = "&Buscar"
        '
        'mnuEditReplace
        '
        Me.mnuEditReplace.Name = "mnuEditReplace"
        Me.mnuEditReplace.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuEditReplace.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditReplace.Text = "Reemplazar ..."
        '
        'mnuEditGoTo
        '
        Me.mnuEditGoTo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditGoToInicio, Me.mnuEditGoToCodigo, Me.mnuEditGoToHistory})
        Me.mnuEditGoTo.Name = "mnuEditGoTo"
        Me.mnuEditGoTo.Size = New System.Drawing.Size(205, 24)
        Me.mnuEditGoTo.Text = "&Ir a"
        '
        'mnuEditGoToInicio
        '
        Me.mnuEditGoToInicio.Name = "mnuEditGoToInicio"
        Me.mnuEditGoToInicio.Size = New System.Drawing.Size(150, 22)
        Me.mnuEditGoToInicio.Text = "Inicio"
        '
        'mnuEditGoToCodigo
        '
        Me.mnuEditGoToCodigo.Name = "mnuEditGoToCodigo"
        Me.mnuEditGoToCodigo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.mnuEditGoToCodigo.Size = New System.Drawing.Size(150, 22)
        Me.mnuEditGoToCodigo.Text = "Código"
        '
        'mnuEditGoToHistory
        '
        Me.mnuEditGoToHistory.Name = "mnuEditGoToHistory"
        Me.mnuEditGoToHistory.Size = New System.Drawing.Size(150, 22)
        Me.mnuEditGoToHistory.Text = "Histórico"
        '
        'mnuFileBar3
        '
        Me.mnuFileBar3.Name = "mnuFileBar3"
        Me.mnuFileBar3.Size = New System.Drawing.Size(285, 6)
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Name = "mnuFileClose"
        Me.mnuFileClose.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileClose.Text = "Ce&rrar"
        '
        'mnuFileBar1
        '
        Me.mnuFileBar1.Name = "mnuFileBar1"
        Me.mnuFileBar1.Size = New System.Drawing.Size(285, 6)
        '
        'tmrProgress
        '
        Me.tmrProgress.Interval = 50
        '
        'msMainMenu
        '
        Me.msMainMenu.GripMargin = New System.Windows.Forms.Padding(2)
        Me.msMainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuImprimir, Me.mnuView, Me.mnuTools, Me.mnuHelp, Me.mnuDALRODEX})
        Me.msMainMenu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.msMainMenu.Location = New System.Drawing.Point(0, 0)
        Me.msMainMenu.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.msMainMenu.Name = "msMainMenu"
        Me.msMainMenu.Size = New System.Drawing.Size(990, 24)
        Me.msMainMenu.TabIndex = 18
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFileAuto, Me.mnuFileOpen, Me.mnuFileClose, Me.mnuFileBar1, Me.mnuFileRename, Me.mnuFileSave, Me.mnuFileSaveAs, Me.mnuFileImportarBC3, Me.mnuFileGenerarBC3, Me.mnuFileImportarExcel, Me.mnuFileBar2, Me.mnuFileConfigGeneral, Me.mnuFileConfigPresupuesto, Me.mnuFilePrint, Me.mnuFileBar3, Me.mnuFileRecentFiles, Me.mnuFileBar4, Me.mnuFileExit})
        Me.mnuFile.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(60, 20)
        Me.mnuFile.Text = "&Archivo"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Image = CType(resources.GetObject("mnuFileNew.Image"), System.Drawing.Image)
        Me.mnuFileNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuFileNew.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileNew.Text = "Nuevo presupuesto clásico"
        '
        'mnuFileAuto
        '
        Me.mnuFileAuto.Image = CType(resources.GetObject("mnuFileAuto.Image"), System.Drawing.Image)
        Me.mnuFileAuto.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFileAuto.Name = "mnuFileAuto"
        Me.mnuFileAuto.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuFileAuto.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileAuto.Text = "Nuevo presupuesto automático"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Image = CType(resources.GetObject("mnuFileOpen.Image"), System.Drawing.Image)
        Me.mnuFileOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileOpen.Text = "&Abrir presupuesto existente"
        '
        'mnuFileRename
        '
        Me.mnuFileRename.Name = "mnuFileRename"
        Me.mnuFileRename.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileRename.Text = "Cambiar el nombre del presupuesto"
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileSave.Text = "Guardar"
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Name = "mnuFileSaveAs"
        Me.mnuFileSaveAs.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuFileSaveAs.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileSaveAs.Text = "G&uardar como..."
        '
        'mnuFileImportarBC3
        '
        Me.mnuFileImportarBC3.Image = CType(resources.GetObject("mnuFileImportarBC3.Image"), System.Drawing.Image)
        Me.mnuFileImportarBC3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFileImportarBC3.Name = "mnuFileImportarBC3"
        Me.mnuFileImportarBC3.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileImportarBC3.Text = "Importar presupuesto en BC3"
        '
        'mnuFileGenerarBC3
        '
        Me.mnuFileGenerarBC3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExpMedReal, Me.mnuFileExpMedTipo, Me.mnuFileExpCert})
        Me.mnuFileGenerarBC3.Image = CType(resources.GetObject("mnuFileGenerarBC3.Image"), System.Drawing.Image)
        Me.mnuFileGenerarBC3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFileGenerarBC3.Name = "mnuFileGenerarBC3"
        Me.mnuFileGenerarBC3.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileGenerarBC3.Text = "Exportar a BC3 (formato FIE-BDC)"
        '
        'mnuFileExpMedReal
        '
        Me.mnuFileExpMedReal.Name = "mnuFileExpMedReal"
        Me.mnuFileExpMedReal.Size = New System.Drawing.Size(209, 22)
        Me.mnuFileExpMedReal.Text = "Exportar presupuesto real"
        '
        'mnuFileExpMedTipo
        '
        Me.mnuFileExpMedTipo.Name = "mnuFileExpMedTipo"
        Me.mnuFileExpMedTipo.Size = New System.Drawing.Size(209, 22)
        Me.mnuFileExpMedTipo.Text = "Exportar presupuesto tipo"
        '
        'mnuFileExpCert
        '
        Me.mnuFileExpCert.Name = "mnuFileExpCert"
        Me.mnuFileExpCert.Size = New System.Drawing.Size(209, 22)
        Me.mnuFileExpCert.Text = "Exportar certificación"
        '
        'mnuFileImportarExcel
        '
        Me.mnuFileImportarExcel.Image = CType(resources.GetObject("mnuFileImportarExcel.Image"), System.Drawing.Image)
        Me.mnuFileImportarExcel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFileImportarExcel.Name = "mnuFileImportarExcel"
        Me.mnuFileImportarExcel.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileImportarExcel.Text = "Importar presupuesto en Excel"
        '
        'mnuFileBar2
        '
        Me.mnuFileBar2.Name = "mnuFileBar2"
        Me.mnuFileBar2.Size = New System.Drawing.Size(285, 6)
        '
        'mnuFileConfigGeneral
        '
        Me.mnuFileConfigGeneral.Name = "mnuFileConfigGeneral"
        Me.mnuFileConfigGeneral.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileConfigGeneral.Text = "Configuración general"
        '
        'mnuFileConfigPresupuesto
        '
        Me.mnuFileConfigPresupuesto.Name = "mnuFileConfigPresupuesto"
        Me.mnuFileConfigPresupuesto.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileConfigPresupuesto.Text = "Configuración del presupuesto"
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Image = CType(resources.GetObject("mnuFilePrint.Image"), System.Drawing.Image)
        Me.mnuFilePrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFilePrint.Name = "mnuFilePrint"
        Me.mnuFilePrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFilePrint.Size = New System.Drawing.Size(288, 28)
        Me.mnuFilePrint.Text = "I&mprimir / Exportar ..."
        '
        'mnuFileRecentFiles
        '
        Me.mnuFileRecentFiles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileRecent0, Me.mnuFileRecent1, Me.mnuFileRecent2, Me.mnuFileRecent3, Me.mnuFileRecent4, Me.mnuFileRecent5, Me.mnuFileRecent6, Me.mnuFileRecent7, Me.mnuFileRecent8, Me.mnuFileRecent9})
        Me.mnuFileRecentFiles.Name = "mnuFileRecentFiles"
        Me.mnuFileRecentFiles.Size = New System.Drawing.Size(288, 28)
        Me.mnuFileRecentFiles.Text = "Archivos recientes"
        '
        'mnuFileRecent0
        '
        Me.mnuFileRecent0.Name = "mnuFileRecent0"
        Me.mnuFileRecent0.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent0.Visible = False
        '
        'mnuFileRecent1
        '
        Me.mnuFileRecent1.Name = "mnuFileRecent1"
        Me.mnuFileRecent1.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent1.Visible = False
        '
        'mnuFileRecent2
        '
        Me.mnuFileRecent2.Name = "mnuFileRecent2"
        Me.mnuFileRecent2.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent2.Visible = False
        '
        'mnuFileRecent3
        '
        Me.mnuFileRecent3.Name = "mnuFileRecent3"
        Me.mnuFileRecent3.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent3.Visible = False
        '
        'mnuFileRecent4
        '
        Me.mnuFileRecent4.Name = "mnuFileRecent4"
        Me.mnuFileRecent4.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent4.Visible = False
        '
        'mnuFileRecent5
        '
        Me.mnuFileRecent5.Name = "mnuFileRecent5"
        Me.mnuFileRecent5.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent5.Visible = False
        '
        'mnuFileRecent6
        '
        Me.mnuFileRecent6.Name = "mnuFileRecent6"
        Me.mnuFileRecent6.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent6.Visible = False
        '
        'mnuFileRecent7
        '
        Me.mnuFileRecent7.Name = "mnuFileRecent7"
        Me.mnuFileRecent7.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent7.Visible = False
        '
        'mnuFileRecent8
        '
        Me.mnuFileRecent8.Name = "mnuFileRecent8"
        Me.mnuFileRecent8.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent8.Visible = False
        '
        'mnuFileRecent9
        '
        Me.mnuFileRecent9.Name = "mnuFileRecent9"
        Me.mnuFileRecent9.Size = New System.Drawing.Size(67, 22)
        Me.mnuFileRecent9.Visible = False
        '
        'mnuImprimir
        '
        Me.mnuImprimir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuListadoMDMC, Me.mnuListadoRM, Me.mnuListadoLC, Me.mnuListadoNTCI, Me.ToolStripSeparator15, Me.mnuListadoCDCC, Me.mnuListadoRC, Me.mnuListadoUC, Me.mnuListadoFC, Me.ToolStripSeparator11, Me.mnuListadoPC, Me.mnuListadoRP, Me.mnuListadoCPCT, Me.mnuListadoCT, Me.mnuListadoCO, Me.ToolStripSeparator16, Me.mnuListadoDU, Me.mnuListadoDA, Me.mnuListadoDD, Me.ToolStripSeparator17, Me.mnuListadoPT, Me.mnuListadoLO, Me.mnuListadoLI, Me.mnuListadoIP, Me.mnuListadoAP})
        Me.mnuImprimir.Name = "mnuImprimir"
        Me.mnuImprimir.Size = New System.Drawing.Size(65, 20)
        Me.mnuImprimir.Text = "Imprimir"
        '
        'mnuListadoMDMC
        '
        Me.mnuListadoMDMC.Name = "mnuListadoMDMC"
        Me.mnuListadoMDMC.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoMDMC.Text = "Listado de mediciones y presupuestos"
        '
        'mnuListadoRM
        '
        Me.mnuListadoRM.Name = "mnuListadoRM"
        Me.mnuListadoRM.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoRM.Text = "Hoja resumen del presupuesto"
        '
        'mnuListadoNTCI
        '
        Me.mnuListadoNTCI.Name = "mnuListadoNTCI"
        Me.mnuListadoNTCI.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoNTCI.Text = "Oferta NTCI"
        Me.mnuListadoNTCI.Visible = False
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(284, 6)
        '
        'mnuListadoCDCC
        '
        Me.mnuListadoCDCC.Name = "mnuListadoCDCC"
        Me.mnuListadoCDCC.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoCDCC.Text = "Certificación de la obra"
        '
        'mnuListadoRC
        '
        Me.mnuListadoRC.Name = "mnuListadoRC"
        Me.mnuListadoRC.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoRC.Text = "Hoja resumen de la certificación"
        '
        'mnuListadoUC
        '
        Me.mnuListadoUC.Name = "mnuListadoUC"
        Me.mnuListadoUC.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoUC.Text = "Resumen de la última certificación"
        '
        'mnuListadoFC
        '
        Me.mnuListadoFC.Name = "mnuListadoFC"
        Me.mnuListadoFC.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoFC.Text = "Factura de la última certificación"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(284, 6)
        '
        'mnuListadoPC
        '
        Me.mnuListadoPC.Name = "mnuListadoPC"
        Me.mnuListadoPC.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoPC.Text = "Presupuesto comparativo"
        '
        'mnuListadoRP
        '
        Me.mnuListadoRP.Name = "mnuListadoRP"
        Me.mnuListadoRP.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoRP.Text = "Resumen / Liquidación (comparativo)"
        '
        'mnuListadoCPCT
        '
        Me.mnuListadoCPCT.Name = "mnuListadoCPCT"
        Me.mnuListadoCPCT.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoCPCT.Text = "Comparación de presupuestos"
        Me.mnuListadoCPCT.ToolTipText = "Ayuda: compara los importes de varios ofertas"
        '
        'mnuListadoCT
        '
        Me.mnuListadoCT.Name = "mnuListadoCT"
        Me.mnuListadoCT.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoCT.Text = "Comparación de textos"
        '
        'mnuListadoCO
        '
        Me.mnuListadoCO.Name = "mnuListadoCO"
        Me.mnuListadoCO.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoCO.Text = "Comparativa de ofertas"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(284, 6)
        '
        'mnuListadoDU
        '
        Me.mnuListadoDU.Name = "mnuListadoDU"
        Me.mnuListadoDU.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoDU.Text = "Precios unitarios"
        '
        'mnuListadoDA
        '
        Me.mnuListadoDA.Name = "mnuListadoDA"
        Me.mnuListadoDA.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoDA.Text = "Precios auxiliares"
        '
        'mnuListadoDD
        '
        Me.mnuListadoDD.Name = "mnuListadoDD"
        Me.mnuListadoDD.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoDD.Text = "Precios descompuestos"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(284, 6)
        '
        'mnuListadoPT
        '
        Me.mnuListadoPT.Name = "mnuListadoPT"
        Me.mnuListadoPT.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoPT.Text = "Plan de tiempos"
        '
        'mnuListadoLO
        '
        Me.mnuListadoLO.Name = "mnuListadoLO"
        Me.mnuListadoLO.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoLO.Text = "Observaciones y archivos adjuntos"
        '
        'mnuListadoLI
        '
        Me.mnuListadoLI.Name = "mnuListadoLI"
        Me.mnuListadoLI.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoLI.Text = "Listado de imágenes"
        '
        'mnuListadoIP
        '
        Me.mnuListadoIP.Name = "mnuListadoIP"
        Me.mnuListadoIP.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoIP.Text = "Detalles de la partida actual"
        '
        'mnuListadoAP
        '
        Me.mnuListadoAP.Name = "mnuListadoAP"
        Me.mnuListadoAP.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoAP.Text = "Acta de precio contradictorio"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewSpecial, Me.mnuViewBar1, Me.mnuViewFlechas, Me.mnuViewMostrar, Me.mnuViewOtros, Me.mnuViewBar2, Me.mnuViewOpcionesAuto})
        Me.mnuView.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(36, 20)
        Me.mnuView.Text = "&Ver"
        '
        'mnuViewSpecial
        '
        Me.mnuViewSpecial.Image = CType(resources.GetObject("mnuViewSpecial.Image"), System.Drawing.Image)
        Me.mnuViewSpecial.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuViewSpecial.Name = "mnuViewSpecial"
        Me.mnuViewSpecial.Size = New System.Drawing.Size(242, 28)
        Me.mnuViewSpecial.Text = "Conceptos de la obra"
        '
        'mnuViewBar1
        '
        Me.mnuViewBar1.Name = "mnuViewBar1"
        Me.mnuViewBar1.Size = New System.Drawing.Size(239, 6)
        '
        'mnuViewFlechas
        '
        Me.mnuViewFlechas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewSubir, Me.mnuViewBajar, Me.mnuViewAnterior, Me.mnuViewSiguiente})
        Me.mnuViewFlechas.Name = "mnuViewFlechas"
        Me.mnuViewFlechas.Size = New System.Drawing.Size(242, 28)
        Me.mnuViewFlechas.Text = "Opciones de navegación"
        '
        'mnuViewSubir
        '
        Me.mnuViewSubir.Image = CType(resources.GetObject("mnuViewSubir.Image"), System.Drawing.Image)
        Me.mnuViewSubir.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuViewSubir.Name = "mnuViewSubir"
        Me.mnuViewSubir.Size = New System.Drawing.Size(184, 24)
        Me.mnuViewSubir.Text = "Subir de nivel   ( F9 )"
        '
        'mnuViewBajar
        '
        Me.mnuViewBajar.Image = CType(resources.GetObject("mnuViewBajar.Image"), System.Drawing.Image)
        Me.mnuViewBajar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuViewBajar.Name = "mnuViewBajar"
        Me.mnuViewBajar.Size = New System.Drawing.Size(184, 24)
        Me.mnuViewBajar.Text = "Bajar de nivel  ( F10 )"
        '
        'mnuViewAnterior
        '
        Me.mnuViewAnterior.Image = CType(resources.GetObject("mnuViewAnterior.Image"), System.Drawing.Image)
        Me.mnuViewAnterior.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuViewAnterior.Name = "mnuViewAnterior"
        Me.mnuViewAnterior.Size = New System.Drawing.Size(184, 24)
        Me.mnuViewAnterior.Text = "Ver anterior     ( F11 )"
        '
        'mnuViewSiguiente
        '
        Me.mnuViewSiguiente.Image = CType(resources.GetObject("mnuViewSiguiente.Image"), System.Drawing.Image)
        Me.mnuViewSiguiente.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuViewSiguiente.Name = "mnuViewSiguiente"
        Me.mnuViewSiguiente.Size = New System.Drawing.Size(184, 24)
        Me.mnuViewSiguiente.Text = "Ver siguiente   ( F12 )"
        '
        'mnuViewMostrar
        '
        Me.mnuViewMostrar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewRejillaM, Me.mnuViewRejillaC, Me.mnuViewRejilla2, Me.mnuViewBar0, Me.mnuViewColsTipo, Me.mnuViewColsReal, Me.mnuViewColsCert, Me.mnuViewColsTA, Me.mnuViewBar4, Me.mnuViewArchivosAdjuntos, Me.mnuViewFilasVacias})
        Me.mnuViewMostrar.Name = "mnuViewMostrar"
        Me.mnuViewMostrar.Size = New System.Drawing.Size(242, 28)
        Me.mnuViewMostrar.Text = "Opciones de visualización"
        '
        'mnuViewRejillaM
        '
        Me.mnuViewRejillaM.Name = "mnuViewRejillaM"
        Me.mnuViewRejillaM.Size = New System.Drawing.Size(313, 22)
        Me.mnuViewRejillaM.Text = "Mostrar rejilla mediciones"
        '
        'mnuViewRejillaC
        '
        Me.mnuViewRejillaC.Name = "mnuViewRejillaC"
        Me.mnuViewRejillaC.Size = New System.Drawing.Size(313, 22)
        Me.mnuViewRejillaC.Text = "Mostrar rejilla certificaciones"
        '
        'mnuViewRejilla2
        '
        Me.mnuViewRejilla2.Name = "mnuViewRejilla2"
        Me.mnuViewRejilla2.Size = New System.Drawing.Size(313, 22)
        Me.mnuViewRejilla2.Text = "Mostrar rejilla descomposición"
        '
        'mnuViewBar0
        '
        Me.mnuViewBar0.Name = "mnuViewBar0"
        Me.mnuViewBar0.Size = New System.Drawing.Size(310, 6)
        '
        'mnuViewColsTipo
        '
        Me.mnuViewColsTipo.Name = "mnuViewColsTipo"
        Me.mnuViewColsTipo.Size = New System.Drawing.Size(313, 22)
        Me.mnuViewColsTipo.Text = "Mostrar columnas de presupuesto tipo"
        '
        'mnuViewColsReal
        '
        Me.mnuViewColsReal.Name = "mnuViewColsReal"
        Me.mnuViewColsReal.Size = New System.Drawing.Size(313, 22)
        Me.mnuViewColsReal.Text = "Mostrar columnas de presupuesto real"
        '
        'mnuViewColsCert
        '
        Me.mnuViewColsCert.Name = "mnuViewColsCert"
        Me.mnuViewColsCert.Size = New System.Drawing.Size(313, 22)
        Me.mnuViewColsCert.Text = "Mostrar columnas de presupuesto certificado"
        '
        'mnuViewColsTA
        '
        Me.mnuViewColsTA.Name = "mnuViewColsTA"
        Me.mnuViewColsTA.Size = New System.Drawing.Size(313, 22)
        Me.mnuViewColsTA.Text = "Mostrar columnas texto ampliado"
        '
        'mnuViewBar4
        '
        Me.mnuViewBar4.Name = "mnuViewBar4"
        Me.mnuViewBar4.Size = New System.Drawing.Size(310, 6)
        '
        'mnuViewArchivosAdjuntos
        '
        Me.mnuViewArchivosAdjuntos.Name = "mnuViewArchivosAdjuntos"
        Me.mnuViewArchivosAdjuntos.Size = New System.Drawing.Size(313, 22)
        Me.mnuViewArchivosAdjuntos.Text = "Mostrar archivos adjuntos"
        '
        'mnuViewFilasVacias
        '
        Me.mnuViewFilasVacias.Name = "mnuViewFilasVacias"
        Me.mnuViewFilasVacias.Size = New System.Drawing.Size(313, 22)
        Me.mnuViewFilasVacias.Text = "Rellenar rejillas con filas vacías"
        '
        'mnuViewOtros
        '
        Me.mnuViewOtros.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewBaseFuente, Me.mnuViewTL, Me.mnuViewNotes, Me.mnuViewPlanTiempos, Me.mnuViewSearch})
        Me.mnuViewOtros.Name = "mnuViewOtros"
        Me.mnuViewOtros.Size = New System.Drawing.Size(242, 28)
        Me.mnuViewOtros.Text = "Otras ventanas"
        '
        'mnuViewBaseFuente
        '
        Me.mnuViewBaseFuente.Image = CType(resources.GetObject("mnuViewBaseFuente.Image"), System.Drawing.Image)
        Me.mnuViewBaseFuente.Name = "mnuViewBaseFuente"
        Me.mnuViewBaseFuente.Size = New System.Drawing.Size(231, 22)
        Me.mnuViewBaseFuente.Text = "Ver base fuente"
        '
        'mnuViewTL
        '
        Me.mnuViewTL.Name = "mnuViewTL"
        Me.mnuViewTL.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.mnuViewTL.Size = New System.Drawing.Size(231, 22)
        Me.mnuViewTL.Text = "Ver texto de la partida"
        '
        'mnuViewNotes
        '
        Me.mnuViewNotes.Name = "mnuViewNotes"
        Me.mnuViewNotes.Size = New System.Drawing.Size(231, 22)
        Me.mnuViewNotes.Text = "Ver observaciones"
        '
        'mnuViewPlanTiempos
        '
        Me.mnuViewPlanTiempos.Image = CType(resources.GetObject("mnuViewPlanTiempos.Image"), System.Drawing.Image)
        Me.mnuViewPlanTiempos.Name = "mnuViewPlanTiempos"
        Me.mnuViewPlanTiempos.Size = New System.Drawing.Size(231, 22)
        Me.mnuViewPlanTiempos.Text = "Ver plan de tiempos"
        '
        'mnuViewSearch
        '
        Me.mnuViewSearch.Name = "mnuViewSearch"
        Me.mnuViewSearch.Size = New System.Drawing.Size(231, 22)
        Me.mnuViewSearch.Text = "Ver resultados de la búsqueda"
        '
        'mnuViewBar2
        '
        Me.mnuViewBar2.Name = "mnuViewBar2"
        Me.mnuViewBar2.Size = New System.Drawing.Size(239, 6)
        Me.mnuViewBar2.Visible = False
        '
        'mnuViewOpcionesAuto
        '
        Me.mnuViewOpcionesAuto.Name = "mnuViewOpcionesAuto"
        Me.mnuViewOpcionesAuto.Size = New System.Drawing.Size(242, 28)
        Me.mnuViewOpcionesAuto.Text = "Datos presupuesto automático"
        Me.mnuViewOpcionesAuto.Visible = False
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsAjustarPresupuesto, Me.mnuToolsAplicarBF, Me.mnuToolsBar1, Me.mnuToolsMultiplicarFactor, Me.mnuToolsTransform, Me.mnuToolsDeleteCant, Me.mnuToolsDeleteDPs, Me.mnuToolsDeletePrecios, Me.mnuFileGenerarADs, Me.mnuToolsBar2, Me.mnuToolsCambiarBasePrecios, Me.mnuToolsImportarBaseBC3, Me.mnuBase3, Me.mnuToolsBar3, Me.mnuToolsNextCert})
        Me.mnuTools.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(90, 20)
        Me.mnuTools.Text = "&Herramientas"
        '
        'mnuToolsAjustarPresupuesto
        '
        Me.mnuToolsAjustarPresupuesto.Name = "mnuToolsAjustarPresupuesto"
        Me.mnuToolsAjustarPresupuesto.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsAjustarPresupuesto.Text = "Ajustar presupuesto (a otra cifra)"
        '
        'mnuToolsAplicarBF
        '
        Me.mnuToolsAplicarBF.Name = "mnuToolsAplicarBF"
        Me.mnuToolsAplicarBF.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsAplicarBF.Text = "Aplicar datos de base fuente"
        '
        'mnuToolsBar1
        '
        Me.mnuToolsBar1.Name = "mnuToolsBar1"
        Me.mnuToolsBar1.Size = New System.Drawing.Size(267, 6)
        '
        'mnuToolsMultiplicarFactor
        '
        Me.mnuToolsMultiplicarFactor.Name = "mnuToolsMultiplicarFactor"
        Me.mnuToolsMultiplicarFactor.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsMultiplicarFactor.Text = "Multiplicar precios (por un factor)"
        '
        'mnuToolsTransform
        '
        Me.mnuToolsTransform.Name = "mnuToolsTransform"
        Me.mnuToolsTransform.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsTransform.Text = "Transformar cantidades ..."
        '
        'mnuToolsDeleteCant
        '
        Me.mnuToolsDeleteCant.Name = "mnuToolsDeleteCant"
        Me.mnuToolsDeleteCant.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsDeleteCant.Text = "Eliminar cantidades ..."
        '
        'mnuToolsDeleteDPs
        '
        Me.mnuToolsDeleteDPs.Name = "mnuToolsDeleteDPs"
        Me.mnuToolsDeleteDPs.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsDeleteDPs.Text = "Eliminar descomposiciones ..."
        '
        'mnuToolsDeletePrecios
        '
        Me.mnuToolsDeletePrecios.Name = "mnuToolsDeletePrecios"
        Me.mnuToolsDeletePrecios.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsDeletePrecios.Text = "Eliminar precios (presupuesto ciego)"
        '
        'mnuFileGenerarADs
        '
        Me.mnuFileGenerarADs.Name = "mnuFileGenerarADs"
        Me.mnuFileGenerarADs.Size = New System.Drawing.Size(270, 26)
        Me.mnuFileGenerarADs.Text = "Generar archivos adjuntos"
        '
        'mnuToolsBar2
        '
        Me.mnuToolsBar2.Name = "mnuToolsBar2"
        Me.mnuToolsBar2.Size = New System.Drawing.Size(267, 6)
        '
        'mnuToolsCambiarBasePrecios
        '
        Me.mnuToolsCambiarBasePrecios.Name = "mnuToolsCambiarBasePrecios"
        Me.mnuToolsCambiarBasePrecios.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsCambiarBasePrecios.Text = "Cambiar base fuente"
        '
        'mnuToolsImportarBaseBC3
        '
        Me.mnuToolsImportarBaseBC3.Image = CType(resources.GetObject("mnuToolsImportarBaseBC3.Image"), System.Drawing.Image)
        Me.mnuToolsImportarBaseBC3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuToolsImportarBaseBC3.Name = "mnuToolsImportarBaseBC3"
        Me.mnuToolsImportarBaseBC3.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsImportarBaseBC3.Text = "Importar base de precios en BC3"
        '
        'mnuBase3
        '
        Me.mnuBase3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBase3Editar, Me.mnuBase3EnviarSeleccion, Me.mnuBase3EnviarTodo, Me.mnuBase3EnviarAA, Me.mnuBase3Visualizar, Me.mnuBase3Configurar})
        Me.mnuBase3.Name = "mnuBase3"
        Me.mnuBase3.Size = New System.Drawing.Size(270, 26)
        Me.mnuBase3.Text = "PREOC"
        '
        'mnuBase3Editar
        '
        Me.mnuBase3Editar.Name = "mnuBase3Editar"
        Me.mnuBase3Editar.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase3Editar.Text = "Editar base de precios"
        '
        'mnuBase3EnviarSeleccion
        '
        Me.mnuBase3EnviarSeleccion.Name = "mnuBase3EnviarSeleccion"
        Me.mnuBase3EnviarSeleccion.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase3EnviarSeleccion.Text = "Enviar partidas seleccionadas"
        '
        'mnuBase3EnviarTodo
        '
        Me.mnuBase3EnviarTodo.Name = "mnuBase3EnviarTodo"
        Me.mnuBase3EnviarTodo.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase3EnviarTodo.Text = "Enviar todas las partidas nuevas"
        '
        'mnuBase3EnviarAA
        '
        Me.mnuBase3EnviarAA.Name = "mnuBase3EnviarAA"
        Me.mnuBase3EnviarAA.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase3EnviarAA.Text = "Enviar archivos adjuntos"
        '
        'mnuBase3Visualizar
        '
        Me.mnuBase3Visualizar.Name = "mnuBase3Visualizar"
        Me.mnuBase3Visualizar.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase3Visualizar.Text = "Visualizar base de precios"
        '
        'mnuBase3Configurar
        '
        Me.mnuBase3Configurar.Name = "mnuBase3Configurar"
        Me.mnuBase3Configurar.Size = New System.Drawing.Size(240, 22)
        Me.mnuBase3Configurar.Text = "Configuración de la base"
        '
        'mnuToolsBar3
        '
        Me.mnuToolsBar3.Name = "mnuToolsBar3"
        Me.mnuToolsBar3.Size = New System.Drawing.Size(267, 6)
        '
        'mnuToolsNextCert
        '
        Me.mnuToolsNextCert.Name = "mnuToolsNextCert"
        Me.mnuToolsNextCert.Size = New System.Drawing.Size(270, 26)
        Me.mnuToolsNextCert.Text = "Siguiente certificación"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "PREOC - Automáticos ONLINE"
        '
        'lblPorcentaje
        '
        Me.lblPorcentaje.AutoSize = True
        Me.lblPorcentaje.BackColor = System.Drawing.Color.Transparent
        Me.lblPorcentaje.Font = New System.Drawing.Font("Tahoma", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPorcentaje.Location = New System.Drawing.Point(122, 112)
        Me.lblPorcentaje.Name = "lblPorcentaje"
        Me.lblPorcentaje.Size = New System.Drawing.Size(12, 8)
        Me.lblPorcentaje.TabIndex = 27
        Me.lblPorcentaje.Text = "%"
        Me.lblPorcentaje.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.lblVersion.ForeColor = System.Drawing.Color.Maroon
        Me.lblVersion.Location = New System.Drawing.Point(350, 124)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(52, 13)
        Me.lblVersion.TabIndex = 29
        Me.lblVersion.Text = "lblVersion"
        Me.lblVersion.Visible = False
        '
        'tsBusqueda
        '
        Me.tsBusqueda.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.tsBusqueda.Dock = System.Windows.Forms.DockStyle.None
        Me.tsBusqueda.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBusqueda.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripLabel2, Me.tsbBuscar})
        Me.tsBusqueda.Location = New System.Drawing.Point(749, 24)
        Me.tsBusqueda.Name = "tsBusqueda"
        Me.tsBusqueda.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsBusqueda.Size = New System.Drawing.Size(120, 25)
        Me.tsBusqueda.TabIndex = 31
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.AutoSize = False
        Me.ToolStripLabel1.Enabled = False
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(90, 22)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.AutoSize = False
        Me.ToolStripLabel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(4, 22)
        '
        'tsbBuscar
        '
        Me.tsbBuscar.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.tsbBuscar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbBuscar.Image = CType(resources.GetObject("tsbBuscar.Image"), System.Drawing.Image)
        Me.tsbBuscar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbBuscar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBuscar.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.tsbBuscar.Name = "tsbBuscar"
        Me.tsbBuscar.Size = New System.Drawing.Size(23, 23)
        Me.tsbBuscar.Text = "Buscar en el presupuesto"
        '
        'ttInfo
        '
        Me.ttInfo.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'btCerrar
        '
        Me.btCerrar.AccessibleDescription = ""
        Me.btCerrar.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.btCerrar.Image = CType(resources.GetObject("btCerrar.Image"), System.Drawing.Image)
        Me.btCerrar.Location = New System.Drawing.Point(3, 3)
        Me.btCerrar.Name = "btCerrar"
        Me.btCerrar.Size = New System.Drawing.Size(21, 21)
        Me.btCerrar.TabIndex = 37
        Me.ttInfo.SetToolTip(Me.btCerrar, "Cerrar el presupuesto")
        Me.btCerrar.UseVisualStyleBackColor = False
        '
        'btShowHideAdds
        '
        Me.btShowHideAdds.AccessibleDescription = ""
        Me.btShowHideAdds.BackColor = System.Drawing.Color.Transparent
        Me.btShowHideAdds.Image = CType(resources.GetObject("btShowHideAdds.Image"), System.Drawing.Image)
        Me.btShowHideAdds.Location = New System.Drawing.Point(3, 3)
        Me.btShowHideAdds.Name = "btShowHideAdds"
        Me.btShowHideAdds.Size = New System.Drawing.Size(22, 22)
        Me.btShowHideAdds.TabIndex = 37
        Me.ttInfo.SetToolTip(Me.btShowHideAdds, "Mostar/ocultar archivos adjuntos")
        Me.btShowHideAdds.UseVisualStyleBackColor = False
        '
        'panelInfo
        '
        Me.panelInfo.Controls.Add(Me.TextBox1)
        Me.panelInfo.Controls.Add(Me.btCerrarInfo)
        Me.panelInfo.Controls.Add(Me.tbInfo)
        Me.panelInfo.Location = New System.Drawing.Point(622, 199)
        Me.panelInfo.Name = "panelInfo"
        Me.panelInfo.Size = New System.Drawing.Size(158, 41)
        Me.panelInfo.TabIndex = 33
        Me.panelInfo.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Info
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(5, 1)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(138, 14)
        Me.TextBox1.TabIndex = 2
        Me.TextBox1.Text = "¿Sabía que ..."
        '
        'btCerrarInfo
        '
        Me.btCerrarInfo.BackColor = System.Drawing.SystemColors.Info
        Me.btCerrarInfo.FlatAppearance.BorderSize = 0
        Me.btCerrarInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btCerrarInfo.Image = CType(resources.GetObject("btCerrarInfo.Image"), System.Drawing.Image)
        Me.btCerrarInfo.Location = New System.Drawing.Point(141, 1)
        Me.btCerrarInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.btCerrarInfo.Name = "btCerrarInfo"
        Me.btCerrarInfo.Size = New System.Drawing.Size(16, 16)
        Me.btCerrarInfo.TabIndex = 1
        Me.btCerrarInfo.UseVisualStyleBackColor = False
        '
        'tbInfo
        '
        Me.tbInfo.BackColor = System.Drawing.SystemColors.Info
        Me.tbInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbInfo.Location = New System.Drawing.Point(0, 0)
        Me.tbInfo.Multiline = True
        Me.tbInfo.Name = "tbInfo"
        Me.tbInfo.Size = New System.Drawing.Size(157, 41)
        Me.tbInfo.TabIndex = 0
        '
        'timerInfo
        '
        '
        'btConceptos
        '
        Me.btConceptos.Image = CType(resources.GetObject("btConceptos.Image"), System.Drawing.Image)
        Me.btConceptos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btConceptos.Location = New System.Drawing.Point(427, 187)
        Me.btConceptos.Name = "btConceptos"
        Me.btConceptos.Size = New System.Drawing.Size(109, 27)
        Me.btConceptos.TabIndex = 35
        Me.btConceptos.Text = "Ver conceptos"
        Me.btConceptos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btConceptos.UseVisualStyleBackColor = True
        Me.btConceptos.Visible = False
        '
        'mnuDALRODEX_webCapitulos
        '
        Me.mnuDALRODEX_webCapitulos.Name = "mnuDALRODEX_webCapitulos"
        Me.mnuDALRODEX_webCapitulos.Size = New System.Drawing.Size(164, 22)
        Me.mnuDALRODEX_webCapitulos.Text = "Tabla ""capitulos"""
        '
        'mnuDALRODEX_webPartidas
        '
        Me.mnuDALRODEX_webPartidas.Name = "mnuDALRODEX_webPartidas"
        Me.mnuDALRODEX_webPartidas.Size = New System.Drawing.Size(164, 22)
        Me.mnuDALRODEX_webPartidas.Text = "Tabla ""partidas"""
        '
        'mnuDALRODEX_webConceptos
        '
        Me.mnuDALRODEX_webConceptos.Name = "mnuDALRODEX_webConceptos"
        Me.mnuDALRODEX_webConceptos.Size = New System.Drawing.Size(207, 22)
        Me.mnuDALRODEX_webConceptos.Text = "Tabla ""conceptos"""
        '
        'mnuDALRODEX_webDescomposiciones
        '
        Me.mnuDALRODEX_webDescomposiciones.Name = "mnuDALRODEX_webDescomposiciones"
        Me.mnuDALRODEX_webDescomposiciones.Size = New System.Drawing.Size(207, 22)
        Me.mnuDALRODEX_webDescomposiciones.Text = "Tabla ""descomposiciones"""
        '
        'panelCerrar
        '
        Me.panelCerrar.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.panelCerrar.Controls.Add(Me.btCerrar)
        Me.panelCerrar.Location = New System.Drawing.Point(908, 0)
        Me.panelCerrar.Name = "panelCerrar"
        Me.panelCerrar.Size = New System.Drawing.Size(27, 27)
        Me.panelCerrar.TabIndex = 38
        Me.panelCerrar.Visible = False
        '
        'fbdDestino
        '
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'lblCodigoCatalogo
        '
        Me.lblCodigoCatalogo.AutoSize = True
        Me.lblCodigoCatalogo.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.lblCodigoCatalogo.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblCodigoCatalogo.Location = New System.Drawing.Point(508, 94)
        Me.lblCodigoCatalogo.Name = "lblCodigoCatalogo"
        Me.lblCodigoCatalogo.Size = New System.Drawing.Size(38, 13)
        Me.lblCodigoCatalogo.TabIndex = 40
        Me.lblCodigoCatalogo.Text = "Label1"
        Me.lblCodigoCatalogo.Visible = False
        '
        'btVerPruebas
        '
        Me.btVerPruebas.Image = CType(resources.GetObject("btVerPruebas.Image"), System.Drawing.Image)
        Me.btVerPruebas.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btVerPruebas.Location = New System.Drawing.Point(443, 238)
        Me.btVerPruebas.Name = "btVerPruebas"
        Me.btVerPruebas.Size = New System.Drawing.Size(93, 27)
        Me.btVerPruebas.TabIndex = 42
        Me.btVerPruebas.Text = "Ver errores"
        Me.btVerPruebas.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btVerPruebas.UseVisualStyleBackColor = True
        Me.btVerPruebas.Visible = False
        '
        'Timer2
        '
        Me.Timer2.Interval = 60000
        '
        'NotifyIcon2
        '
        Me.NotifyIcon2.Icon = CType(resources.GetObject("NotifyIcon2.Icon"), System.Drawing.Icon)
        Me.NotifyIcon2.Text = "Leyendo peticiones automáticos"
        '
        'NotifyIcon3
        '
        Me.NotifyIcon3.Icon = CType(resources.GetObject("NotifyIcon3.Icon"), System.Drawing.Icon)
        Me.NotifyIcon3.Text = "Leyendo peticiones automáticos"
        '
        'panelAA
        '
        Me.panelAA.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.panelAA.Controls.Add(Me.btShowHideAdds)
        Me.panelAA.Location = New System.Drawing.Point(962, 19)
        Me.panelAA.Name = "panelAA"
        Me.panelAA.Size = New System.Drawing.Size(27, 27)
        Me.panelAA.TabIndex = 44
        '
        'Timer4
        '
        Me.Timer4.Enabled = True
        Me.Timer4.Interval = 600000
        '
        'mnuListadoLC
        '
        Me.mnuListadoLC.Name = "mnuListadoLC"
        Me.mnuListadoLC.Size = New System.Drawing.Size(287, 22)
        Me.mnuListadoLC.Text = "Listado conjunto resumen + mediciones"
        '
        'frmMain
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(990, 430)
        Me.Controls.Add(Me.panelAA)
        Me.Controls.Add(Me.btVerPruebas)
        Me.Controls.Add(Me.lblCodigoCatalogo)
        Me.Controls.Add(Me.panelCerrar)
        Me.Controls.Add(Me.btConceptos)
        Me.Controls.Add(Me.panelInfo)
        Me.Controls.Add(Me.tbBusqueda)
        Me.Controls.Add(Me.tsBusqueda)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblPorcentaje)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.tsBotones)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ssBarraEstado)
        Me.Controls.Add(Me.msMainMenu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.Text = "NORNEDOR"
        Me.tsBotones.ResumeLayout(False)
        Me.tsBotones.PerformLayout()
        Me.ssBarraEstado.ResumeLayout(False)
        Me.ssBarraEstado.PerformLayout()
        Me.msMainMenu.ResumeLayout(False)
        Me.msMainMenu.PerformLayout()
        Me.tsBusqueda.ResumeLayout(False)
        Me.tsBusqueda.PerformLayout()
        Me.panelInfo.ResumeLayout(False)
        Me.panelInfo.PerformLayout()
        Me.panelCerrar.ResumeLayout(False)
        Me.panelAA.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
