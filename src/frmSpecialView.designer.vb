<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpecialView
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSpecialView))
        Me.FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.flpBotones = New System.Windows.Forms.FlowLayoutPanel
        Me.tsBotones = New System.Windows.Forms.ToolStrip
        Me.tsbCerrar = New System.Windows.Forms.ToolStripButton
        Me.tsbMaximizar = New System.Windows.Forms.ToolStripButton
        Me.tsbRestaurar = New System.Windows.Forms.ToolStripButton
        Me.tsbMinimizar = New System.Windows.Forms.ToolStripButton
        Me.flpHerramientas = New System.Windows.Forms.FlowLayoutPanel
        Me.tsHerramientas = New System.Windows.Forms.ToolStrip
        Me.tsbLocalizar = New System.Windows.Forms.ToolStripButton
        Me.tsbOperar = New System.Windows.Forms.ToolStripButton
        Me.tsbCopiar = New System.Windows.Forms.ToolStripButton
        Me.tsbReemplazar = New System.Windows.Forms.ToolStripButton
        Me.tsbImprimir = New System.Windows.Forms.ToolStripButton
        Me.pbOrdenDesc = New System.Windows.Forms.PictureBox
        Me.pbOrdenAsc = New System.Windows.Forms.PictureBox
        Me.gbFiltroConceptos = New System.Windows.Forms.GroupBox
        Me.flpCambios = New System.Windows.Forms.FlowLayoutPanel
        Me.tsCambios = New System.Windows.Forms.ToolStrip
        Me.tsbDesmarcar = New System.Windows.Forms.ToolStripButton
        Me.rbPorcentajes = New System.Windows.Forms.RadioButton
        Me.rbTodos = New System.Windows.Forms.RadioButton
        Me.rbCapitulos = New System.Windows.Forms.RadioButton
        Me.rbDescompuestos = New System.Windows.Forms.RadioButton
        Me.rbAuxiliares = New System.Windows.Forms.RadioButton
        Me.rbUnitarios = New System.Windows.Forms.RadioButton
        Me.gbFiltro = New System.Windows.Forms.GroupBox
        Me.tbTexto = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.cbNaturaleza = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.cbPadre = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.flpFiltro = New System.Windows.Forms.FlowLayoutPanel
        Me.tsFiltro = New System.Windows.Forms.ToolStrip
        Me.tsbFiltrar = New System.Windows.Forms.ToolStripButton
        Me.btAsignarFechaFiltro = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbOperadorPrecio = New System.Windows.Forms.ComboBox
        Me.tbPrecio = New System.Windows.Forms.TextBox
        Me.tbDescripcion = New System.Windows.Forms.TextBox
        Me.tbUnidades = New System.Windows.Forms.TextBox
        Me.tbCodigo = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.dtpFechaFiltro = New System.Windows.Forms.DateTimePicker
        Me.gbHerramientas = New System.Windows.Forms.GroupBox
        Me.lblTotalConceptos = New System.Windows.Forms.Label
        Me.gbReemplazar = New System.Windows.Forms.GroupBox
        Me.flpBotonesReemplazar = New System.Windows.Forms.FlowLayoutPanel
        Me.tsBotonesReemplazar = New System.Windows.Forms.ToolStrip
        Me.tsbCerrarReemplazar = New System.Windows.Forms.ToolStripButton
        Me.cbPalabrasCompletas = New System.Windows.Forms.CheckBox
        Me.cbbAmbito = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.btReemplazar = New System.Windows.Forms.Button
        Me.tbReemplazar = New System.Windows.Forms.TextBox
        Me.tbBuscar = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.gbOperar = New System.Windows.Forms.GroupBox
        Me.btCerrar = New System.Windows.Forms.Button
        Me.cbActuar = New System.Windows.Forms.CheckBox
        Me.btAplicar = New System.Windows.Forms.Button
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.tbRestar = New System.Windows.Forms.TextBox
        Me.tbSumar = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.tbDividir = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.tbMultiplicar = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.gbOrden = New System.Windows.Forms.GroupBox
        Me.rbDesc = New System.Windows.Forms.RadioButton
        Me.rbCodigo = New System.Windows.Forms.RadioButton
        Me.rbPrecio = New System.Windows.Forms.RadioButton
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpBotones.SuspendLayout()
        Me.tsBotones.SuspendLayout()
        Me.flpHerramientas.SuspendLayout()
        Me.tsHerramientas.SuspendLayout()
        CType(Me.pbOrdenDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbOrdenAsc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFiltroConceptos.SuspendLayout()
        Me.flpCambios.SuspendLayout()
        Me.tsCambios.SuspendLayout()
        Me.gbFiltro.SuspendLayout()
        Me.flpFiltro.SuspendLayout()
        Me.tsFiltro.SuspendLayout()
        Me.gbHerramientas.SuspendLayout()
        Me.gbReemplazar.SuspendLayout()
        Me.flpBotonesReemplazar.SuspendLayout()
        Me.tsBotonesReemplazar.SuspendLayout()
        Me.gbOperar.SuspendLayout()
        Me.gbOrden.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlexGrid
        '
        Me.FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
        Me.FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.FlexGrid.AutoResize = False
        Me.FlexGrid.BackColor = System.Drawing.Color.LightSteelBlue
        Me.FlexGrid.ColumnInfo = resources.GetString("FlexGrid.ColumnInfo")
        Me.FlexGrid.EditOptions = CType((((C1.Win.C1FlexGrid.EditFlags.AutoSearch Or C1.Win.C1FlexGrid.EditFlags.CycleOnDoubleClick) _
                    Or C1.Win.C1FlexGrid.EditFlags.MultiCheck) _
                    Or C1.Win.C1FlexGrid.EditFlags.ExitOnLeftRightKeys), C1.Win.C1FlexGrid.EditFlags)
        Me.FlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Inset
        Me.FlexGrid.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.Location = New System.Drawing.Point(0, 0)
        Me.FlexGrid.Name = "FlexGrid"
        Me.FlexGrid.Rows.Count = 3
        Me.FlexGrid.Rows.DefaultSize = 18
        Me.FlexGrid.ShowCellLabels = True
        Me.FlexGrid.ShowCursor = True
        Me.FlexGrid.ShowSort = False
        Me.FlexGrid.Size = New System.Drawing.Size(580, 216)
        Me.FlexGrid.StyleInfo = resources.GetString("FlexGrid.StyleInfo")
        Me.FlexGrid.TabIndex = 2
        '
        'flpBotones
        '
        Me.flpBotones.BackColor = System.Drawing.Color.DarkGray
        Me.flpBotones.Controls.Add(Me.tsBotones)
        Me.flpBotones.Location = New System.Drawing.Point(850, -1)
        Me.flpBotones.Name = "flpBotones"
        Me.flpBotones.Size = New System.Drawing.Size(25, 80)
        Me.flpBotones.TabIndex = 17
        '
        'tsBotones
        '
        Me.tsBotones.BackColor = System.Drawing.Color.Transparent
        Me.tsBotones.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsBotones.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBotones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCerrar, Me.tsbMaximizar, Me.tsbRestaurar, Me.tsbMinimizar})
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
        Me.tsbCerrar.BackColor = System.Drawing.Color.DarkGray
        Me.tsbCerrar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCerrar.Image = CType(resources.GetObject("tsbCerrar.Image"), System.Drawing.Image)
        Me.tsbCerrar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCerrar.Name = "tsbCerrar"
        Me.tsbCerrar.Size = New System.Drawing.Size(24, 24)
        Me.tsbCerrar.Text = "Cerrar"
        '
        'tsbMaximizar
        '
        Me.tsbMaximizar.AutoSize = False
        Me.tsbMaximizar.BackColor = System.Drawing.Color.DarkGray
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
        Me.tsbRestaurar.BackColor = System.Drawing.Color.DarkGray
        Me.tsbRestaurar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRestaurar.Image = CType(resources.GetObject("tsbRestaurar.Image"), System.Drawing.Image)
        Me.tsbRestaurar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRestaurar.Name = "tsbRestaurar"
        Me.tsbRestaurar.Size = New System.Drawing.Size(24, 24)
        Me.tsbRestaurar.Text = "Restaurar"
        Me.tsbRestaurar.ToolTipText = "Restaurar"
        Me.tsbRestaurar.Visible = False
        '
        'tsbMinimizar
        '
        Me.tsbMinimizar.AutoSize = False
        Me.tsbMinimizar.BackColor = System.Drawing.Color.DarkGray
        Me.tsbMinimizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMinimizar.Image = CType(resources.GetObject("tsbMinimizar.Image"), System.Drawing.Image)
        Me.tsbMinimizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMinimizar.Name = "tsbMinimizar"
        Me.tsbMinimizar.Size = New System.Drawing.Size(24, 24)
        Me.tsbMinimizar.Text = "Minimizar"
        '
        'flpHerramientas
        '
        Me.flpHerramientas.BackColor = System.Drawing.Color.DarkGray
        Me.flpHerramientas.Controls.Add(Me.tsHerramientas)
        Me.flpHerramientas.Location = New System.Drawing.Point(16, 14)
        Me.flpHerramientas.Name = "flpHerramientas"
        Me.flpHerramientas.Size = New System.Drawing.Size(165, 135)
        Me.flpHerramientas.TabIndex = 18
        '
        'tsHerramientas
        '
        Me.tsHerramientas.BackColor = System.Drawing.Color.Transparent
        Me.tsHerramientas.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsHerramientas.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsHerramientas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbLocalizar, Me.tsbOperar, Me.tsbCopiar, Me.tsbReemplazar, Me.tsbImprimir})
        Me.tsHerramientas.Location = New System.Drawing.Point(0, 0)
        Me.tsHerramientas.Name = "tsHerramientas"
        Me.tsHerramientas.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsHerramientas.Size = New System.Drawing.Size(161, 137)
        Me.tsHerramientas.TabIndex = 0
        Me.tsHerramientas.Text = "ToolStrip1"
        '
        'tsbLocalizar
        '
        Me.tsbLocalizar.AutoSize = False
        Me.tsbLocalizar.ForeColor = System.Drawing.Color.Honeydew
        Me.tsbLocalizar.Image = CType(resources.GetObject("tsbLocalizar.Image"), System.Drawing.Image)
        Me.tsbLocalizar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbLocalizar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbLocalizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbLocalizar.Name = "tsbLocalizar"
        Me.tsbLocalizar.Size = New System.Drawing.Size(160, 24)
        Me.tsbLocalizar.Text = " Localizar"
        Me.tsbLocalizar.ToolTipText = " Localizar en el presupuesto"
        '
        'tsbOperar
        '
        Me.tsbOperar.AutoSize = False
        Me.tsbOperar.ForeColor = System.Drawing.Color.Honeydew
        Me.tsbOperar.Image = CType(resources.GetObject("tsbOperar.Image"), System.Drawing.Image)
        Me.tsbOperar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbOperar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOperar.Name = "tsbOperar"
        Me.tsbOperar.Size = New System.Drawing.Size(160, 24)
        Me.tsbOperar.Text = " Operar"
        '
        'tsbCopiar
        '
        Me.tsbCopiar.AutoSize = False
        Me.tsbCopiar.ForeColor = System.Drawing.Color.Honeydew
        Me.tsbCopiar.Image = CType(resources.GetObject("tsbCopiar.Image"), System.Drawing.Image)
        Me.tsbCopiar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbCopiar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCopiar.Name = "tsbCopiar"
        Me.tsbCopiar.Size = New System.Drawing.Size(160, 24)
        Me.tsbCopiar.Text = " Copiar"
        '
        'tsbReemplazar
        '
        Me.tsbReemplazar.AutoSize = False
        Me.tsbReemplazar.ForeColor = System.Drawing.Color.Honeydew
        Me.tsbReemplazar.Image = CType(resources.GetObject("tsbReemplazar.Image"), System.Drawing.Image)
        Me.tsbReemplazar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbReemplazar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbReemplazar.Name = "tsbReemplazar"
        Me.tsbReemplazar.Size = New System.Drawing.Size(160, 24)
        Me.tsbReemplazar.Text = " Reemplazar textos"
        '
        'tsbImprimir
        '
        Me.tsbImprimir.AutoSize = False
        Me.tsbImprimir.ForeColor = System.Drawing.Color.Honeydew
        Me.tsbImprimir.Image = CType(resources.GetObject("tsbImprimir.Image"), System.Drawing.Image)
        Me.tsbImprimir.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbImprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbImprimir.Name = "tsbImprimir"
        Me.tsbImprimir.Size = New System.Drawing.Size(160, 24)
        Me.tsbImprimir.Text = " Imprimir"
        '
        'pbOrdenDesc
        '
        Me.pbOrdenDesc.BackColor = System.Drawing.Color.LightGray
        Me.pbOrdenDesc.Image = CType(resources.GetObject("pbOrdenDesc.Image"), System.Drawing.Image)
        Me.pbOrdenDesc.Location = New System.Drawing.Point(390, 8)
        Me.pbOrdenDesc.Name = "pbOrdenDesc"
        Me.pbOrdenDesc.Size = New System.Drawing.Size(11, 7)
        Me.pbOrdenDesc.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbOrdenDesc.TabIndex = 19
        Me.pbOrdenDesc.TabStop = False
        '
        'pbOrdenAsc
        '
        Me.pbOrdenAsc.BackColor = System.Drawing.Color.LightGray
        Me.pbOrdenAsc.Image = CType(resources.GetObject("pbOrdenAsc.Image"), System.Drawing.Image)
        Me.pbOrdenAsc.Location = New System.Drawing.Point(167, 7)
        Me.pbOrdenAsc.Name = "pbOrdenAsc"
        Me.pbOrdenAsc.Size = New System.Drawing.Size(11, 7)
        Me.pbOrdenAsc.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbOrdenAsc.TabIndex = 20
        Me.pbOrdenAsc.TabStop = False
        '
        'gbFiltroConceptos
        '
        Me.gbFiltroConceptos.Controls.Add(Me.flpCambios)
        Me.gbFiltroConceptos.Controls.Add(Me.rbPorcentajes)
        Me.gbFiltroConceptos.Controls.Add(Me.rbTodos)
        Me.gbFiltroConceptos.Controls.Add(Me.rbCapitulos)
        Me.gbFiltroConceptos.Controls.Add(Me.rbDescompuestos)
        Me.gbFiltroConceptos.Controls.Add(Me.rbAuxiliares)
        Me.gbFiltroConceptos.Controls.Add(Me.rbUnitarios)
        Me.gbFiltroConceptos.Location = New System.Drawing.Point(617, 266)
        Me.gbFiltroConceptos.Name = "gbFiltroConceptos"
        Me.gbFiltroConceptos.Size = New System.Drawing.Size(209, 142)
        Me.gbFiltroConceptos.TabIndex = 21
        Me.gbFiltroConceptos.TabStop = False
        Me.gbFiltroConceptos.Text = "Conceptos"
        '
        'flpCambios
        '
        Me.flpCambios.BackColor = System.Drawing.Color.DarkGray
        Me.flpCambios.Controls.Add(Me.tsCambios)
        Me.flpCambios.Location = New System.Drawing.Point(46, 111)
        Me.flpCambios.Name = "flpCambios"
        Me.flpCambios.Size = New System.Drawing.Size(151, 25)
        Me.flpCambios.TabIndex = 36
        '
        'tsCambios
        '
        Me.tsCambios.BackColor = System.Drawing.Color.Transparent
        Me.tsCambios.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsCambios.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsCambios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbDesmarcar})
        Me.tsCambios.Location = New System.Drawing.Point(0, 0)
        Me.tsCambios.Name = "tsCambios"
        Me.tsCambios.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsCambios.Size = New System.Drawing.Size(141, 29)
        Me.tsCambios.TabIndex = 0
        Me.tsCambios.Text = "ToolStrip1"
        '
        'tsbDesmarcar
        '
        Me.tsbDesmarcar.AutoSize = False
        Me.tsbDesmarcar.ForeColor = System.Drawing.Color.LightCyan
        Me.tsbDesmarcar.Image = CType(resources.GetObject("tsbDesmarcar.Image"), System.Drawing.Image)
        Me.tsbDesmarcar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbDesmarcar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbDesmarcar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDesmarcar.Name = "tsbDesmarcar"
        Me.tsbDesmarcar.Size = New System.Drawing.Size(140, 24)
        Me.tsbDesmarcar.Text = " Desmarcar cambios"
        Me.tsbDesmarcar.ToolTipText = " Filtrar"
        '
        'rbPorcentajes
        '
        Me.rbPorcentajes.AutoSize = True
        Me.rbPorcentajes.ForeColor = System.Drawing.Color.LightCyan
        Me.rbPorcentajes.Location = New System.Drawing.Point(19, 44)
        Me.rbPorcentajes.Name = "rbPorcentajes"
        Me.rbPorcentajes.Size = New System.Drawing.Size(82, 17)
        Me.rbPorcentajes.TabIndex = 5
        Me.rbPorcentajes.Text = "Porcentajes"
        Me.rbPorcentajes.UseVisualStyleBackColor = True
        '
        'rbTodos
        '
        Me.rbTodos.AutoSize = True
        Me.rbTodos.Checked = True
        Me.rbTodos.ForeColor = System.Drawing.Color.LightCyan
        Me.rbTodos.Location = New System.Drawing.Point(49, 93)
        Me.rbTodos.Name = "rbTodos"
        Me.rbTodos.Size = New System.Drawing.Size(122, 17)
        Me.rbTodos.TabIndex = 4
        Me.rbTodos.TabStop = True
        Me.rbTodos.Text = "Todos los conceptos"
        Me.rbTodos.UseVisualStyleBackColor = True
        '
        'rbCapitulos
        '
        Me.rbCapitulos.AutoSize = True
        Me.rbCapitulos.ForeColor = System.Drawing.Color.LightCyan
        Me.rbCapitulos.Location = New System.Drawing.Point(19, 21)
        Me.rbCapitulos.Name = "rbCapitulos"
        Me.rbCapitulos.Size = New System.Drawing.Size(69, 17)
        Me.rbCapitulos.TabIndex = 3
        Me.rbCapitulos.Text = "Capítulos"
        Me.rbCapitulos.UseVisualStyleBackColor = True
        '
        'rbDescompuestos
        '
        Me.rbDescompuestos.AutoSize = True
        Me.rbDescompuestos.ForeColor = System.Drawing.Color.LightCyan
        Me.rbDescompuestos.Location = New System.Drawing.Point(19, 69)
        Me.rbDescompuestos.Name = "rbDescompuestos"
        Me.rbDescompuestos.Size = New System.Drawing.Size(100, 17)
        Me.rbDescompuestos.TabIndex = 2
        Me.rbDescompuestos.Text = "Descompuestos"
        Me.rbDescompuestos.UseVisualStyleBackColor = True
        '
        'rbAuxiliares
        '
        Me.rbAuxiliares.AutoSize = True
        Me.rbAuxiliares.ForeColor = System.Drawing.Color.LightCyan
        Me.rbAuxiliares.Location = New System.Drawing.Point(126, 44)
        Me.rbAuxiliares.Name = "rbAuxiliares"
        Me.rbAuxiliares.Size = New System.Drawing.Size(71, 17)
        Me.rbAuxiliares.TabIndex = 1
        Me.rbAuxiliares.Text = "Auxiliares"
        Me.rbAuxiliares.UseVisualStyleBackColor = True
        '
        'rbUnitarios
        '
        Me.rbUnitarios.AutoSize = True
        Me.rbUnitarios.ForeColor = System.Drawing.Color.LightCyan
        Me.rbUnitarios.Location = New System.Drawing.Point(126, 21)
        Me.rbUnitarios.Name = "rbUnitarios"
        Me.rbUnitarios.Size = New System.Drawing.Size(67, 17)
        Me.rbUnitarios.TabIndex = 0
        Me.rbUnitarios.Text = "Unitarios"
        Me.rbUnitarios.UseVisualStyleBackColor = True
        '
        'gbFiltro
        '
        Me.gbFiltro.Controls.Add(Me.tbTexto)
        Me.gbFiltro.Controls.Add(Me.Label12)
        Me.gbFiltro.Controls.Add(Me.cbNaturaleza)
        Me.gbFiltro.Controls.Add(Me.Label11)
        Me.gbFiltro.Controls.Add(Me.cbPadre)
        Me.gbFiltro.Controls.Add(Me.Label10)
        Me.gbFiltro.Controls.Add(Me.flpFiltro)
        Me.gbFiltro.Controls.Add(Me.btAsignarFechaFiltro)
        Me.gbFiltro.Controls.Add(Me.Label7)
        Me.gbFiltro.Controls.Add(Me.Label4)
        Me.gbFiltro.Controls.Add(Me.cbOperadorPrecio)
        Me.gbFiltro.Controls.Add(Me.tbPrecio)
        Me.gbFiltro.Controls.Add(Me.tbDescripcion)
        Me.gbFiltro.Controls.Add(Me.tbUnidades)
        Me.gbFiltro.Controls.Add(Me.tbCodigo)
        Me.gbFiltro.Controls.Add(Me.Label5)
        Me.gbFiltro.Controls.Add(Me.Label3)
        Me.gbFiltro.Controls.Add(Me.Label2)
        Me.gbFiltro.Controls.Add(Me.Label1)
        Me.gbFiltro.Controls.Add(Me.tbFecha)
        Me.gbFiltro.Controls.Add(Me.dtpFechaFiltro)
        Me.gbFiltro.Location = New System.Drawing.Point(617, 414)
        Me.gbFiltro.Name = "gbFiltro"
        Me.gbFiltro.Size = New System.Drawing.Size(209, 238)
        Me.gbFiltro.TabIndex = 22
        Me.gbFiltro.TabStop = False
        Me.gbFiltro.Text = "Filtro  (máscaras)"
        '
        'tbTexto
        '
        Me.tbTexto.Location = New System.Drawing.Point(58, 102)
        Me.tbTexto.Name = "tbTexto"
        Me.tbTexto.Size = New System.Drawing.Size(139, 21)
        Me.tbTexto.TabIndex = 42
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.DarkRed
        Me.Label12.Location = New System.Drawing.Point(16, 105)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(35, 13)
        Me.Label12.TabIndex = 41
        Me.Label12.Text = "Texto"
        '
        'cbNaturaleza
        '
        Me.cbNaturaleza.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNaturaleza.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbNaturaleza.FormattingEnabled = True
        Me.cbNaturaleza.Location = New System.Drawing.Point(81, 52)
        Me.cbNaturaleza.Name = "cbNaturaleza"
        Me.cbNaturaleza.Size = New System.Drawing.Size(116, 21)
        Me.cbNaturaleza.TabIndex = 40
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.DarkRed
        Me.Label11.Location = New System.Drawing.Point(16, 55)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 13)
        Me.Label11.TabIndex = 39
        Me.Label11.Text = "Naturaleza"
        '
        'cbPadre
        '
        Me.cbPadre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPadre.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbPadre.FormattingEnabled = True
        Me.cbPadre.Location = New System.Drawing.Point(98, 177)
        Me.cbPadre.Name = "cbPadre"
        Me.cbPadre.Size = New System.Drawing.Size(70, 24)
        Me.cbPadre.TabIndex = 38
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.DarkRed
        Me.Label10.Location = New System.Drawing.Point(16, 182)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 13)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "Capítulo padre"
        '
        'flpFiltro
        '
        Me.flpFiltro.BackColor = System.Drawing.Color.DarkGray
        Me.flpFiltro.Controls.Add(Me.tsFiltro)
        Me.flpFiltro.Location = New System.Drawing.Point(58, 204)
        Me.flpFiltro.Name = "flpFiltro"
        Me.flpFiltro.Size = New System.Drawing.Size(110, 25)
        Me.flpFiltro.TabIndex = 35
        '
        'tsFiltro
        '
        Me.tsFiltro.BackColor = System.Drawing.Color.Transparent
        Me.tsFiltro.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsFiltro.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsFiltro.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbFiltrar})
        Me.tsFiltro.Location = New System.Drawing.Point(0, 0)
        Me.tsFiltro.Name = "tsFiltro"
        Me.tsFiltro.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsFiltro.Size = New System.Drawing.Size(111, 29)
        Me.tsFiltro.TabIndex = 0
        Me.tsFiltro.Text = "ToolStrip1"
        '
        'tsbFiltrar
        '
        Me.tsbFiltrar.AutoSize = False
        Me.tsbFiltrar.ForeColor = System.Drawing.Color.DarkRed
        Me.tsbFiltrar.Image = CType(resources.GetObject("tsbFiltrar.Image"), System.Drawing.Image)
        Me.tsbFiltrar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbFiltrar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbFiltrar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbFiltrar.Name = "tsbFiltrar"
        Me.tsbFiltrar.Size = New System.Drawing.Size(110, 24)
        Me.tsbFiltrar.Text = " Aplicar filtro"
        Me.tsbFiltrar.ToolTipText = " Filtrar"
        '
        'btAsignarFechaFiltro
        '
        Me.btAsignarFechaFiltro.Image = CType(resources.GetObject("btAsignarFechaFiltro.Image"), System.Drawing.Image)
        Me.btAsignarFechaFiltro.Location = New System.Drawing.Point(173, 151)
        Me.btAsignarFechaFiltro.Name = "btAsignarFechaFiltro"
        Me.btAsignarFechaFiltro.Size = New System.Drawing.Size(30, 25)
        Me.btAsignarFechaFiltro.TabIndex = 33
        Me.btAsignarFechaFiltro.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAsignarFechaFiltro.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.DarkRed
        Me.Label7.Location = New System.Drawing.Point(16, 156)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(95, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Modificados desde"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(180, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "€"
        '
        'cbOperadorPrecio
        '
        Me.cbOperadorPrecio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOperadorPrecio.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbOperadorPrecio.FormattingEnabled = True
        Me.cbOperadorPrecio.Location = New System.Drawing.Point(74, 127)
        Me.cbOperadorPrecio.Name = "cbOperadorPrecio"
        Me.cbOperadorPrecio.Size = New System.Drawing.Size(37, 24)
        Me.cbOperadorPrecio.TabIndex = 9
        '
        'tbPrecio
        '
        Me.tbPrecio.Location = New System.Drawing.Point(114, 127)
        Me.tbPrecio.Name = "tbPrecio"
        Me.tbPrecio.Size = New System.Drawing.Size(65, 21)
        Me.tbPrecio.TabIndex = 8
        Me.tbPrecio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbDescripcion
        '
        Me.tbDescripcion.Location = New System.Drawing.Point(83, 77)
        Me.tbDescripcion.Name = "tbDescripcion"
        Me.tbDescripcion.Size = New System.Drawing.Size(114, 21)
        Me.tbDescripcion.TabIndex = 7
        '
        'tbUnidades
        '
        Me.tbUnidades.Location = New System.Drawing.Point(169, 25)
        Me.tbUnidades.Name = "tbUnidades"
        Me.tbUnidades.Size = New System.Drawing.Size(34, 21)
        Me.tbUnidades.TabIndex = 6
        '
        'tbCodigo
        '
        Me.tbCodigo.Location = New System.Drawing.Point(58, 25)
        Me.tbCodigo.Name = "tbCodigo"
        Me.tbCodigo.Size = New System.Drawing.Size(75, 21)
        Me.tbCodigo.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.DarkRed
        Me.Label5.Location = New System.Drawing.Point(16, 130)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Precio"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.DarkRed
        Me.Label3.Location = New System.Drawing.Point(16, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Descripción"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.DarkRed
        Me.Label2.Location = New System.Drawing.Point(139, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Uds."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.DarkRed
        Me.Label1.Location = New System.Drawing.Point(16, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Código"
        '
        'tbFecha
        '
        Me.tbFecha.Enabled = False
        Me.tbFecha.Location = New System.Drawing.Point(114, 153)
        Me.tbFecha.Name = "tbFecha"
        Me.tbFecha.ReadOnly = True
        Me.tbFecha.Size = New System.Drawing.Size(63, 21)
        Me.tbFecha.TabIndex = 34
        '
        'dtpFechaFiltro
        '
        Me.dtpFechaFiltro.Enabled = False
        Me.dtpFechaFiltro.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaFiltro.Location = New System.Drawing.Point(114, 153)
        Me.dtpFechaFiltro.Name = "dtpFechaFiltro"
        Me.dtpFechaFiltro.Size = New System.Drawing.Size(82, 21)
        Me.dtpFechaFiltro.TabIndex = 36
        Me.dtpFechaFiltro.Visible = False
        '
        'gbHerramientas
        '
        Me.gbHerramientas.Controls.Add(Me.flpHerramientas)
        Me.gbHerramientas.Location = New System.Drawing.Point(617, 105)
        Me.gbHerramientas.Name = "gbHerramientas"
        Me.gbHerramientas.Size = New System.Drawing.Size(209, 155)
        Me.gbHerramientas.TabIndex = 23
        Me.gbHerramientas.TabStop = False
        Me.gbHerramientas.Text = "Herramientas"
        '
        'lblTotalConceptos
        '
        Me.lblTotalConceptos.AutoSize = True
        Me.lblTotalConceptos.Location = New System.Drawing.Point(478, 456)
        Me.lblTotalConceptos.Name = "lblTotalConceptos"
        Me.lblTotalConceptos.Size = New System.Drawing.Size(87, 13)
        Me.lblTotalConceptos.TabIndex = 24
        Me.lblTotalConceptos.Text = "Total conceptos:"
        '
        'gbReemplazar
        '
        Me.gbReemplazar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.gbReemplazar.Controls.Add(Me.flpBotonesReemplazar)
        Me.gbReemplazar.Controls.Add(Me.cbPalabrasCompletas)
        Me.gbReemplazar.Controls.Add(Me.cbbAmbito)
        Me.gbReemplazar.Controls.Add(Me.Label9)
        Me.gbReemplazar.Controls.Add(Me.btReemplazar)
        Me.gbReemplazar.Controls.Add(Me.tbReemplazar)
        Me.gbReemplazar.Controls.Add(Me.tbBuscar)
        Me.gbReemplazar.Controls.Add(Me.Label6)
        Me.gbReemplazar.Controls.Add(Me.Label8)
        Me.gbReemplazar.Location = New System.Drawing.Point(12, 320)
        Me.gbReemplazar.Name = "gbReemplazar"
        Me.gbReemplazar.Size = New System.Drawing.Size(332, 151)
        Me.gbReemplazar.TabIndex = 25
        Me.gbReemplazar.TabStop = False
        Me.gbReemplazar.Text = "Reemplazo de textos"
        Me.gbReemplazar.Visible = False
        '
        'flpBotonesReemplazar
        '
        Me.flpBotonesReemplazar.BackColor = System.Drawing.Color.Transparent
        Me.flpBotonesReemplazar.Controls.Add(Me.tsBotonesReemplazar)
        Me.flpBotonesReemplazar.Location = New System.Drawing.Point(305, 10)
        Me.flpBotonesReemplazar.Name = "flpBotonesReemplazar"
        Me.flpBotonesReemplazar.Size = New System.Drawing.Size(21, 22)
        Me.flpBotonesReemplazar.TabIndex = 23
        '
        'tsBotonesReemplazar
        '
        Me.tsBotonesReemplazar.BackColor = System.Drawing.Color.Transparent
        Me.tsBotonesReemplazar.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsBotonesReemplazar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBotonesReemplazar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCerrarReemplazar})
        Me.tsBotonesReemplazar.Location = New System.Drawing.Point(0, 0)
        Me.tsBotonesReemplazar.Name = "tsBotonesReemplazar"
        Me.tsBotonesReemplazar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsBotonesReemplazar.Size = New System.Drawing.Size(24, 25)
        Me.tsBotonesReemplazar.TabIndex = 0
        Me.tsBotonesReemplazar.Text = "ToolStrip1"
        '
        'tsbCerrarReemplazar
        '
        Me.tsbCerrarReemplazar.BackColor = System.Drawing.Color.Transparent
        Me.tsbCerrarReemplazar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCerrarReemplazar.Image = CType(resources.GetObject("tsbCerrarReemplazar.Image"), System.Drawing.Image)
        Me.tsbCerrarReemplazar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCerrarReemplazar.Name = "tsbCerrarReemplazar"
        Me.tsbCerrarReemplazar.Size = New System.Drawing.Size(21, 20)
        Me.tsbCerrarReemplazar.Text = "Cerrar"
        '
        'cbPalabrasCompletas
        '
        Me.cbPalabrasCompletas.AutoSize = True
        Me.cbPalabrasCompletas.Location = New System.Drawing.Point(23, 116)
        Me.cbPalabrasCompletas.Name = "cbPalabrasCompletas"
        Me.cbPalabrasCompletas.Size = New System.Drawing.Size(175, 17)
        Me.cbPalabrasCompletas.TabIndex = 22
        Me.cbPalabrasCompletas.Text = "Buscar sólo palabras completas"
        Me.cbPalabrasCompletas.UseVisualStyleBackColor = True
        '
        'cbbAmbito
        '
        Me.cbbAmbito.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbbAmbito.FormattingEnabled = True
        Me.cbbAmbito.Location = New System.Drawing.Point(113, 76)
        Me.cbbAmbito.Name = "cbbAmbito"
        Me.cbbAmbito.Size = New System.Drawing.Size(176, 21)
        Me.cbbAmbito.TabIndex = 21
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(20, 79)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Ámbito:"
        '
        'btReemplazar
        '
        Me.btReemplazar.Location = New System.Drawing.Point(210, 108)
        Me.btReemplazar.Name = "btReemplazar"
        Me.btReemplazar.Size = New System.Drawing.Size(80, 30)
        Me.btReemplazar.TabIndex = 18
        Me.btReemplazar.Text = "Reemplazar"
        Me.btReemplazar.UseVisualStyleBackColor = True
        '
        'tbReemplazar
        '
        Me.tbReemplazar.Location = New System.Drawing.Point(113, 49)
        Me.tbReemplazar.Name = "tbReemplazar"
        Me.tbReemplazar.Size = New System.Drawing.Size(178, 21)
        Me.tbReemplazar.TabIndex = 8
        '
        'tbBuscar
        '
        Me.tbBuscar.Location = New System.Drawing.Point(113, 22)
        Me.tbBuscar.Name = "tbBuscar"
        Me.tbBuscar.Size = New System.Drawing.Size(178, 21)
        Me.tbBuscar.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Reemplazar con:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(20, 25)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(43, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Buscar:"
        '
        'gbOperar
        '
        Me.gbOperar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.gbOperar.Controls.Add(Me.btCerrar)
        Me.gbOperar.Controls.Add(Me.cbActuar)
        Me.gbOperar.Controls.Add(Me.btAplicar)
        Me.gbOperar.Controls.Add(Me.Label15)
        Me.gbOperar.Controls.Add(Me.Label16)
        Me.gbOperar.Controls.Add(Me.Label17)
        Me.gbOperar.Controls.Add(Me.tbRestar)
        Me.gbOperar.Controls.Add(Me.tbSumar)
        Me.gbOperar.Controls.Add(Me.Label18)
        Me.gbOperar.Controls.Add(Me.Label19)
        Me.gbOperar.Controls.Add(Me.tbDividir)
        Me.gbOperar.Controls.Add(Me.Label20)
        Me.gbOperar.Controls.Add(Me.Label21)
        Me.gbOperar.Controls.Add(Me.tbMultiplicar)
        Me.gbOperar.Controls.Add(Me.Label22)
        Me.gbOperar.Controls.Add(Me.Label14)
        Me.gbOperar.Location = New System.Drawing.Point(63, 94)
        Me.gbOperar.Name = "gbOperar"
        Me.gbOperar.Size = New System.Drawing.Size(359, 177)
        Me.gbOperar.TabIndex = 26
        Me.gbOperar.TabStop = False
        Me.gbOperar.Text = "Operaciones aritméticas"
        Me.gbOperar.Visible = False
        '
        'btCerrar
        '
        Me.btCerrar.Location = New System.Drawing.Point(240, 83)
        Me.btCerrar.Name = "btCerrar"
        Me.btCerrar.Size = New System.Drawing.Size(75, 28)
        Me.btCerrar.TabIndex = 55
        Me.btCerrar.Text = "Cerrar"
        Me.btCerrar.UseVisualStyleBackColor = True
        '
        'cbActuar
        '
        Me.cbActuar.Location = New System.Drawing.Point(26, 128)
        Me.cbActuar.Name = "cbActuar"
        Me.cbActuar.Size = New System.Drawing.Size(293, 24)
        Me.cbActuar.TabIndex = 54
        Me.cbActuar.Text = "Actuar sobre las partidas de los capítulos seleccionados"
        Me.cbActuar.UseVisualStyleBackColor = True
        '
        'btAplicar
        '
        Me.btAplicar.Location = New System.Drawing.Point(240, 42)
        Me.btAplicar.Name = "btAplicar"
        Me.btAplicar.Size = New System.Drawing.Size(75, 28)
        Me.btAplicar.TabIndex = 52
        Me.btAplicar.Text = "Aplicar"
        Me.btAplicar.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(48, 107)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(39, 13)
        Me.Label15.TabIndex = 51
        Me.Label15.Text = "Restar"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(108, 108)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(11, 13)
        Me.Label16.TabIndex = 50
        Me.Label16.Text = "-"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(108, 80)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(15, 13)
        Me.Label17.TabIndex = 49
        Me.Label17.Text = "+"
        '
        'tbRestar
        '
        Me.tbRestar.Location = New System.Drawing.Point(126, 104)
        Me.tbRestar.Name = "tbRestar"
        Me.tbRestar.Size = New System.Drawing.Size(64, 21)
        Me.tbRestar.TabIndex = 48
        Me.tbRestar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbSumar
        '
        Me.tbSumar.Location = New System.Drawing.Point(126, 77)
        Me.tbSumar.Name = "tbSumar"
        Me.tbSumar.Size = New System.Drawing.Size(64, 21)
        Me.tbSumar.TabIndex = 47
        Me.tbSumar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(48, 80)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(37, 13)
        Me.Label18.TabIndex = 46
        Me.Label18.Text = "Sumar"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(108, 53)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(11, 13)
        Me.Label19.TabIndex = 45
        Me.Label19.Text = "/"
        '
        'tbDividir
        '
        Me.tbDividir.Location = New System.Drawing.Point(126, 50)
        Me.tbDividir.Name = "tbDividir"
        Me.tbDividir.Size = New System.Drawing.Size(64, 21)
        Me.tbDividir.TabIndex = 44
        Me.tbDividir.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(48, 53)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(36, 13)
        Me.Label20.TabIndex = 43
        Me.Label20.Text = "Dividir"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(108, 26)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(13, 13)
        Me.Label21.TabIndex = 42
        Me.Label21.Text = "x"
        '
        'tbMultiplicar
        '
        Me.tbMultiplicar.Location = New System.Drawing.Point(126, 23)
        Me.tbMultiplicar.Name = "tbMultiplicar"
        Me.tbMultiplicar.Size = New System.Drawing.Size(64, 21)
        Me.tbMultiplicar.TabIndex = 41
        Me.tbMultiplicar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(48, 26)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(54, 13)
        Me.Label22.TabIndex = 40
        Me.Label22.Text = "Multiplicar"
        '
        'Label14
        '
        Me.Label14.ForeColor = System.Drawing.Color.Maroon
        Me.Label14.Location = New System.Drawing.Point(6, 154)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(348, 18)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "NOTA: se eliminará la descomposición de los conceptos seleccionados."
        '
        'gbOrden
        '
        Me.gbOrden.Controls.Add(Me.rbDesc)
        Me.gbOrden.Controls.Add(Me.rbCodigo)
        Me.gbOrden.Controls.Add(Me.rbPrecio)
        Me.gbOrden.Location = New System.Drawing.Point(617, 0)
        Me.gbOrden.Name = "gbOrden"
        Me.gbOrden.Size = New System.Drawing.Size(209, 99)
        Me.gbOrden.TabIndex = 27
        Me.gbOrden.TabStop = False
        Me.gbOrden.Text = "Ordenar por"
        '
        'rbDesc
        '
        Me.rbDesc.AutoSize = True
        Me.rbDesc.ForeColor = System.Drawing.Color.LemonChiffon
        Me.rbDesc.Location = New System.Drawing.Point(19, 44)
        Me.rbDesc.Name = "rbDesc"
        Me.rbDesc.Size = New System.Drawing.Size(79, 17)
        Me.rbDesc.TabIndex = 5
        Me.rbDesc.Text = "Descripción"
        Me.rbDesc.UseVisualStyleBackColor = True
        '
        'rbCodigo
        '
        Me.rbCodigo.AutoSize = True
        Me.rbCodigo.Checked = True
        Me.rbCodigo.ForeColor = System.Drawing.Color.LemonChiffon
        Me.rbCodigo.Location = New System.Drawing.Point(19, 21)
        Me.rbCodigo.Name = "rbCodigo"
        Me.rbCodigo.Size = New System.Drawing.Size(58, 17)
        Me.rbCodigo.TabIndex = 3
        Me.rbCodigo.TabStop = True
        Me.rbCodigo.Text = "Código"
        Me.rbCodigo.UseVisualStyleBackColor = True
        '
        'rbPrecio
        '
        Me.rbPrecio.AutoSize = True
        Me.rbPrecio.ForeColor = System.Drawing.Color.LemonChiffon
        Me.rbPrecio.Location = New System.Drawing.Point(19, 69)
        Me.rbPrecio.Name = "rbPrecio"
        Me.rbPrecio.Size = New System.Drawing.Size(54, 17)
        Me.rbPrecio.TabIndex = 2
        Me.rbPrecio.Text = "Precio"
        Me.rbPrecio.UseVisualStyleBackColor = True
        '
        'frmSpecialView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkGray
        Me.ClientSize = New System.Drawing.Size(887, 725)
        Me.ControlBox = False
        Me.Controls.Add(Me.gbOrden)
        Me.Controls.Add(Me.gbOperar)
        Me.Controls.Add(Me.gbReemplazar)
        Me.Controls.Add(Me.lblTotalConceptos)
        Me.Controls.Add(Me.gbHerramientas)
        Me.Controls.Add(Me.gbFiltro)
        Me.Controls.Add(Me.gbFiltroConceptos)
        Me.Controls.Add(Me.pbOrdenAsc)
        Me.Controls.Add(Me.pbOrdenDesc)
        Me.Controls.Add(Me.flpBotones)
        Me.Controls.Add(Me.FlexGrid)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmSpecialView"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Listado de conceptos"
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpBotones.ResumeLayout(False)
        Me.flpBotones.PerformLayout()
        Me.tsBotones.ResumeLayout(False)
        Me.tsBotones.PerformLayout()
        Me.flpHerramientas.ResumeLayout(False)
        Me.flpHerramientas.PerformLayout()
        Me.tsHerramientas.ResumeLayout(False)
        Me.tsHerramientas.PerformLayout()
        CType(Me.pbOrdenDesc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbOrdenAsc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFiltroConceptos.ResumeLayout(False)
        Me.gbFiltroConceptos.PerformLayout()
        Me.flpCambios.ResumeLayout(False)
        Me.flpCambios.PerformLayout()
        Me.tsCambios.ResumeLayout(False)
        Me.tsCambios.PerformLayout()
        Me.gbFiltro.ResumeLayout(False)
        Me.gbFiltro.PerformLayout()
        Me.flpFiltro.ResumeLayout(False)
        Me.flpFiltro.PerformLayout()
        Me.tsFiltro.ResumeLayout(False)
        Me.tsFiltro.PerformLayout()
        Me.gbHerramientas.ResumeLayout(False)
        Me.gbReemplazar.ResumeLayout(False)
        Me.gbReemplazar.PerformLayout()
        Me.flpBotonesReemplazar.ResumeLayout(False)
        Me.flpBotonesReemplazar.PerformLayout()
        Me.tsBotonesReemplazar.ResumeLayout(False)
        Me.tsBotonesReemplazar.PerformLayout()
        Me.gbOperar.ResumeLayout(False)
        Me.gbOperar.PerformLayout()
        Me.gbOrden.ResumeLayout(False)
        Me.gbOrden.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents flpBotones As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsBotones As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbCerrar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbMaximizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRestaurar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbMinimizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents flpHerramientas As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsHerramientas As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbLocalizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbOperar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCopiar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbReemplazar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbImprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents gbFiltroConceptos As System.Windows.Forms.GroupBox
    Friend WithEvents flpCambios As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsCambios As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbDesmarcar As System.Windows.Forms.ToolStripButton
    Friend WithEvents rbPorcentajes As System.Windows.Forms.RadioButton
    Friend WithEvents rbTodos As System.Windows.Forms.RadioButton
    Friend WithEvents rbCapitulos As System.Windows.Forms.RadioButton
    Friend WithEvents rbDescompuestos As System.Windows.Forms.RadioButton
    Friend WithEvents rbAuxiliares As System.Windows.Forms.RadioButton
    Friend WithEvents rbUnitarios As System.Windows.Forms.RadioButton
    Friend WithEvents gbFiltro As System.Windows.Forms.GroupBox
    Friend WithEvents tbTexto As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cbNaturaleza As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbPadre As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents flpFiltro As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsFiltro As System.Windows.Forms.ToolStrip
    Friend WithEvents btAsignarFechaFiltro As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbOperadorPrecio As System.Windows.Forms.ComboBox
    Friend WithEvents tbPrecio As System.Windows.Forms.TextBox
    Friend WithEvents tbDescripcion As System.Windows.Forms.TextBox
    Friend WithEvents tbUnidades As System.Windows.Forms.TextBox
    Friend WithEvents tbCodigo As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbFecha As System.Windows.Forms.TextBox
    Friend WithEvents dtpFechaFiltro As System.Windows.Forms.DateTimePicker
    Friend WithEvents gbHerramientas As System.Windows.Forms.GroupBox
    Friend WithEvents lblTotalConceptos As System.Windows.Forms.Label
    Friend WithEvents gbReemplazar As System.Windows.Forms.GroupBox
    Friend WithEvents flpBotonesReemplazar As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsBotonesReemplazar As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbCerrarReemplazar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cbPalabrasCompletas As System.Windows.Forms.CheckBox
    Friend WithEvents cbbAmbito As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btReemplazar As System.Windows.Forms.Button
    Friend WithEvents tbReemplazar As System.Windows.Forms.TextBox
    Friend WithEvents tbBuscar As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents gbOperar As System.Windows.Forms.GroupBox
    Friend WithEvents btCerrar As System.Windows.Forms.Button
    Friend WithEvents cbActuar As System.Windows.Forms.CheckBox
    Friend WithEvents btAplicar As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tbRestar As System.Windows.Forms.TextBox
    Friend WithEvents tbSumar As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents tbDividir As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents tbMultiplicar As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents gbOrden As System.Windows.Forms.GroupBox
End Class
