Partial Class frmViewBase
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewBase))
        Me.tvPrecios = New System.Windows.Forms.TreeView
        Me.mnuOpcionesBase = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOpcionesBaseEnviar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesBaseEnviarDP = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesBaseEnviarAdjuntos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesBaseAbrirCarpeta = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesBaseAbrirPrecioP = New System.Windows.Forms.ToolStripMenuItem
        Me.tsPrecios = New System.Windows.Forms.ToolStrip
        Me.tsbSpace0 = New System.Windows.Forms.ToolStripButton
        Me.btInsertar1 = New System.Windows.Forms.ToolStripButton
        Me.tsbSpace1 = New System.Windows.Forms.ToolStripButton
        Me.btInsertar2 = New System.Windows.Forms.ToolStripButton
        Me.tsbSpace2 = New System.Windows.Forms.ToolStripButton
        Me.tss0 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbSpace3 = New System.Windows.Forms.ToolStripButton
        Me.tsbSpace4 = New System.Windows.Forms.ToolStripButton
        Me.btWebPELVORO = New System.Windows.Forms.ToolStripButton
        Me.tsbSpace6 = New System.Windows.Forms.ToolStripButton
        Me.btWebNORNEDOR = New System.Windows.Forms.ToolStripButton
        Me.tsbSpace7 = New System.Windows.Forms.ToolStripButton
        Me.tss2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbSpace8 = New System.Windows.Forms.ToolStripButton
        Me.tsbPrecioP = New System.Windows.Forms.ToolStripButton
        Me.tslEspacio = New System.Windows.Forms.ToolStripLabel
        Me.tbspBusqueda = New System.Windows.Forms.ToolStripTextBox
        Me.btBuscar = New System.Windows.Forms.ToolStripButton
        Me.btAnterior = New System.Windows.Forms.ToolStripButton
        Me.tslPagina = New System.Windows.Forms.ToolStripLabel
        Me.btSiguiente = New System.Windows.Forms.ToolStripButton
        Me.btCerrarBusqueda = New System.Windows.Forms.ToolStripButton
        Me.ofdPrecios = New System.Windows.Forms.OpenFileDialog
        Me.tbBusqueda = New System.Windows.Forms.TextBox
        Me.tvBusqueda = New System.Windows.Forms.TreeView
        Me.tvConceptos = New System.Windows.Forms.TreeView
        Me.flpBotones = New System.Windows.Forms.FlowLayoutPanel
        Me.tsBotones = New System.Windows.Forms.ToolStrip
        Me.tsbCerrar = New System.Windows.Forms.ToolStripButton
        Me.tsbMaximizar = New System.Windows.Forms.ToolStripButton
        Me.tsbRestaurar = New System.Windows.Forms.ToolStripButton
        Me.tsbAdjuntos = New System.Windows.Forms.ToolStripButton
        Me.gbImagen = New System.Windows.Forms.GroupBox
        Me.btAbrirImagen = New System.Windows.Forms.Button
        Me.lbPosition = New System.Windows.Forms.Label
        Me.btImgAnterior = New System.Windows.Forms.Button
        Me.btImgSiguiente = New System.Windows.Forms.Button
        Me.wbImagenes = New System.Windows.Forms.WebBrowser
        Me.gbAdjuntos = New System.Windows.Forms.GroupBox
        Me.pbAA2 = New System.Windows.Forms.PictureBox
        Me.pbAA = New System.Windows.Forms.PictureBox
        Me.tvAdjuntos = New System.Windows.Forms.TreeView
        Me.mnuOpcionesAA = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOpcionesAA_Abrir = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesAA_Adjuntar = New System.Windows.Forms.ToolStripMenuItem
        Me.ilAsociados = New System.Windows.Forms.ImageList(Me.components)
        Me.Button2 = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuOpcionesBase.SuspendLayout()
        Me.tsPrecios.SuspendLayout()
        Me.flpBotones.SuspendLayout()
        Me.tsBotones.SuspendLayout()
        Me.gbImagen.SuspendLayout()
        Me.gbAdjuntos.SuspendLayout()
        CType(Me.pbAA2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuOpcionesAA.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvPrecios
        '
        Me.tvPrecios.ContextMenuStrip = Me.mnuOpcionesBase
        Me.tvPrecios.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvPrecios.Location = New System.Drawing.Point(12, 12)
        Me.tvPrecios.Name = "tvPrecios"
        Me.tvPrecios.Size = New System.Drawing.Size(531, 192)
        Me.tvPrecios.TabIndex = 0
        '
        'mnuOpcionesBase
        '
        Me.mnuOpcionesBase.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpcionesBaseEnviar, Me.mnuOpcionesBaseEnviarDP, Me.mnuOpcionesBaseEnviarAdjuntos, Me.mnuOpcionesBaseAbrirCarpeta, Me.mnuOpcionesBaseAbrirPrecioP})
        Me.mnuOpcionesBase.Name = "mnuOpcionesBase"
        Me.mnuOpcionesBase.Size = New System.Drawing.Size(325, 114)
        '
        'mnuOpcionesBaseEnviar
        '
        Me.mnuOpcionesBaseEnviar.Name = "mnuOpcionesBaseEnviar"
        Me.mnuOpcionesBaseEnviar.Size = New System.Drawing.Size(324, 22)
        Me.mnuOpcionesBaseEnviar.Text = "Enviar al presupuesto"
        '
        'mnuOpcionesBaseEnviarDP
        '
        Me.mnuOpcionesBaseEnviarDP.Name = "mnuOpcionesBaseEnviarDP"
        Me.mnuOpcionesBaseEnviarDP.Size = New System.Drawing.Size(324, 22)
        Me.mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición actual"
        '
        'mnuOpcionesBaseEnviarAdjuntos
        '
        Me.mnuOpcionesBaseEnviarAdjuntos.Name = "mnuOpcionesBaseEnviarAdjuntos"
        Me.mnuOpcionesBaseEnviarAdjuntos.Size = New System.Drawing.Size(324, 22)
        Me.mnuOpcionesBaseEnviarAdjuntos.Text = "Enviar con archivos adjuntos"
        '
        'mnuOpcionesBaseAbrirCarpeta
        '
        Me.mnuOpcionesBaseAbrirCarpeta.Name = "mnuOpcionesBaseAbrirCarpeta"
        Me.mnuOpcionesBaseAbrirCarpeta.Size = New System.Drawing.Size(324, 22)
        Me.mnuOpcionesBaseAbrirCarpeta.Text = "Abrir carpeta contenedora de archivos adjuntos"
        '
        'mnuOpcionesBaseAbrirPrecioP
        '
        Me.mnuOpcionesBaseAbrirPrecioP.Name = "mnuOpcionesBaseAbrirPrecioP"
        Me.mnuOpcionesBaseAbrirPrecioP.Size = New System.Drawing.Size(324, 22)
        Me.mnuOpcionesBaseAbrirPrecioP.Text = "Abrir precio paramétrico"
        Me.mnuOpcionesBaseAbrirPrecioP.Visible = False
        '
        'tsPrecios
        '
        Me.tsPrecios.AutoSize = False
        Me.tsPrecios.BackColor = System.Drawing.Color.LightSteelBlue
        Me.tsPrecios.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsPrecios.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsPrecios.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsPrecios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSpace0, Me.btInsertar1, Me.tsbSpace1, Me.btInsertar2, Me.tsbSpace2, Me.tss0, Me.tsbSpace3, Me.tsbSpace4, Me.btWebPELVORO, Me.tsbSpace6, Me.btWebNORNEDOR, Me.tsbSpace7, Me.tss2, Me.tsbSpace8, Me.tsbPrecioP, Me.tslEspacio, Me.tbspBusqueda, Me.btBuscar, Me.btAnterior, Me.tslPagina, Me.btSiguiente, Me.btCerrarBusqueda})
        Me.tsPrecios.Location = New System.Drawing.Point(0, 402)
        Me.tsPrecios.Name = "tsPrecios"
        Me.tsPrecios.Size = New System.Drawing.Size(792, 30)
        Me.tsPrecios.TabIndex = 1
        '
        'tsbSpace0
        '
        Me.tsbSpace0.AutoSize = False
        Me.tsbSpace0.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSpace0.Enabled = False
        Me.tsbSpace0.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSpace0.Name = "tsbSpace0"
        Me.tsbSpace0.Size = New System.Drawing.Size(10, 27)
        Me.tsbSpace0.Text = "ToolStripButton1"
        Me.tsbSpace0.ToolTipText = " "
        '
        'btInsertar1
        '
        Me.btInsertar1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btInsertar1.Image = CType(resources.GetObject("btInsertar1.Image"), System.Drawing.Image)
        Me.btInsertar1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btInsertar1.Name = "btInsertar1"
        Me.btInsertar1.Size = New System.Drawing.Size(24, 27)
        Me.btInsertar1.Text = "Insertar en el capítulo actual"
        '
        'tsbSpace1
        '
        Me.tsbSpace1.AutoSize = False
        Me.tsbSpace1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSpace1.Enabled = False
        Me.tsbSpace1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSpace1.Name = "tsbSpace1"
        Me.tsbSpace1.Size = New System.Drawing.Size(10, 27)
        Me.tsbSpace1.Text = "ToolStripButton1"
        Me.tsbSpace1.ToolTipText = " "
        '
        'btInsertar2
        '
        Me.btInsertar2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btInsertar2.Image = CType(resources.GetObject("btInsertar2.Image"), System.Drawing.Image)
        Me.btInsertar2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btInsertar2.Name = "btInsertar2"
        Me.btInsertar2.Size = New System.Drawing.Size(24, 27)
        Me.btInsertar2.Text = "Insertar en la descomposición actual"
        '
        'tsbSpace2
        '
        Me.tsbSpace2.AutoSize = False
        Me.tsbSpace2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSpace2.Enabled = False
        Me.tsbSpace2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSpace2.Name = "tsbSpace2"
        Me.tsbSpace2.Size = New System.Drawing.Size(10, 27)
        Me.tsbSpace2.Text = "ToolStripButton1"
        Me.tsbSpace2.ToolTipText = " "
        '
        'tss0
        '
        Me.tss0.Name = "tss0"
        Me.tss0.Size = New System.Drawing.Size(6, 30)
        '
        'tsbSpace3
        '
        Me.tsbSpace3.AutoSize = False
        Me.tsbSpace3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSpace3.Enabled = False
        Me.tsbSpace3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSpace3.Name = "tsbSpace3"
        Me.tsbSpace3.Size = New System.Drawing.Size(10, 27)
        Me.tsbSpace3.Text = "ToolStripButton1"
        Me.tsbSpace3.ToolTipText = " "
        '
        'tsbSpace4
        '
        Me.tsbSpace4.AutoSize = False
        Me.tsbSpace4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSpace4.Enabled = False
        Me.tsbSpace4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSpace4.Name = "tsbSpace4"
        Me.tsbSpace4.Size = New System.Drawing.Size(10, 27)
        Me.tsbSpace4.Text = "ToolStripButton1"
        Me.tsbSpace4.ToolTipText = " "
        '
        'btWebPELVORO
        '
        Me.btWebPELVORO.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btWebPELVORO.Image = CType(resources.GetObject("btWebPELVORO.Image"), System.Drawing.Image)
        Me.btWebPELVORO.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btWebPELVORO.Name = "btWebPELVORO"
        Me.btWebPELVORO.Size = New System.Drawing.Size(24, 27)
        Me.btWebPELVORO.Text = "www.editorial.example"
        '
        'tsbSpace6
        '
        Me.tsbSpace6.AutoSize = False
        Me.tsbSpace6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSpace6.Enabled = False
        Me.tsbSpace6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSpace6.Name = "tsbSpace6"
        Me.tsbSpace6.Size = New System.Drawing.Size(10, 27)
        Me.tsbSpace6.Text = "ToolStripButton1"
        Me.tsbSpace6.ToolTipText = " "
        '
        'btWebNORNEDOR
        '
        Me.btWebNORNEDOR.AutoSize = False
        Me.btWebNORNEDOR.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btWebNORNEDOR.Image = CType(resources.GetObject("btWebNORNEDOR.Image"), System.Drawing.Image)
        Me.btWebNORNEDOR.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btWebNORNEDOR.Name = "btWebNORNEDOR"
        Me.btWebNORNEDOR.Size = New System.Drawing.Size(27, 27)
        Me.btWebNORNEDOR.Text = "Ver sección fotos en la web"
        '
        'tsbSpace7
        '
        Me.tsbSpace7.AutoSize = False
        Me.tsbSpace7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSpace7.Enabled = False
        Me.tsbSpace7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSpace7.Name = "tsbSpace7"
        Me.tsbSpace7.Size = New System.Drawing.Size(10, 27)
        Me.tsbSpace7.Text = "ToolStripButton1"
        Me.tsbSpace7.ToolTipText = " "
        '
        'tss2
        '
        Me.tss2.Name = "tss2"
        Me.tss2.Size = New System.Drawing.Size(6, 30)
        '
        'tsbSpace8
        '
        Me.tsbSpace8.AutoSize = False
        Me.tsbSpace8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSpace8.Enabled = False
        Me.tsbSpace8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSpace8.Name = "tsbSpace8"
        Me.tsbSpace8.Size = New System.Drawing.Size(10, 27)
        Me.tsbSpace8.Text = "ToolStripButton1"
        Me.tsbSpace8.ToolTipText = " "
        '
        'tsbPrecioP
        '
        Me.tsbPrecioP.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPrecioP.Image = CType(resources.GetObject("tsbPrecioP.Image"), System.Drawing.Image)
        Me.tsbPrecioP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrecioP.Name = "tsbPrecioP"
        Me.tsbPrecioP.Size = New System.Drawing.Size(24, 27)
        Me.tsbPrecioP.Text = "Abrir precio paramétrico"
        Me.tsbPrecioP.Visible = False
        '
        'tslEspacio
        '
        Me.tslEspacio.AutoSize = False
        Me.tslEspacio.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.tslEspacio.Name = "tslEspacio"
        Me.tslEspacio.Size = New System.Drawing.Size(100, 27)
        Me.tslEspacio.Text = "                                                  "
        Me.tslEspacio.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbspBusqueda
        '
        Me.tbspBusqueda.AutoSize = False
        Me.tbspBusqueda.Enabled = False
        Me.tbspBusqueda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbspBusqueda.Name = "tbspBusqueda"
        Me.tbspBusqueda.Size = New System.Drawing.Size(100, 21)
        '
        'btBuscar
        '
        Me.btBuscar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btBuscar.Image = CType(resources.GetObject("btBuscar.Image"), System.Drawing.Image)
        Me.btBuscar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btBuscar.Name = "btBuscar"
        Me.btBuscar.Size = New System.Drawing.Size(24, 27)
        Me.btBuscar.Text = "Buscar en la base de precios"
        '
        'btAnterior
        '
        Me.btAnterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btAnterior.Image = CType(resources.GetObject("btAnterior.Image"), System.Drawing.Image)
        Me.btAnterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btAnterior.Name = "btAnterior"
        Me.btAnterior.Size = New System.Drawing.Size(24, 27)
        Me.btAnterior.Text = "Página anterior"
        Me.btAnterior.Visible = False
        '
        'tslPagina
        '
        Me.tslPagina.Name = "tslPagina"
        Me.tslPagina.Size = New System.Drawing.Size(77, 27)
        Me.tslPagina.Text = "Página 1 de 3"
        Me.tslPagina.Visible = False
        '
        'btSiguiente
        '
        Me.btSiguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btSiguiente.Image = CType(resources.GetObject("btSiguiente.Image"), System.Drawing.Image)
        Me.btSiguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btSiguiente.Name = "btSiguiente"
        Me.btSiguiente.Size = New System.Drawing.Size(24, 27)
        Me.btSiguiente.Text = "Página siguiente"
        Me.btSiguiente.Visible = False
        '
        'btCerrarBusqueda
        '
        Me.btCerrarBusqueda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btCerrarBusqueda.Image = CType(resources.GetObject("btCerrarBusqueda.Image"), System.Drawing.Image)
        Me.btCerrarBusqueda.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btCerrarBusqueda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btCerrarBusqueda.Name = "btCerrarBusqueda"
        Me.btCerrarBusqueda.Size = New System.Drawing.Size(23, 27)
        Me.btCerrarBusqueda.Text = "Cerrar búsqueda"
        Me.btCerrarBusqueda.Visible = False
        '
        'ofdPrecios
        '
        Me.ofdPrecios.FileName = "OpenFileDialog1"
        '
        'tbBusqueda
        '
        Me.tbBusqueda.Location = New System.Drawing.Point(433, 210)
        Me.tbBusqueda.Name = "tbBusqueda"
        Me.tbBusqueda.Size = New System.Drawing.Size(100, 21)
        Me.tbBusqueda.TabIndex = 24
        '
        'tvBusqueda
        '
        Me.tvBusqueda.BackColor = System.Drawing.Color.Gainsboro
        Me.tvBusqueda.Location = New System.Drawing.Point(72, 95)
        Me.tvBusqueda.Name = "tvBusqueda"
        Me.tvBusqueda.ShowNodeToolTips = True
        Me.tvBusqueda.Size = New System.Drawing.Size(143, 119)
        Me.tvBusqueda.TabIndex = 27
        Me.tvBusqueda.Visible = False
        '
        'tvConceptos
        '
        Me.tvConceptos.BackColor = System.Drawing.Color.Gainsboro
        Me.tvConceptos.Location = New System.Drawing.Point(244, 95)
        Me.tvConceptos.Name = "tvConceptos"
        Me.tvConceptos.ShowNodeToolTips = True
        Me.tvConceptos.Size = New System.Drawing.Size(143, 119)
        Me.tvConceptos.TabIndex = 28
        Me.tvConceptos.Visible = False
        '
        'flpBotones
        '
        Me.flpBotones.BackColor = System.Drawing.Color.White
        Me.flpBotones.Controls.Add(Me.tsBotones)
        Me.flpBotones.Location = New System.Drawing.Point(289, 291)
        Me.flpBotones.Name = "flpBotones"
        Me.flpBotones.Size = New System.Drawing.Size(26, 78)
        Me.flpBotones.TabIndex = 29
        '
        'tsBotones
        '
        Me.tsBotones.BackColor = System.Drawing.Color.Transparent
        Me.tsBotones.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsBotones.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBotones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCerrar, Me.tsbMaximizar, Me.tsbRestaurar, Me.tsbAdjuntos})
        Me.tsBotones.Location = New System.Drawing.Point(0, 0)
        Me.tsBotones.Name = "tsBotones"
        Me.tsBotones.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsBotones.Size = New System.Drawing.Size(25, 83)
        Me.tsBotones.TabIndex = 0
        Me.tsBotones.Text = "ToolStrip1"
        '
        'tsbCerrar
        '
        Me.tsbCerrar.AutoSize = False
        Me.tsbCerrar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCerrar.Image = CType(resources.GetObject("tsbCerrar.Image"), System.Drawing.Image)
        Me.tsbCerrar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCerrar.Name = "tsbCerrar"
        Me.tsbCerrar.Size = New System.Drawing.Size(24, 24)
        Me.tsbCerrar.Text = "Cerrar ventana"
        '
        'tsbMaximizar
        '
        Me.tsbMaximizar.AutoSize = False
        Me.tsbMaximizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMaximizar.Image = CType(resources.GetObject("tsbMaximizar.Image"), System.Drawing.Image)
        Me.tsbMaximizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMaximizar.Name = "tsbMaximizar"
        Me.tsbMaximizar.Size = New System.Drawing.Size(24, 24)
        Me.tsbMaximizar.Text = "Maximizar"
        '
        'tsbRestaurar
        '
        Me.tsbRestaurar.AutoSize = False
        Me.tsbRestaurar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRestaurar.Image = CType(resources.GetObject("tsbRestaurar.Image"), System.Drawing.Image)
        Me.tsbRestaurar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRestaurar.Name = "tsbRestaurar"
        Me.tsbRestaurar.Size = New System.Drawing.Size(24, 24)
        Me.tsbRestaurar.Text = "Restaurar"
        Me.tsbRestaurar.Visible = False
        '
        'tsbAdjuntos
        '
        Me.tsbAdjuntos.AutoSize = False
        Me.tsbAdjuntos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAdjuntos.Image = CType(resources.GetObject("tsbAdjuntos.Image"), System.Drawing.Image)
        Me.tsbAdjuntos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAdjuntos.Name = "tsbAdjuntos"
        Me.tsbAdjuntos.Size = New System.Drawing.Size(24, 24)
        Me.tsbAdjuntos.Text = "Mostrar adjuntos"
        Me.tsbAdjuntos.ToolTipText = "Mostrar / ocultar adjuntos"
        '
        'gbImagen
        '
        Me.gbImagen.BackColor = System.Drawing.Color.White
        Me.gbImagen.Controls.Add(Me.btAbrirImagen)
        Me.gbImagen.Controls.Add(Me.lbPosition)
        Me.gbImagen.Controls.Add(Me.btImgAnterior)
        Me.gbImagen.Controls.Add(Me.btImgSiguiente)
        Me.gbImagen.Controls.Add(Me.wbImagenes)
        Me.gbImagen.ForeColor = System.Drawing.Color.RoyalBlue
        Me.gbImagen.Location = New System.Drawing.Point(520, 170)
        Me.gbImagen.Name = "gbImagen"
        Me.gbImagen.Size = New System.Drawing.Size(240, 177)
        Me.gbImagen.TabIndex = 39
        Me.gbImagen.TabStop = False
        Me.gbImagen.Text = "Vista previa"
        Me.gbImagen.Visible = False
        '
        'btAbrirImagen
        '
        Me.btAbrirImagen.BackColor = System.Drawing.Color.Transparent
        Me.btAbrirImagen.ForeColor = System.Drawing.Color.Black
        Me.btAbrirImagen.Image = CType(resources.GetObject("btAbrirImagen.Image"), System.Drawing.Image)
        Me.btAbrirImagen.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAbrirImagen.Location = New System.Drawing.Point(4, 148)
        Me.btAbrirImagen.Name = "btAbrirImagen"
        Me.btAbrirImagen.Size = New System.Drawing.Size(111, 24)
        Me.btAbrirImagen.TabIndex = 45
        Me.btAbrirImagen.Text = "Ampliar imagen"
        Me.btAbrirImagen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAbrirImagen.UseVisualStyleBackColor = False
        '
        'lbPosition
        '
        Me.lbPosition.BackColor = System.Drawing.Color.Transparent
        Me.lbPosition.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPosition.Location = New System.Drawing.Point(211, 154)
        Me.lbPosition.Name = "lbPosition"
        Me.lbPosition.Size = New System.Drawing.Size(29, 21)
        Me.lbPosition.TabIndex = 44
        Me.lbPosition.Text = "1 / 3"
        Me.lbPosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btImgAnterior
        '
        Me.btImgAnterior.BackColor = System.Drawing.Color.Transparent
        Me.btImgAnterior.Image = CType(resources.GetObject("btImgAnterior.Image"), System.Drawing.Image)
        Me.btImgAnterior.Location = New System.Drawing.Point(4, 14)
        Me.btImgAnterior.Name = "btImgAnterior"
        Me.btImgAnterior.Size = New System.Drawing.Size(24, 24)
        Me.btImgAnterior.TabIndex = 43
        Me.ToolTip1.SetToolTip(Me.btImgAnterior, "Ver imagen anterior")
        Me.btImgAnterior.UseVisualStyleBackColor = False
        '
        'btImgSiguiente
        '
        Me.btImgSiguiente.Image = CType(resources.GetObject("btImgSiguiente.Image"), System.Drawing.Image)
        Me.btImgSiguiente.Location = New System.Drawing.Point(212, 14)
        Me.btImgSiguiente.Name = "btImgSiguiente"
        Me.btImgSiguiente.Size = New System.Drawing.Size(24, 24)
        Me.btImgSiguiente.TabIndex = 43
        Me.ToolTip1.SetToolTip(Me.btImgSiguiente, "Ver imagen siguiente")
        Me.btImgSiguiente.UseVisualStyleBackColor = True
        '
        'wbImagenes
        '
        Me.wbImagenes.Location = New System.Drawing.Point(6, 18)
        Me.wbImagenes.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbImagenes.Name = "wbImagenes"
        Me.wbImagenes.ScriptErrorsSuppressed = True
        Me.wbImagenes.ScrollBarsEnabled = False
        Me.wbImagenes.Size = New System.Drawing.Size(228, 156)
        Me.wbImagenes.TabIndex = 25
        '
        'gbAdjuntos
        '
        Me.gbAdjuntos.BackColor = System.Drawing.Color.White
        Me.gbAdjuntos.Controls.Add(Me.pbAA2)
        Me.gbAdjuntos.Controls.Add(Me.pbAA)
        Me.gbAdjuntos.Controls.Add(Me.tvAdjuntos)
        Me.gbAdjuntos.ForeColor = System.Drawing.Color.Maroon
        Me.gbAdjuntos.Location = New System.Drawing.Point(520, 32)
        Me.gbAdjuntos.Name = "gbAdjuntos"
        Me.gbAdjuntos.Size = New System.Drawing.Size(240, 132)
        Me.gbAdjuntos.TabIndex = 44
        Me.gbAdjuntos.TabStop = False
        Me.gbAdjuntos.Text = "Documentos adjuntos"
        Me.gbAdjuntos.Visible = False
        '
        'pbAA2
        '
        Me.pbAA2.Image = CType(resources.GetObject("pbAA2.Image"), System.Drawing.Image)
        Me.pbAA2.Location = New System.Drawing.Point(217, 5)
        Me.pbAA2.Name = "pbAA2"
        Me.pbAA2.Size = New System.Drawing.Size(12, 12)
        Me.pbAA2.TabIndex = 45
        Me.pbAA2.TabStop = False
        Me.pbAA2.Visible = False
        '
        'pbAA
        '
        Me.pbAA.Image = CType(resources.GetObject("pbAA.Image"), System.Drawing.Image)
        Me.pbAA.Location = New System.Drawing.Point(211, 2)
        Me.pbAA.Name = "pbAA"
        Me.pbAA.Size = New System.Drawing.Size(12, 12)
        Me.pbAA.TabIndex = 1
        Me.pbAA.TabStop = False
        Me.pbAA.Visible = False
        '
        'tvAdjuntos
        '
        Me.tvAdjuntos.AllowDrop = True
        Me.tvAdjuntos.ContextMenuStrip = Me.mnuOpcionesAA
        Me.tvAdjuntos.ImageIndex = 0
        Me.tvAdjuntos.ImageList = Me.ilAsociados
        Me.tvAdjuntos.Location = New System.Drawing.Point(6, 20)
        Me.tvAdjuntos.Name = "tvAdjuntos"
        Me.tvAdjuntos.SelectedImageIndex = 3
        Me.tvAdjuntos.ShowRootLines = False
        Me.tvAdjuntos.Size = New System.Drawing.Size(228, 106)
        Me.tvAdjuntos.TabIndex = 0
        '
        'mnuOpcionesAA
        '
        Me.mnuOpcionesAA.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpcionesAA_Abrir, Me.mnuOpcionesAA_Adjuntar})
        Me.mnuOpcionesAA.Name = "mnuOpcionesAA"
        Me.mnuOpcionesAA.Size = New System.Drawing.Size(221, 48)
        '
        'mnuOpcionesAA_Abrir
        '
        Me.mnuOpcionesAA_Abrir.Name = "mnuOpcionesAA_Abrir"
        Me.mnuOpcionesAA_Abrir.Size = New System.Drawing.Size(220, 22)
        Me.mnuOpcionesAA_Abrir.Text = "Abrir archivo"
        '
        'mnuOpcionesAA_Adjuntar
        '
        Me.mnuOpcionesAA_Adjuntar.Name = "mnuOpcionesAA_Adjuntar"
        Me.mnuOpcionesAA_Adjuntar.Size = New System.Drawing.Size(220, 22)
        Me.mnuOpcionesAA_Adjuntar.Text = "Adjuntar al concepto actual"
        '
        'ilAsociados
        '
        Me.ilAsociados.ImageStream = CType(resources.GetObject("ilAsociados.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilAsociados.TransparentColor = System.Drawing.Color.Transparent
        Me.ilAsociados.Images.SetKeyName(0, "adjunto.gif")
        Me.ilAsociados.Images.SetKeyName(1, "imagen.gif")
        Me.ilAsociados.Images.SetKeyName(2, "candado.gif")
        Me.ilAsociados.Images.SetKeyName(3, "null.jpg")
        Me.ilAsociados.Images.SetKeyName(4, "plus.jpg")
        Me.ilAsociados.Images.SetKeyName(5, "minus.jpg")
        Me.ilAsociados.Images.SetKeyName(6, "icono_dwg.png")
        Me.ilAsociados.Images.SetKeyName(7, "icono_pdf.jpg")
        Me.ilAsociados.Images.SetKeyName(8, "excel.ico")
        Me.ilAsociados.Images.SetKeyName(9, "icono_pdf16.jpg")
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(413, 291)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(30, 30)
        Me.Button2.TabIndex = 46
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'frmViewBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 432)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.gbAdjuntos)
        Me.Controls.Add(Me.gbImagen)
        Me.Controls.Add(Me.tvBusqueda)
        Me.Controls.Add(Me.tvConceptos)
        Me.Controls.Add(Me.flpBotones)
        Me.Controls.Add(Me.tbBusqueda)
        Me.Controls.Add(Me.tsPrecios)
        Me.Controls.Add(Me.tvPrecios)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Location = New System.Drawing.Point(0, 2000)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmViewBase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " Base de precios"
        Me.mnuOpcionesBase.ResumeLayout(False)
        Me.tsPrecios.ResumeLayout(False)
        Me.tsPrecios.PerformLayout()
        Me.flpBotones.ResumeLayout(False)
        Me.flpBotones.PerformLayout()
        Me.tsBotones.ResumeLayout(False)
        Me.tsBotones.PerformLayout()
        Me.gbImagen.ResumeLayout(False)
        Me.gbAdjuntos.ResumeLayout(False)
        CType(Me.pbAA2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuOpcionesAA.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
