Partial Class frmTimePlanning
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
	Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTimePlanning))
	Me.Label2 = New System.Windows.Forms.Label
	Me.Label3 = New System.Windows.Forms.Label
	Me.Label4 = New System.Windows.Forms.Label
	Me.lbUnidadTiempo = New System.Windows.Forms.Label
	Me.Label9 = New System.Windows.Forms.Label
	Me.tbDuracionTotal = New System.Windows.Forms.TextBox
	Me.Label10 = New System.Windows.Forms.Label
	Me.gbCapitulo = New System.Windows.Forms.GroupBox
	Me.btEliminarDatosCapitulo = New System.Windows.Forms.Button
	Me.gbReanudacionCapitulo = New System.Windows.Forms.GroupBox
	Me.tbDuracionReanudacionCapitulo = New System.Windows.Forms.TextBox
	Me.lbUnidadReanudacion = New System.Windows.Forms.Label
	Me.Label15 = New System.Windows.Forms.Label
	Me.btAsignarReanudacionCapitulo = New System.Windows.Forms.Button
	Me.tbReanudacionCapitulo = New System.Windows.Forms.TextBox
	Me.dtpReanudacionCapitulo = New System.Windows.Forms.DateTimePicker
	Me.gbFinalizacionCapitulo = New System.Windows.Forms.GroupBox
	Me.btAsignarFinalCapitulo = New System.Windows.Forms.Button
	Me.tbFinalCapitulo = New System.Windows.Forms.TextBox
	Me.dtpFinalCapitulo = New System.Windows.Forms.DateTimePicker
	Me.gbInicioCapitulo = New System.Windows.Forms.GroupBox
	Me.btIgualNORNEDOR = New System.Windows.Forms.Button
	Me.btFechaFinalAnterior = New System.Windows.Forms.Button
	Me.tbDuracionInicioCapitulo = New System.Windows.Forms.TextBox
	Me.lbUnidadInicio = New System.Windows.Forms.Label
	Me.Label12 = New System.Windows.Forms.Label
	Me.btAsignarInicioCapitulo = New System.Windows.Forms.Button
	Me.tbInicioCapitulo = New System.Windows.Forms.TextBox
	Me.dtpInicioCapitulo = New System.Windows.Forms.DateTimePicker
	Me.btImprimir = New System.Windows.Forms.Button
	Me.btSalir = New System.Windows.Forms.Button
	Me.gbUnidad = New System.Windows.Forms.GroupBox
	Me.rbDias = New System.Windows.Forms.RadioButton
	Me.rbMeses = New System.Windows.Forms.RadioButton
	Me.rbSemanas = New System.Windows.Forms.RadioButton
	Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
	Me.PictureBox1 = New System.Windows.Forms.PictureBox
	Me.btAsignarInicioObra = New System.Windows.Forms.Button
	Me.dtpInicioObra = New System.Windows.Forms.DateTimePicker
	Me.dtpFinalObra = New System.Windows.Forms.DateTimePicker
	Me.tbFinalObra = New System.Windows.Forms.TextBox
	Me.tbInicioObra = New System.Windows.Forms.TextBox
	Me.FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
	Me.btHitos = New System.Windows.Forms.Button
	Me.btConfigEstim = New System.Windows.Forms.Button
	Me.gbEstimacion = New System.Windows.Forms.GroupBox
	Me.lbEuroMes = New System.Windows.Forms.Label
	Me.tbRelacion = New System.Windows.Forms.TextBox
	Me.cbRelacionTipo = New System.Windows.Forms.ComboBox
	Me.rbUtilizarRelacion = New System.Windows.Forms.RadioButton
	Me.rbUtilizarDescomposiciones = New System.Windows.Forms.RadioButton
	Me.gbConfigEstim = New System.Windows.Forms.GroupBox
	Me.flpBotonesConfig = New System.Windows.Forms.FlowLayoutPanel
	Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
	Me.tsbCerrarConfig = New System.Windows.Forms.ToolStripButton
	Me.gbPresupuesto = New System.Windows.Forms.GroupBox
	Me.rbTipo = New System.Windows.Forms.RadioButton
	Me.rbReal = New System.Windows.Forms.RadioButton
	Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
	Me.cbVistaPrevia = New System.Windows.Forms.CheckBox
	Me.btMaximizarVistaPrevia = New System.Windows.Forms.Button
	Me.btRestaurarVistaPrevia = New System.Windows.Forms.Button
	Me.gbCapitulo.SuspendLayout()
	Me.gbReanudacionCapitulo.SuspendLayout()
	Me.gbFinalizacionCapitulo.SuspendLayout()
	Me.gbInicioCapitulo.SuspendLayout()
	Me.gbUnidad.SuspendLayout()
	CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
	CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
	Me.gbEstimacion.SuspendLayout()
	Me.gbConfigEstim.SuspendLayout()
	Me.flpBotonesConfig.SuspendLayout()
	Me.ToolStrip1.SuspendLayout()
	Me.gbPresupuesto.SuspendLayout()
	Me.SuspendLayout()
	'
	'Label2
	'
	Me.Label2.AutoSize = True
	Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.Label2.Location = New System.Drawing.Point(325, 74)
	Me.Label2.Name = "Label2"
	Me.Label2.Size = New System.Drawing.Size(105, 13)
	Me.Label2.TabIndex = 6
	Me.Label2.Text = "Tiempo estimado"
	'
	'Label3
	'
	Me.Label3.AutoSize = True
	Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.Label3.Location = New System.Drawing.Point(12, 10)
	Me.Label3.Name = "Label3"
	Me.Label3.Size = New System.Drawing.Size(134, 13)
	Me.Label3.TabIndex = 7
	Me.Label3.Text = "Fecha inicial de la obra"
	'
	'Label4
	'
	Me.Label4.AutoSize = True
	Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.Label4.Location = New System.Drawing.Point(12, 66)
	Me.Label4.Name = "Label4"
	Me.Label4.Size = New System.Drawing.Size(126, 13)
	Me.Label4.TabIndex = 8
	Me.Label4.Text = "Fecha final de la obra"
	'
	'lbUnidadTiempo
	'
	Me.lbUnidadTiempo.AutoSize = True
	Me.lbUnidadTiempo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.lbUnidadTiempo.Location = New System.Drawing.Point(426, 74)
	Me.lbUnidadTiempo.Name = "lbUnidadTiempo"
	Me.lbUnidadTiempo.Size = New System.Drawing.Size(72, 13)
	Me.lbUnidadTiempo.TabIndex = 12
	Me.lbUnidadTiempo.Text = "(en semanas)"
	'
	'Label9
	'
	Me.Label9.AutoSize = True
	Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.Label9.Location = New System.Drawing.Point(12, 38)
	Me.Label9.Name = "Label9"
	Me.Label9.Size = New System.Drawing.Size(204, 13)
	Me.Label9.TabIndex = 16
	Me.Label9.Text = "Duración total (plazo de ejecución)"
	'
	'tbDuracionTotal
	'
	Me.tbDuracionTotal.Location = New System.Drawing.Point(221, 35)
	Me.tbDuracionTotal.Name = "tbDuracionTotal"
	Me.tbDuracionTotal.ReadOnly = True
	Me.tbDuracionTotal.Size = New System.Drawing.Size(59, 21)
	Me.tbDuracionTotal.TabIndex = 20
	Me.tbDuracionTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
	'
	'Label10
	'
	Me.Label10.AutoSize = True
	Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.Label10.Location = New System.Drawing.Point(286, 38)
	Me.Label10.Name = "Label10"
	Me.Label10.Size = New System.Drawing.Size(37, 13)
	Me.Label10.TabIndex = 21
	Me.Label10.Text = "meses"
	'
	'gbCapitulo
	'
	Me.gbCapitulo.Controls.Add(Me.btEliminarDatosCapitulo)
	Me.gbCapitulo.Controls.Add(Me.gbReanudacionCapitulo)
	Me.gbCapitulo.Controls.Add(Me.gbFinalizacionCapitulo)
	Me.gbCapitulo.Controls.Add(Me.gbInicioCapitulo)
	Me.gbCapitulo.Location = New System.Drawing.Point(500, 74)
	Me.gbCapitulo.Name = "gbCapitulo"
	Me.gbCapitulo.Size = New System.Drawing.Size(344, 291)
	Me.gbCapitulo.TabIndex = 24
	Me.gbCapitulo.TabStop = False
	Me.gbCapitulo.Text = "Capítulo C01"
	'
	'btEliminarDatosCapitulo
	'
	Me.btEliminarDatosCapitulo.Image = CType(resources.GetObject("btEliminarDatosCapitulo.Image"), System.Drawing.Image)
	Me.btEliminarDatosCapitulo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
	Me.btEliminarDatosCapitulo.Location = New System.Drawing.Point(223, 234)
	Me.btEliminarDatosCapitulo.Name = "btEliminarDatosCapitulo"
	Me.btEliminarDatosCapitulo.Size = New System.Drawing.Size(103, 38)
	Me.btEliminarDatosCapitulo.TabIndex = 32
	Me.btEliminarDatosCapitulo.Text = "Eliminar datos capítulo     "
	Me.btEliminarDatosCapitulo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
	Me.btEliminarDatosCapitulo.UseVisualStyleBackColor = True
	'
	'gbReanudacionCapitulo
	'
	Me.gbReanudacionCapitulo.Controls.Add(Me.tbDuracionReanudacionCapitulo)
	Me.gbReanudacionCapitulo.Controls.Add(Me.lbUnidadReanudacion)
	Me.gbReanudacionCapitulo.Controls.Add(Me.Label15)
	Me.gbReanudacionCapitulo.Controls.Add(Me.btAsignarReanudacionCapitulo)
	Me.gbReanudacionCapitulo.Controls.Add(Me.tbReanudacionCapitulo)
	Me.gbReanudacionCapitulo.Controls.Add(Me.dtpReanudacionCapitulo)
	Me.gbReanudacionCapitulo.Location = New System.Drawing.Point(6, 146)
	Me.gbReanudacionCapitulo.Name = "gbReanudacionCapitulo"
	Me.gbReanudacionCapitulo.Size = New System.Drawing.Size(200, 82)
	Me.gbReanudacionCapitulo.TabIndex = 1
	Me.gbReanudacionCapitulo.TabStop = False
	Me.gbReanudacionCapitulo.Text = "Fecha de reanudación"
	'
	'tbDuracionReanudacionCapitulo
	'
	Me.tbDuracionReanudacionCapitulo.Location = New System.Drawing.Point(85, 54)
	Me.tbDuracionReanudacionCapitulo.Name = "tbDuracionReanudacionCapitulo"
	Me.tbDuracionReanudacionCapitulo.Size = New System.Drawing.Size(43, 21)
	Me.tbDuracionReanudacionCapitulo.TabIndex = 35
	Me.tbDuracionReanudacionCapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
	'
	'lbUnidadReanudacion
	'
	Me.lbUnidadReanudacion.AutoSize = True
	Me.lbUnidadReanudacion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.lbUnidadReanudacion.Location = New System.Drawing.Point(135, 57)
	Me.lbUnidadReanudacion.Name = "lbUnidadReanudacion"
	Me.lbUnidadReanudacion.Size = New System.Drawing.Size(49, 13)
	Me.lbUnidadReanudacion.TabIndex = 34
	Me.lbUnidadReanudacion.Text = "semanas"
	'
	'Label15
	'
	Me.Label15.AutoSize = True
	Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.Label15.Location = New System.Drawing.Point(30, 57)
	Me.Label15.Name = "Label15"
	Me.Label15.Size = New System.Drawing.Size(49, 13)
	Me.Label15.TabIndex = 33
	Me.Label15.Text = "Duración"
	'
	'btAsignarReanudacionCapitulo
	'
	Me.btAsignarReanudacionCapitulo.Image = CType(resources.GetObject("btAsignarReanudacionCapitulo.Image"), System.Drawing.Image)
	Me.btAsignarReanudacionCapitulo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
	Me.btAsignarReanudacionCapitulo.Location = New System.Drawing.Point(19, 18)
	Me.btAsignarReanudacionCapitulo.Name = "btAsignarReanudacionCapitulo"
	Me.btAsignarReanudacionCapitulo.Size = New System.Drawing.Size(82, 25)
	Me.btAsignarReanudacionCapitulo.TabIndex = 37
	Me.btAsignarReanudacionCapitulo.Text = "Asignar"
	Me.btAsignarReanudacionCapitulo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
	Me.btAsignarReanudacionCapitulo.UseVisualStyleBackColor = True
	'
	'tbReanudacionCapitulo
	'
	Me.tbReanudacionCapitulo.Location = New System.Drawing.Point(19, 20)
	Me.tbReanudacionCapitulo.Name = "tbReanudacionCapitulo"
	Me.tbReanudacionCapitulo.ReadOnly = True
	Me.tbReanudacionCapitulo.Size = New System.Drawing.Size(82, 21)
	Me.tbReanudacionCapitulo.TabIndex = 39
	Me.tbReanudacionCapitulo.Text = "02/05/2007"
	Me.tbReanudacionCapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
	'
	'dtpReanudacionCapitulo
	'
	Me.dtpReanudacionCapitulo.Enabled = False
	Me.dtpReanudacionCapitulo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
	Me.dtpReanudacionCapitulo.Location = New System.Drawing.Point(19, 20)
	Me.dtpReanudacionCapitulo.Name = "dtpReanudacionCapitulo"
	Me.dtpReanudacionCapitulo.Size = New System.Drawing.Size(82, 21)
	Me.dtpReanudacionCapitulo.TabIndex = 36
	'
	'gbFinalizacionCapitulo
	'
	Me.gbFinalizacionCapitulo.Controls.Add(Me.btAsignarFinalCapitulo)
	Me.gbFinalizacionCapitulo.Controls.Add(Me.tbFinalCapitulo)
	Me.gbFinalizacionCapitulo.Controls.Add(Me.dtpFinalCapitulo)
	Me.gbFinalizacionCapitulo.Location = New System.Drawing.Point(215, 146)
	Me.gbFinalizacionCapitulo.Name = "gbFinalizacionCapitulo"
	Me.gbFinalizacionCapitulo.Size = New System.Drawing.Size(120, 82)
	Me.gbFinalizacionCapitulo.TabIndex = 31
	Me.gbFinalizacionCapitulo.TabStop = False
	Me.gbFinalizacionCapitulo.Text = "Fecha de finalización"
	'
	'btAsignarFinalCapitulo
	'
	Me.btAsignarFinalCapitulo.Image = CType(resources.GetObject("btAsignarFinalCapitulo.Image"), System.Drawing.Image)
	Me.btAsignarFinalCapitulo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
	Me.btAsignarFinalCapitulo.Location = New System.Drawing.Point(23, 18)
	Me.btAsignarFinalCapitulo.Name = "btAsignarFinalCapitulo"
	Me.btAsignarFinalCapitulo.Size = New System.Drawing.Size(82, 25)
	Me.btAsignarFinalCapitulo.TabIndex = 38
	Me.btAsignarFinalCapitulo.Text = "Asignar"
	Me.btAsignarFinalCapitulo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
	Me.btAsignarFinalCapitulo.UseVisualStyleBackColor = True
	'
	'tbFinalCapitulo
	'
	Me.tbFinalCapitulo.Location = New System.Drawing.Point(23, 20)
	Me.tbFinalCapitulo.Name = "tbFinalCapitulo"
	Me.tbFinalCapitulo.ReadOnly = True
	Me.tbFinalCapitulo.Size = New System.Drawing.Size(82, 21)
	Me.tbFinalCapitulo.TabIndex = 40
	Me.tbFinalCapitulo.Text = "02/05/2007"
	Me.tbFinalCapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
	'
	'dtpFinalCapitulo
	'
	Me.dtpFinalCapitulo.Enabled = False
	Me.dtpFinalCapitulo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
	Me.dtpFinalCapitulo.Location = New System.Drawing.Point(23, 20)
	Me.dtpFinalCapitulo.Name = "dtpFinalCapitulo"
	Me.dtpFinalCapitulo.Size = New System.Drawing.Size(82, 21)
	Me.dtpFinalCapitulo.TabIndex = 39
	Me.dtpFinalCapitulo.Visible = False
	'
	'gbInicioCapitulo
	'
	Me.gbInicioCapitulo.Controls.Add(Me.btIgualNORNEDOR)
	Me.gbInicioCapitulo.Controls.Add(Me.btFechaFinalAnterior)
	Me.gbInicioCapitulo.Controls.Add(Me.tbDuracionInicioCapitulo)
	Me.gbInicioCapitulo.Controls.Add(Me.lbUnidadInicio)
	Me.gbInicioCapitulo.Controls.Add(Me.Label12)
	Me.gbInicioCapitulo.Controls.Add(Me.btAsignarInicioCapitulo)
	Me.gbInicioCapitulo.Controls.Add(Me.tbInicioCapitulo)
	Me.gbInicioCapitulo.Controls.Add(Me.dtpInicioCapitulo)
	Me.gbInicioCapitulo.Location = New System.Drawing.Point(6, 20)
	Me.gbInicioCapitulo.Name = "gbInicioCapitulo"
	Me.gbInicioCapitulo.Size = New System.Drawing.Size(326, 120)
	Me.gbInicioCapitulo.TabIndex = 0
	Me.gbInicioCapitulo.TabStop = False
	Me.gbInicioCapitulo.Text = "Fecha de inicio"
	'
	'btIgualNORNEDOR
	'
	Me.btIgualNORNEDOR.Image = CType(resources.GetObject("btIgualNORNEDOR.Image"), System.Drawing.Image)
	Me.btIgualNORNEDOR.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
	Me.btIgualNORNEDOR.Location = New System.Drawing.Point(197, 71)
	Me.btIgualNORNEDOR.Name = "btIgualNORNEDOR"
	Me.btIgualNORNEDOR.Size = New System.Drawing.Size(123, 38)
	Me.btIgualNORNEDOR.TabIndex = 33
	Me.btIgualNORNEDOR.Text = "Igual estimación NORNEDOR      "
	Me.btIgualNORNEDOR.TextAlign = System.Drawing.ContentAlignment.MiddleRight
	Me.btIgualNORNEDOR.UseVisualStyleBackColor = True
	'
	'btFechaFinalAnterior
	'
	Me.btFechaFinalAnterior.Image = CType(resources.GetObject("btFechaFinalAnterior.Image"), System.Drawing.Image)
	Me.btFechaFinalAnterior.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
	Me.btFechaFinalAnterior.Location = New System.Drawing.Point(197, 24)
	Me.btFechaFinalAnterior.Name = "btFechaFinalAnterior"
	Me.btFechaFinalAnterior.Size = New System.Drawing.Size(123, 38)
	Me.btFechaFinalAnterior.TabIndex = 30
	Me.btFechaFinalAnterior.Text = "          Usar fecha            final anterior   "
	Me.btFechaFinalAnterior.TextAlign = System.Drawing.ContentAlignment.MiddleRight
	Me.btFechaFinalAnterior.UseVisualStyleBackColor = True
	'
	'tbDuracionInicioCapitulo
	'
	Me.tbDuracionInicioCapitulo.Location = New System.Drawing.Point(85, 81)
	Me.tbDuracionInicioCapitulo.Name = "tbDuracionInicioCapitulo"
	Me.tbDuracionInicioCapitulo.Size = New System.Drawing.Size(43, 21)
	Me.tbDuracionInicioCapitulo.TabIndex = 28
	Me.tbDuracionInicioCapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
	'
	'lbUnidadInicio
	'
	Me.lbUnidadInicio.AutoSize = True
	Me.lbUnidadInicio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.lbUnidadInicio.Location = New System.Drawing.Point(134, 84)
	Me.lbUnidadInicio.Name = "lbUnidadInicio"
	Me.lbUnidadInicio.Size = New System.Drawing.Size(49, 13)
	Me.lbUnidadInicio.TabIndex = 27
	Me.lbUnidadInicio.Text = "semanas"
	'
	'Label12
	'
	Me.Label12.AutoSize = True
	Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.Label12.Location = New System.Drawing.Point(30, 84)
	Me.Label12.Name = "Label12"
	Me.Label12.Size = New System.Drawing.Size(49, 13)
	Me.Label12.TabIndex = 26
	Me.Label12.Text = "Duración"
	'
	'btAsignarInicioCapitulo
	'
	Me.btAsignarInicioCapitulo.Image = CType(resources.GetObject("btAsignarInicioCapitulo.Image"), System.Drawing.Image)
	Me.btAsignarInicioCapitulo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
	Me.btAsignarInicioCapitulo.Location = New System.Drawing.Point(19, 31)
	Me.btAsignarInicioCapitulo.Name = "btAsignarInicioCapitulo"
	Me.btAsignarInicioCapitulo.Size = New System.Drawing.Size(82, 25)
	Me.btAsignarInicioCapitulo.TabIndex = 32
	Me.btAsignarInicioCapitulo.Text = "Asignar"
	Me.btAsignarInicioCapitulo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
	Me.btAsignarInicioCapitulo.UseVisualStyleBackColor = True
	'
	'tbInicioCapitulo
	'
	Me.tbInicioCapitulo.Location = New System.Drawing.Point(19, 33)
	Me.tbInicioCapitulo.Name = "tbInicioCapitulo"
	Me.tbInicioCapitulo.ReadOnly = True
	Me.tbInicioCapitulo.Size = New System.Drawing.Size(82, 21)
	Me.tbInicioCapitulo.TabIndex = 39
	Me.tbInicioCapitulo.Text = "02/05/2007"
	Me.tbInicioCapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
	'
	'dtpInicioCapitulo
	'
	Me.dtpInicioCapitulo.Enabled = False
	Me.dtpInicioCapitulo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
	Me.dtpInicioCapitulo.Location = New System.Drawing.Point(19, 33)
	Me.dtpInicioCapitulo.Name = "dtpInicioCapitulo"
	Me.dtpInicioCapitulo.Size = New System.Drawing.Size(82, 21)
	Me.dtpInicioCapitulo.TabIndex = 33
	Me.dtpInicioCapitulo.Visible = False
	'
	'btImprimir
	'
	Me.btImprimir.Image = CType(resources.GetObject("btImprimir.Image"), System.Drawing.Image)
	Me.btImprimir.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
	Me.btImprimir.Location = New System.Drawing.Point(689, 371)
	Me.btImprimir.Name = "btImprimir"
	Me.btImprimir.Size = New System.Drawing.Size(146, 30)
	Me.btImprimir.TabIndex = 27
	Me.btImprimir.Text = "Imprimir / Exportar ..."
	Me.btImprimir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
	Me.btImprimir.UseVisualStyleBackColor = True
	'
	'btSalir
	'
	Me.btSalir.Location = New System.Drawing.Point(614, 371)
	Me.btSalir.Name = "btSalir"
	Me.btSalir.Size = New System.Drawing.Size(69, 30)
	Me.btSalir.TabIndex = 28
	Me.btSalir.Text = "Salir"
	Me.btSalir.UseVisualStyleBackColor = True
	'
	'gbUnidad
	'
	Me.gbUnidad.Controls.Add(Me.rbDias)
	Me.gbUnidad.Controls.Add(Me.rbMeses)
	Me.gbUnidad.Controls.Add(Me.rbSemanas)
	Me.gbUnidad.Location = New System.Drawing.Point(640, 7)
	Me.gbUnidad.Name = "gbUnidad"
	Me.gbUnidad.Size = New System.Drawing.Size(204, 38)
	Me.gbUnidad.TabIndex = 29
	Me.gbUnidad.TabStop = False
	Me.gbUnidad.Text = "Unidad de tiempo a emplear"
	'
	'rbDias
	'
	Me.rbDias.AutoSize = True
	Me.rbDias.Location = New System.Drawing.Point(17, 15)
	Me.rbDias.Name = "rbDias"
	Me.rbDias.Size = New System.Drawing.Size(44, 17)
	Me.rbDias.TabIndex = 2
	Me.rbDias.TabStop = True
	Me.rbDias.Text = "días"
	Me.rbDias.UseVisualStyleBackColor = True
	'
	'rbMeses
	'
	Me.rbMeses.AutoSize = True
	Me.rbMeses.Location = New System.Drawing.Point(140, 15)
	Me.rbMeses.Name = "rbMeses"
	Me.rbMeses.Size = New System.Drawing.Size(55, 17)
	Me.rbMeses.TabIndex = 1
	Me.rbMeses.TabStop = True
	Me.rbMeses.Text = "meses"
	Me.rbMeses.UseVisualStyleBackColor = True
	'
	'rbSemanas
	'
	Me.rbSemanas.AutoSize = True
	Me.rbSemanas.Location = New System.Drawing.Point(67, 15)
	Me.rbSemanas.Name = "rbSemanas"
	Me.rbSemanas.Size = New System.Drawing.Size(67, 17)
	Me.rbSemanas.TabIndex = 0
	Me.rbSemanas.TabStop = True
	Me.rbSemanas.Text = "semanas"
	Me.rbSemanas.UseVisualStyleBackColor = True
	'
	'PictureBox1
	'
	Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
	Me.PictureBox1.Location = New System.Drawing.Point(306, 69)
	Me.PictureBox1.Name = "PictureBox1"
	Me.PictureBox1.Size = New System.Drawing.Size(18, 21)
	Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
	Me.PictureBox1.TabIndex = 32
	Me.PictureBox1.TabStop = False
	'
	'btAsignarInicioObra
	'
	Me.btAsignarInicioObra.Image = CType(resources.GetObject("btAsignarInicioObra.Image"), System.Drawing.Image)
	Me.btAsignarInicioObra.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
	Me.btAsignarInicioObra.Location = New System.Drawing.Point(152, 5)
	Me.btAsignarInicioObra.Name = "btAsignarInicioObra"
	Me.btAsignarInicioObra.Size = New System.Drawing.Size(82, 25)
	Me.btAsignarInicioObra.TabIndex = 35
	Me.btAsignarInicioObra.Text = "Asignar"
	Me.btAsignarInicioObra.TextAlign = System.Drawing.ContentAlignment.MiddleRight
	Me.btAsignarInicioObra.UseVisualStyleBackColor = True
	'
	'dtpInicioObra
	'
	Me.dtpInicioObra.Enabled = False
	Me.dtpInicioObra.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
	Me.dtpInicioObra.Location = New System.Drawing.Point(152, 7)
	Me.dtpInicioObra.Name = "dtpInicioObra"
	Me.dtpInicioObra.Size = New System.Drawing.Size(82, 21)
	Me.dtpInicioObra.TabIndex = 36
	Me.dtpInicioObra.Visible = False
	'
	'dtpFinalObra
	'
	Me.dtpFinalObra.Enabled = False
	Me.dtpFinalObra.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
	Me.dtpFinalObra.Location = New System.Drawing.Point(152, 63)
	Me.dtpFinalObra.Name = "dtpFinalObra"
	Me.dtpFinalObra.Size = New System.Drawing.Size(82, 21)
	Me.dtpFinalObra.TabIndex = 37
	Me.dtpFinalObra.Visible = False
	'
	'tbFinalObra
	'
	Me.tbFinalObra.Location = New System.Drawing.Point(152, 63)
	Me.tbFinalObra.Name = "tbFinalObra"
	Me.tbFinalObra.ReadOnly = True
	Me.tbFinalObra.Size = New System.Drawing.Size(82, 21)
	Me.tbFinalObra.TabIndex = 38
	Me.tbFinalObra.Text = "02/05/2007"
	Me.tbFinalObra.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
	'
	'tbInicioObra
	'
	Me.tbInicioObra.Location = New System.Drawing.Point(152, 7)
	Me.tbInicioObra.Name = "tbInicioObra"
	Me.tbInicioObra.ReadOnly = True
	Me.tbInicioObra.Size = New System.Drawing.Size(82, 21)
	Me.tbInicioObra.TabIndex = 39
	Me.tbInicioObra.Text = "02/05/2007"
	Me.tbInicioObra.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
	'
	'FlexGrid
	'
	Me.FlexGrid.AllowEditing = False
	Me.FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
	Me.FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
	Me.FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
	Me.FlexGrid.AutoResize = False
	Me.FlexGrid.BackColor = System.Drawing.Color.AliceBlue
	Me.FlexGrid.ColumnInfo = resources.GetString("FlexGrid.ColumnInfo")
	Me.FlexGrid.EditOptions = CType(23, C1.Win.C1FlexGrid.EditFlags)
	Me.FlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Inset
	Me.FlexGrid.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.FlexGrid.ForeColor = System.Drawing.Color.Black
	Me.FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
	Me.FlexGrid.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
	Me.FlexGrid.Location = New System.Drawing.Point(12, 90)
	Me.FlexGrid.Name = "FlexGrid"
	Me.FlexGrid.Rows.Count = 1
	Me.FlexGrid.Rows.DefaultSize = 18
	Me.FlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
	Me.FlexGrid.ShowCellLabels = True
	Me.FlexGrid.ShowCursor = True
	Me.FlexGrid.ShowSort = False
	Me.FlexGrid.Size = New System.Drawing.Size(482, 275)
	Me.FlexGrid.StyleInfo = resources.GetString("FlexGrid.StyleInfo")
	Me.FlexGrid.TabIndex = 40
	'
	'btHitos
	'
	Me.btHitos.Location = New System.Drawing.Point(21, 371)
	Me.btHitos.Name = "btHitos"
	Me.btHitos.Size = New System.Drawing.Size(135, 30)
	Me.btHitos.TabIndex = 41
	Me.btHitos.Text = "Editar hitos de la obra"
	Me.btHitos.UseVisualStyleBackColor = True
	'
	'btConfigEstim
	'
	Me.btConfigEstim.Location = New System.Drawing.Point(174, 371)
	Me.btConfigEstim.Name = "btConfigEstim"
	Me.btConfigEstim.Size = New System.Drawing.Size(135, 30)
	Me.btConfigEstim.TabIndex = 42
	Me.btConfigEstim.Text = "Configurar estimación"
	Me.btConfigEstim.UseVisualStyleBackColor = True
	'
	'gbEstimacion
	'
	Me.gbEstimacion.Controls.Add(Me.lbEuroMes)
	Me.gbEstimacion.Controls.Add(Me.tbRelacion)
	Me.gbEstimacion.Controls.Add(Me.cbRelacionTipo)
	Me.gbEstimacion.Controls.Add(Me.rbUtilizarRelacion)
	Me.gbEstimacion.Controls.Add(Me.rbUtilizarDescomposiciones)
	Me.gbEstimacion.Location = New System.Drawing.Point(6, 49)
	Me.gbEstimacion.Name = "gbEstimacion"
	Me.gbEstimacion.Size = New System.Drawing.Size(332, 140)
	Me.gbEstimacion.TabIndex = 43
	Me.gbEstimacion.TabStop = False
	Me.gbEstimacion.Text = "Estimación realizada por NORNEDOR"
	'
	'lbEuroMes
	'
	Me.lbEuroMes.AutoSize = True
	Me.lbEuroMes.Location = New System.Drawing.Point(118, 107)
	Me.lbEuroMes.Name = "lbEuroMes"
	Me.lbEuroMes.Size = New System.Drawing.Size(42, 13)
	Me.lbEuroMes.TabIndex = 4
	Me.lbEuroMes.Text = "€ / mes"
	'
	'tbRelacion
	'
	Me.tbRelacion.Location = New System.Drawing.Point(47, 104)
	Me.tbRelacion.Name = "tbRelacion"
	Me.tbRelacion.ReadOnly = True
	Me.tbRelacion.Size = New System.Drawing.Size(65, 21)
	Me.tbRelacion.TabIndex = 3
	Me.tbRelacion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
	'
	'cbRelacionTipo
	'
	Me.cbRelacionTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
	Me.cbRelacionTipo.FormattingEnabled = True
	Me.cbRelacionTipo.Location = New System.Drawing.Point(47, 76)
	Me.cbRelacionTipo.Name = "cbRelacionTipo"
	Me.cbRelacionTipo.Size = New System.Drawing.Size(252, 21)
	Me.cbRelacionTipo.TabIndex = 2
	'
	'rbUtilizarRelacion
	'
	Me.rbUtilizarRelacion.AutoSize = True
	Me.rbUtilizarRelacion.Checked = True
	Me.rbUtilizarRelacion.Location = New System.Drawing.Point(10, 53)
	Me.rbUtilizarRelacion.Name = "rbUtilizarRelacion"
	Me.rbUtilizarRelacion.Size = New System.Drawing.Size(321, 17)
	Me.rbUtilizarRelacion.TabIndex = 1
	Me.rbUtilizarRelacion.TabStop = True
	Me.rbUtilizarRelacion.Text = "Aplicar relación  (importe / tiempo) según el tipo de edificación"
	Me.rbUtilizarRelacion.UseVisualStyleBackColor = True
	'
	'rbUtilizarDescomposiciones
	'
	Me.rbUtilizarDescomposiciones.AutoSize = True
	Me.rbUtilizarDescomposiciones.Location = New System.Drawing.Point(10, 28)
	Me.rbUtilizarDescomposiciones.Name = "rbUtilizarDescomposiciones"
	Me.rbUtilizarDescomposiciones.Size = New System.Drawing.Size(212, 17)
	Me.rbUtilizarDescomposiciones.TabIndex = 0
	Me.rbUtilizarDescomposiciones.Text = "Estimar utilizando las descomposiciones"
	Me.rbUtilizarDescomposiciones.UseVisualStyleBackColor = True
	'
	'gbConfigEstim
	'
	Me.gbConfigEstim.BackColor = System.Drawing.Color.White
	Me.gbConfigEstim.Controls.Add(Me.flpBotonesConfig)
	Me.gbConfigEstim.Controls.Add(Me.gbPresupuesto)
	Me.gbConfigEstim.Controls.Add(Me.gbEstimacion)
	Me.gbConfigEstim.Location = New System.Drawing.Point(21, 82)
	Me.gbConfigEstim.Name = "gbConfigEstim"
	Me.gbConfigEstim.Size = New System.Drawing.Size(344, 291)
	Me.gbConfigEstim.TabIndex = 44
	Me.gbConfigEstim.TabStop = False
	Me.gbConfigEstim.Text = "Configuración de la estimación"
	Me.gbConfigEstim.Visible = False
	'
	'flpBotonesConfig
	'
	Me.flpBotonesConfig.BackColor = System.Drawing.Color.Transparent
	Me.flpBotonesConfig.Controls.Add(Me.ToolStrip1)
	Me.flpBotonesConfig.Location = New System.Drawing.Point(317, 10)
	Me.flpBotonesConfig.Name = "flpBotonesConfig"
	Me.flpBotonesConfig.Size = New System.Drawing.Size(21, 22)
	Me.flpBotonesConfig.TabIndex = 46
	'
	'ToolStrip1
	'
	Me.ToolStrip1.BackColor = System.Drawing.Color.Transparent
	Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
	Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
	Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCerrarConfig})
	Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
	Me.ToolStrip1.Name = "ToolStrip1"
	Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
	Me.ToolStrip1.Size = New System.Drawing.Size(24, 25)
	Me.ToolStrip1.TabIndex = 0
	Me.ToolStrip1.Text = "ToolStrip1"
	'
	'tsbCerrarConfig
	'
	Me.tsbCerrarConfig.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
	Me.tsbCerrarConfig.Image = CType(resources.GetObject("tsbCerrarConfig.Image"), System.Drawing.Image)
	Me.tsbCerrarConfig.ImageTransparentColor = System.Drawing.Color.Magenta
	Me.tsbCerrarConfig.Name = "tsbCerrarConfig"
	Me.tsbCerrarConfig.Size = New System.Drawing.Size(21, 20)
	Me.tsbCerrarConfig.Text = "Cerrar configuración"
	'
	'gbPresupuesto
	'
	Me.gbPresupuesto.Controls.Add(Me.rbTipo)
	Me.gbPresupuesto.Controls.Add(Me.rbReal)
	Me.gbPresupuesto.Location = New System.Drawing.Point(6, 203)
	Me.gbPresupuesto.Name = "gbPresupuesto"
	Me.gbPresupuesto.Size = New System.Drawing.Size(332, 62)
	Me.gbPresupuesto.TabIndex = 45
	Me.gbPresupuesto.TabStop = False
	Me.gbPresupuesto.Text = "Cantidades a utilizar para la estimación"
	'
	'rbTipo
	'
	Me.rbTipo.AutoSize = True
	Me.rbTipo.Location = New System.Drawing.Point(183, 27)
	Me.rbTipo.Name = "rbTipo"
	Me.rbTipo.Size = New System.Drawing.Size(106, 17)
	Me.rbTipo.TabIndex = 1
	Me.rbTipo.TabStop = True
	Me.rbTipo.Text = "Presupuesto tipo"
	Me.rbTipo.UseVisualStyleBackColor = True
	'
	'rbReal
	'
	Me.rbReal.AutoSize = True
	Me.rbReal.Location = New System.Drawing.Point(33, 27)
	Me.rbReal.Name = "rbReal"
	Me.rbReal.Size = New System.Drawing.Size(106, 17)
	Me.rbReal.TabIndex = 0
	Me.rbReal.TabStop = True
	Me.rbReal.Text = "Presupuesto real"
	Me.rbReal.UseVisualStyleBackColor = True
	'
	'WebBrowser1
	'
	Me.WebBrowser1.Location = New System.Drawing.Point(12, 407)
	Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
	Me.WebBrowser1.Name = "WebBrowser1"
	Me.WebBrowser1.Size = New System.Drawing.Size(832, 122)
	Me.WebBrowser1.TabIndex = 50
	'
	'cbVistaPrevia
	'
	Me.cbVistaPrevia.AutoSize = True
	Me.cbVistaPrevia.Location = New System.Drawing.Point(384, 380)
	Me.cbVistaPrevia.Name = "cbVistaPrevia"
	Me.cbVistaPrevia.Size = New System.Drawing.Size(98, 17)
	Me.cbVistaPrevia.TabIndex = 48
	Me.cbVistaPrevia.Text = "Vista preliminar"
	Me.cbVistaPrevia.UseVisualStyleBackColor = True
	'
	'btMaximizarVistaPrevia
	'
	Me.btMaximizarVistaPrevia.Image = CType(resources.GetObject("btMaximizarVistaPrevia.Image"), System.Drawing.Image)
	Me.btMaximizarVistaPrevia.Location = New System.Drawing.Point(825, 449)
	Me.btMaximizarVistaPrevia.Name = "btMaximizarVistaPrevia"
	Me.btMaximizarVistaPrevia.Size = New System.Drawing.Size(25, 25)
	Me.btMaximizarVistaPrevia.TabIndex = 49
	Me.btMaximizarVistaPrevia.UseVisualStyleBackColor = True
	'
	'btRestaurarVistaPrevia
	'
	Me.btRestaurarVistaPrevia.Image = CType(resources.GetObject("btRestaurarVistaPrevia.Image"), System.Drawing.Image)
	Me.btRestaurarVistaPrevia.Location = New System.Drawing.Point(825, 428)
	Me.btRestaurarVistaPrevia.Name = "btRestaurarVistaPrevia"
	Me.btRestaurarVistaPrevia.Size = New System.Drawing.Size(25, 25)
	Me.btRestaurarVistaPrevia.TabIndex = 50
	Me.btRestaurarVistaPrevia.UseVisualStyleBackColor = True
	Me.btRestaurarVistaPrevia.Visible = False
	'
	'frmTimePlanning
	'
	Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
	Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
	Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
	Me.ClientSize = New System.Drawing.Size(853, 476)
	Me.Controls.Add(Me.btRestaurarVistaPrevia)
	Me.Controls.Add(Me.btMaximizarVistaPrevia)
	Me.Controls.Add(Me.cbVistaPrevia)
	Me.Controls.Add(Me.WebBrowser1)
	Me.Controls.Add(Me.gbConfigEstim)
	Me.Controls.Add(Me.btConfigEstim)
	Me.Controls.Add(Me.btHitos)
	Me.Controls.Add(Me.PictureBox1)
	Me.Controls.Add(Me.gbUnidad)
	Me.Controls.Add(Me.btSalir)
	Me.Controls.Add(Me.btImprimir)
	Me.Controls.Add(Me.gbCapitulo)
	Me.Controls.Add(Me.Label10)
	Me.Controls.Add(Me.tbDuracionTotal)
	Me.Controls.Add(Me.Label9)
	Me.Controls.Add(Me.lbUnidadTiempo)
	Me.Controls.Add(Me.Label4)
	Me.Controls.Add(Me.Label3)
	Me.Controls.Add(Me.Label2)
	Me.Controls.Add(Me.btAsignarInicioObra)
	Me.Controls.Add(Me.tbInicioObra)
	Me.Controls.Add(Me.dtpInicioObra)
	Me.Controls.Add(Me.FlexGrid)
	Me.Controls.Add(Me.tbFinalObra)
	Me.Controls.Add(Me.dtpFinalObra)
	Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	Me.ForeColor = System.Drawing.Color.MidnightBlue
	Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
	Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
	Me.Location = New System.Drawing.Point(100, 30)
	Me.MaximizeBox = False
	Me.MinimizeBox = False
	Me.Name = "frmTimePlanning"
	Me.ShowInTaskbar = False
	Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
	Me.Text = "Seguimiento del plan de tiempos"
	Me.TopMost = True
	Me.gbCapitulo.ResumeLayout(False)
	Me.gbReanudacionCapitulo.ResumeLayout(False)
	Me.gbReanudacionCapitulo.PerformLayout()
	Me.gbFinalizacionCapitulo.ResumeLayout(False)
	Me.gbFinalizacionCapitulo.PerformLayout()
	Me.gbInicioCapitulo.ResumeLayout(False)
	Me.gbInicioCapitulo.PerformLayout()
	Me.gbUnidad.ResumeLayout(False)
	Me.gbUnidad.PerformLayout()
	CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
	CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
	Me.gbEstimacion.ResumeLayout(False)
	Me.gbEstimacion.PerformLayout()
	Me.gbConfigEstim.ResumeLayout(False)
	Me.flpBotonesConfig.ResumeLayout(False)
	Me.flpBotonesConfig.PerformLayout()
	Me.ToolStrip1.ResumeLayout(False)
	Me.ToolStrip1.PerformLayout()
	Me.gbPresupuesto.ResumeLayout(False)
	Me.gbPresupuesto.PerformLayout()
	Me.ResumeLayout(False)
	Me.PerformLayout()

    End Sub
End Class
