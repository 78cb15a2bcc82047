<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportCDCC
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportCDCC))
        Me.cbLineas = New System.Windows.Forms.CheckBox
        Me.cbCompacto = New System.Windows.Forms.CheckBox
        Me.cbCab1 = New System.Windows.Forms.ComboBox
        Me.cbPrecios = New System.Windows.Forms.CheckBox
        Me.cbCab2 = New System.Windows.Forms.ComboBox
        Me.cbTextos = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cbCab3 = New System.Windows.Forms.ComboBox
        Me.tbPag = New System.Windows.Forms.TextBox
        Me.btContinuar = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.btMargenes = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.rbCapitulos = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbHasta = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbDesde = New System.Windows.Forms.ComboBox
        Me.rbSeleccion = New System.Windows.Forms.RadioButton
        Me.rbTodos = New System.Windows.Forms.RadioButton
        Me.cbLogotipo = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbTituloCert = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btConfigurarLogo = New System.Windows.Forms.Button
        Me.cbPorcentajes = New System.Windows.Forms.CheckBox
        Me.cbCantidades = New System.Windows.Forms.CheckBox
        Me.cbUltimaCert = New System.Windows.Forms.CheckBox
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btVolver = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.btCCC4 = New System.Windows.Forms.Button
        Me.btCCC3 = New System.Windows.Forms.Button
        Me.btCCC2 = New System.Windows.Forms.Button
        Me.btCCC1 = New System.Windows.Forms.Button
        Me.cbTCC4 = New System.Windows.Forms.ComboBox
        Me.cbTCC3 = New System.Windows.Forms.ComboBox
        Me.cbTCC2 = New System.Windows.Forms.ComboBox
        Me.cbTCC1 = New System.Windows.Forms.ComboBox
        Me.rbCC4 = New System.Windows.Forms.RadioButton
        Me.rbCC3 = New System.Windows.Forms.RadioButton
        Me.rbCC2 = New System.Windows.Forms.RadioButton
        Me.rbCC1 = New System.Windows.Forms.RadioButton
        Me.cbCC = New System.Windows.Forms.CheckBox
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiCualquiera = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiBlanco = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiAmarillo = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiNaranja = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiRosa = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiRojo = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiVerde = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiAzul = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiCyan = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiMagenta = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiMarron = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiNegro = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbLineas
        '
        Me.cbLineas.AutoSize = True
        Me.cbLineas.Location = New System.Drawing.Point(22, 89)
        Me.cbLineas.Name = "cbLineas"
        Me.cbLineas.Size = New System.Drawing.Size(160, 17)
        Me.cbLineas.TabIndex = 3
        Me.cbLineas.Text = "Incluir líneas de certificación"
        Me.cbLineas.UseVisualStyleBackColor = True
        '
        'cbCompacto
        '
        Me.cbCompacto.AutoSize = True
        Me.cbCompacto.Location = New System.Drawing.Point(22, 158)
        Me.cbCompacto.Name = "cbCompacto"
        Me.cbCompacto.Size = New System.Drawing.Size(137, 17)
        Me.cbCompacto.TabIndex = 4
        Me.cbCompacto.Text = "Presentación compacta"
        Me.cbCompacto.UseVisualStyleBackColor = True
        '
        'cbCab1
        '
        Me.cbCab1.FormattingEnabled = True
        Me.cbCab1.Location = New System.Drawing.Point(20, 14)
        Me.cbCab1.Name = "cbCab1"
        Me.cbCab1.Size = New System.Drawing.Size(233, 21)
        Me.cbCab1.TabIndex = 0
        '
        'cbPrecios
        '
        Me.cbPrecios.AutoSize = True
        Me.cbPrecios.Location = New System.Drawing.Point(22, 66)
        Me.cbPrecios.Name = "cbPrecios"
        Me.cbPrecios.Size = New System.Drawing.Size(92, 17)
        Me.cbPrecios.TabIndex = 2
        Me.cbPrecios.Text = "Incluir precios"
        Me.cbPrecios.UseVisualStyleBackColor = True
        '
        'cbCab2
        '
        Me.cbCab2.FormattingEnabled = True
        Me.cbCab2.Location = New System.Drawing.Point(20, 36)
        Me.cbCab2.Name = "cbCab2"
        Me.cbCab2.Size = New System.Drawing.Size(233, 21)
        Me.cbCab2.TabIndex = 1
        '
        'cbTextos
        '
        Me.cbTextos.AutoSize = True
        Me.cbTextos.Location = New System.Drawing.Point(22, 43)
        Me.cbTextos.Name = "cbTextos"
        Me.cbTextos.Size = New System.Drawing.Size(121, 17)
        Me.cbTextos.TabIndex = 1
        Me.cbTextos.Text = "Incluir textos largos"
        Me.cbTextos.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(191, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Página inicial"
        '
        'tbFecha
        '
        Me.tbFecha.Location = New System.Drawing.Point(6, 32)
        Me.tbFecha.Name = "tbFecha"
        Me.tbFecha.Size = New System.Drawing.Size(178, 21)
        Me.tbFecha.TabIndex = 3
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cbCab3)
        Me.GroupBox4.Controls.Add(Me.cbCab2)
        Me.GroupBox4.Controls.Add(Me.cbCab1)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 103)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(266, 84)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Cabecera"
        '
        'cbCab3
        '
        Me.cbCab3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCab3.FormattingEnabled = True
        Me.cbCab3.Location = New System.Drawing.Point(20, 58)
        Me.cbCab3.Name = "cbCab3"
        Me.cbCab3.Size = New System.Drawing.Size(233, 21)
        Me.cbCab3.TabIndex = 3
        '
        'tbPag
        '
        Me.tbPag.Location = New System.Drawing.Point(206, 32)
        Me.tbPag.Name = "tbPag"
        Me.tbPag.Size = New System.Drawing.Size(37, 21)
        Me.tbPag.TabIndex = 5
        Me.tbPag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.Location = New System.Drawing.Point(436, 276)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 30)
        Me.btContinuar.TabIndex = 15
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Lugar y fecha"
        '
        'btMargenes
        '
        Me.btMargenes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMargenes.Location = New System.Drawing.Point(11, 286)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(126, 25)
        Me.btMargenes.TabIndex = 13
        Me.btMargenes.Text = "Configurar márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tbPag)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.tbFecha)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Location = New System.Drawing.Point(11, 193)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(266, 64)
        Me.GroupBox5.TabIndex = 12
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Pie de página"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(147, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Hasta"
        '
        'rbCapitulos
        '
        Me.rbCapitulos.AutoSize = True
        Me.rbCapitulos.Location = New System.Drawing.Point(25, 42)
        Me.rbCapitulos.Name = "rbCapitulos"
        Me.rbCapitulos.Size = New System.Drawing.Size(69, 17)
        Me.rbCapitulos.TabIndex = 2
        Me.rbCapitulos.Text = "Capítulos"
        Me.rbCapitulos.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Desde"
        '
        'cbHasta
        '
        Me.cbHasta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHasta.FormattingEnabled = True
        Me.cbHasta.Location = New System.Drawing.Point(188, 62)
        Me.cbHasta.Name = "cbHasta"
        Me.cbHasta.Size = New System.Drawing.Size(65, 21)
        Me.cbHasta.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbHasta)
        Me.GroupBox1.Controls.Add(Me.cbDesde)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.rbCapitulos)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.rbSeleccion)
        Me.GroupBox1.Controls.Add(Me.rbTodos)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(266, 94)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Intervalo de capítulos"
        '
        'cbDesde
        '
        Me.cbDesde.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDesde.FormattingEnabled = True
        Me.cbDesde.Location = New System.Drawing.Point(76, 62)
        Me.cbDesde.Name = "cbDesde"
        Me.cbDesde.Size = New System.Drawing.Size(65, 21)
        Me.cbDesde.TabIndex = 3
        '
        'rbSeleccion
        '
        Me.rbSeleccion.AutoSize = True
        Me.rbSeleccion.Location = New System.Drawing.Point(147, 19)
        Me.rbSeleccion.Name = "rbSeleccion"
        Me.rbSeleccion.Size = New System.Drawing.Size(69, 17)
        Me.rbSeleccion.TabIndex = 1
        Me.rbSeleccion.Text = "Selección"
        Me.rbSeleccion.UseVisualStyleBackColor = True
        '
        'rbTodos
        '
        Me.rbTodos.AutoSize = True
        Me.rbTodos.Checked = True
        Me.rbTodos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTodos.Location = New System.Drawing.Point(25, 19)
        Me.rbTodos.Name = "rbTodos"
        Me.rbTodos.Size = New System.Drawing.Size(55, 17)
        Me.rbTodos.TabIndex = 0
        Me.rbTodos.TabStop = True
        Me.rbTodos.Text = "Todos"
        Me.rbTodos.UseVisualStyleBackColor = True
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(22, 20)
        Me.cbLogotipo.Name = "cbLogotipo"
        Me.cbLogotipo.Size = New System.Drawing.Size(96, 17)
        Me.cbLogotipo.TabIndex = 0
        Me.cbLogotipo.Text = "Incluir logotipo"
        Me.cbLogotipo.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.tbTituloCert)
        Me.GroupBox3.Location = New System.Drawing.Point(289, 22)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(237, 45)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Título"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Nº de certificación"
        '
        'tbTituloCert
        '
        Me.tbTituloCert.Location = New System.Drawing.Point(114, 16)
        Me.tbTituloCert.Name = "tbTituloCert"
        Me.tbTituloCert.Size = New System.Drawing.Size(111, 21)
        Me.tbTituloCert.TabIndex = 4
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btConfigurarLogo)
        Me.GroupBox2.Controls.Add(Me.cbPorcentajes)
        Me.GroupBox2.Controls.Add(Me.cbCantidades)
        Me.GroupBox2.Controls.Add(Me.cbCompacto)
        Me.GroupBox2.Controls.Add(Me.cbLineas)
        Me.GroupBox2.Controls.Add(Me.cbPrecios)
        Me.GroupBox2.Controls.Add(Me.cbTextos)
        Me.GroupBox2.Controls.Add(Me.cbLogotipo)
        Me.GroupBox2.Location = New System.Drawing.Point(289, 70)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(237, 187)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Opciones"
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btConfigurarLogo.Location = New System.Drawing.Point(124, 17)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(24, 20)
        Me.btConfigurarLogo.TabIndex = 67
        Me.btConfigurarLogo.Text = "..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'cbPorcentajes
        '
        Me.cbPorcentajes.AutoSize = True
        Me.cbPorcentajes.Location = New System.Drawing.Point(22, 135)
        Me.cbPorcentajes.Name = "cbPorcentajes"
        Me.cbPorcentajes.Size = New System.Drawing.Size(115, 17)
        Me.cbPorcentajes.TabIndex = 6
        Me.cbPorcentajes.Text = "Incluir porcentajes"
        Me.cbPorcentajes.UseVisualStyleBackColor = True
        '
        'cbCantidades
        '
        Me.cbCantidades.AutoSize = True
        Me.cbCantidades.Location = New System.Drawing.Point(22, 112)
        Me.cbCantidades.Name = "cbCantidades"
        Me.cbCantidades.Size = New System.Drawing.Size(157, 17)
        Me.cbCantidades.TabIndex = 5
        Me.cbCantidades.Text = "Incluir medición proyectada"
        Me.cbCantidades.UseVisualStyleBackColor = True
        '
        'cbUltimaCert
        '
        Me.cbUltimaCert.AutoSize = True
        Me.cbUltimaCert.Location = New System.Drawing.Point(11, 263)
        Me.cbUltimaCert.Name = "cbUltimaCert"
        Me.cbUltimaCert.Size = New System.Drawing.Size(176, 17)
        Me.cbUltimaCert.TabIndex = 16
        Me.cbUltimaCert.Text = "Mostrar sólo última certificación"
        Me.cbUltimaCert.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(360, 276)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(70, 30)
        Me.btCancelar.TabIndex = 17
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.BackColor = System.Drawing.Color.Transparent
        Me.btVolver.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btVolver.Image = CType(resources.GetObject("btVolver.Image"), System.Drawing.Image)
        Me.btVolver.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btVolver.Location = New System.Drawing.Point(288, 276)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(66, 30)
        Me.btVolver.TabIndex = 80
        Me.btVolver.Text = "Volver"
        Me.btVolver.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btVolver.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btCCC4)
        Me.GroupBox6.Controls.Add(Me.btCCC3)
        Me.GroupBox6.Controls.Add(Me.btCCC2)
        Me.GroupBox6.Controls.Add(Me.btCCC1)
        Me.GroupBox6.Controls.Add(Me.cbTCC4)
        Me.GroupBox6.Controls.Add(Me.cbTCC3)
        Me.GroupBox6.Controls.Add(Me.cbTCC2)
        Me.GroupBox6.Controls.Add(Me.cbTCC1)
        Me.GroupBox6.Controls.Add(Me.rbCC4)
        Me.GroupBox6.Controls.Add(Me.rbCC3)
        Me.GroupBox6.Controls.Add(Me.rbCC2)
        Me.GroupBox6.Controls.Add(Me.rbCC1)
        Me.GroupBox6.Location = New System.Drawing.Point(11, 350)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(489, 115)
        Me.GroupBox6.TabIndex = 85
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Columnas de control"
        '
        'btCCC4
        '
        Me.btCCC4.ContextMenuStrip = Me.ContextMenuStrip1
        Me.btCCC4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btCCC4.Location = New System.Drawing.Point(381, 86)
        Me.btCCC4.Name = "btCCC4"
        Me.btCCC4.Size = New System.Drawing.Size(91, 23)
        Me.btCCC4.TabIndex = 19
        Me.btCCC4.Text = "Color"
        Me.btCCC4.UseVisualStyleBackColor = True
        '
        'btCCC3
        '
        Me.btCCC3.ContextMenuStrip = Me.ContextMenuStrip1
        Me.btCCC3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btCCC3.Location = New System.Drawing.Point(381, 63)
        Me.btCCC3.Name = "btCCC3"
        Me.btCCC3.Size = New System.Drawing.Size(91, 23)
        Me.btCCC3.TabIndex = 18
        Me.btCCC3.Text = "Color"
        Me.btCCC3.UseVisualStyleBackColor = True
        '
        'btCCC2
        '
        Me.btCCC2.ContextMenuStrip = Me.ContextMenuStrip1
        Me.btCCC2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btCCC2.Location = New System.Drawing.Point(381, 40)
        Me.btCCC2.Name = "btCCC2"
        Me.btCCC2.Size = New System.Drawing.Size(91, 23)
        Me.btCCC2.TabIndex = 17
        Me.btCCC2.Text = "Color"
        Me.btCCC2.UseVisualStyleBackColor = True
        '
        'btCCC1
        '
        Me.btCCC1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.btCCC1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btCCC1.Location = New System.Drawing.Point(381, 17)
        Me.btCCC1.Name = "btCCC1"
        Me.btCCC1.Size = New System.Drawing.Size(91, 23)
        Me.btCCC1.TabIndex = 16
        Me.btCCC1.Text = "Color"
        Me.btCCC1.UseVisualStyleBackColor = True
        '
        'cbTCC4
        '
        Me.cbTCC4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTCC4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbTCC4.FormattingEnabled = True
        Me.cbTCC4.Location = New System.Drawing.Point(185, 88)
        Me.cbTCC4.Name = "cbTCC4"
        Me.cbTCC4.Size = New System.Drawing.Size(174, 21)
        Me.cbTCC4.TabIndex = 14
        '
        'cbTCC3
        '
        Me.cbTCC3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTCC3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbTCC3.FormattingEnabled = True
        Me.cbTCC3.Location = New System.Drawing.Point(185, 65)
        Me.cbTCC3.Name = "cbTCC3"
        Me.cbTCC3.Size = New System.Drawing.Size(174, 21)
        Me.cbTCC3.TabIndex = 12
        '
        'cbTCC2
        '
        Me.cbTCC2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTCC2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbTCC2.FormattingEnabled = True
        Me.cbTCC2.Location = New System.Drawing.Point(185, 42)
        Me.cbTCC2.Name = "cbTCC2"
        Me.cbTCC2.Size = New System.Drawing.Size(174, 21)
        Me.cbTCC2.TabIndex = 10
        '
        'cbTCC1
        '
        Me.cbTCC1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTCC1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbTCC1.FormattingEnabled = True
        Me.cbTCC1.Location = New System.Drawing.Point(185, 19)
        Me.cbTCC1.Name = "cbTCC1"
        Me.cbTCC1.Size = New System.Drawing.Size(174, 21)
        Me.cbTCC1.TabIndex = 8
        '
        'rbCC4
        '
        Me.rbCC4.AutoSize = True
        Me.rbCC4.Location = New System.Drawing.Point(17, 89)
        Me.rbCC4.Name = "rbCC4"
        Me.rbCC4.Size = New System.Drawing.Size(72, 17)
        Me.rbCC4.TabIndex = 5
        Me.rbCC4.Text = "Columna4"
        Me.rbCC4.UseVisualStyleBackColor = True
        '
        'rbCC3
        '
        Me.rbCC3.AutoSize = True
        Me.rbCC3.Location = New System.Drawing.Point(17, 66)
        Me.rbCC3.Name = "rbCC3"
        Me.rbCC3.Size = New System.Drawing.Size(72, 17)
        Me.rbCC3.TabIndex = 4
        Me.rbCC3.Text = "Columna3"
        Me.rbCC3.UseVisualStyleBackColor = True
        '
        'rbCC2
        '
        Me.rbCC2.AutoSize = True
        Me.rbCC2.Location = New System.Drawing.Point(17, 43)
        Me.rbCC2.Name = "rbCC2"
        Me.rbCC2.Size = New System.Drawing.Size(72, 17)
        Me.rbCC2.TabIndex = 3
        Me.rbCC2.Text = "Columna2"
        Me.rbCC2.UseVisualStyleBackColor = True
        '
        'rbCC1
        '
        Me.rbCC1.AutoSize = True
        Me.rbCC1.Location = New System.Drawing.Point(17, 20)
        Me.rbCC1.Name = "rbCC1"
        Me.rbCC1.Size = New System.Drawing.Size(72, 17)
        Me.rbCC1.TabIndex = 2
        Me.rbCC1.Text = "Columna1"
        Me.rbCC1.UseVisualStyleBackColor = True
        '
        'cbCC
        '
        Me.cbCC.AutoSize = True
        Me.cbCC.Location = New System.Drawing.Point(11, 327)
        Me.cbCC.Name = "cbCC"
        Me.cbCC.Size = New System.Drawing.Size(171, 17)
        Me.cbCC.TabIndex = 86
        Me.cbCC.Text = "Filtrar por columnas de control"
        Me.cbCC.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiCualquiera, Me.tsmiBlanco, Me.tsmiAmarillo, Me.tsmiNaranja, Me.tsmiRosa, Me.tsmiRojo, Me.tsmiVerde, Me.tsmiAzul, Me.tsmiCyan, Me.tsmiMagenta, Me.tsmiMarron, Me.tsmiNegro})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(138, 268)
        '
        'tsmiCualquiera
        '
        Me.tsmiCualquiera.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.tsmiCualquiera.Name = "tsmiCualquiera"
        Me.tsmiCualquiera.Size = New System.Drawing.Size(137, 22)
        Me.tsmiCualquiera.Text = "(cualquiera)"
        '
        'tsmiBlanco
        '
        Me.tsmiBlanco.BackColor = System.Drawing.Color.White
        Me.tsmiBlanco.Name = "tsmiBlanco"
        Me.tsmiBlanco.Size = New System.Drawing.Size(137, 22)
        Me.tsmiBlanco.Text = "Blanco"
        '
        'tsmiAmarillo
        '
        Me.tsmiAmarillo.BackColor = System.Drawing.Color.Yellow
        Me.tsmiAmarillo.Name = "tsmiAmarillo"
        Me.tsmiAmarillo.Size = New System.Drawing.Size(137, 22)
        Me.tsmiAmarillo.Text = "Amarillo"
        '
        'tsmiNaranja
        '
        Me.tsmiNaranja.BackColor = System.Drawing.Color.Orange
        Me.tsmiNaranja.Name = "tsmiNaranja"
        Me.tsmiNaranja.Size = New System.Drawing.Size(137, 22)
        Me.tsmiNaranja.Text = "Naranja"
        '
        'tsmiRosa
        '
        Me.tsmiRosa.BackColor = System.Drawing.Color.Pink
        Me.tsmiRosa.Name = "tsmiRosa"
        Me.tsmiRosa.Size = New System.Drawing.Size(137, 22)
        Me.tsmiRosa.Text = "Rosa"
        '
        'tsmiRojo
        '
        Me.tsmiRojo.BackColor = System.Drawing.Color.Red
        Me.tsmiRojo.Name = "tsmiRojo"
        Me.tsmiRojo.Size = New System.Drawing.Size(137, 22)
        Me.tsmiRojo.Text = "Rojo"
        '
        'tsmiVerde
        '
        Me.tsmiVerde.BackColor = System.Drawing.Color.Green
        Me.tsmiVerde.ForeColor = System.Drawing.Color.White
        Me.tsmiVerde.Name = "tsmiVerde"
        Me.tsmiVerde.Size = New System.Drawing.Size(137, 22)
        Me.tsmiVerde.Text = "Verde"
        '
        'tsmiAzul
        '
        Me.tsmiAzul.BackColor = System.Drawing.Color.Blue
        Me.tsmiAzul.ForeColor = System.Drawing.Color.White
        Me.tsmiAzul.Name = "tsmiAzul"
        Me.tsmiAzul.Size = New System.Drawing.Size(137, 22)
        Me.tsmiAzul.Text = "Azul"
        '
        'tsmiCyan
        '
        Me.tsmiCyan.BackColor = System.Drawing.Color.Cyan
        Me.tsmiCyan.Name = "tsmiCyan"
        Me.tsmiCyan.Size = New System.Drawing.Size(137, 22)
        Me.tsmiCyan.Text = "Cyan"
        '
        'tsmiMagenta
        '
        Me.tsmiMagenta.BackColor = System.Drawing.Color.Magenta
        Me.tsmiMagenta.Name = "tsmiMagenta"
        Me.tsmiMagenta.Size = New System.Drawing.Size(137, 22)
        Me.tsmiMagenta.Text = "Magenta"
        '
        'tsmiMarron
        '
        Me.tsmiMarron.BackColor = System.Drawing.Color.Brown
        Me.tsmiMarron.ForeColor = System.Drawing.Color.White
        Me.tsmiMarron.Name = "tsmiMarron"
        Me.tsmiMarron.Size = New System.Drawing.Size(137, 22)
        Me.tsmiMarron.Text = "Marrón"
        '
        'tsmiNegro
        '
        Me.tsmiNegro.BackColor = System.Drawing.Color.Black
        Me.tsmiNegro.ForeColor = System.Drawing.Color.White
        Me.tsmiNegro.Name = "tsmiNegro"
        Me.tsmiNegro.Size = New System.Drawing.Size(137, 22)
        Me.tsmiNegro.Text = "Negro"
        '
        'frmReportCDCC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(537, 478)
        Me.Controls.Add(Me.cbCC)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.btVolver)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.cbUltimaCert)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportCDCC"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones del LISTADO DE CERTIFICACIONES"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbLineas As System.Windows.Forms.CheckBox
    Friend WithEvents cbCompacto As System.Windows.Forms.CheckBox
    Friend WithEvents cbCab1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbPrecios As System.Windows.Forms.CheckBox
    Friend WithEvents cbCab2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbTextos As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbFecha As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents tbPag As System.Windows.Forms.TextBox
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btMargenes As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbCapitulos As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbHasta As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbDesde As System.Windows.Forms.ComboBox
    Friend WithEvents rbSeleccion As System.Windows.Forms.RadioButton
    Friend WithEvents rbTodos As System.Windows.Forms.RadioButton
    Friend WithEvents cbLogotipo As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbCantidades As System.Windows.Forms.CheckBox
    Friend WithEvents cbPorcentajes As System.Windows.Forms.CheckBox
    Friend WithEvents tbTituloCert As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbUltimaCert As System.Windows.Forms.CheckBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents cbCab3 As System.Windows.Forms.ComboBox
    Friend WithEvents btVolver As System.Windows.Forms.Button
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents btCCC4 As System.Windows.Forms.Button
    Friend WithEvents btCCC3 As System.Windows.Forms.Button
    Friend WithEvents btCCC2 As System.Windows.Forms.Button
    Friend WithEvents btCCC1 As System.Windows.Forms.Button
    Friend WithEvents cbTCC4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbTCC3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbTCC2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbTCC1 As System.Windows.Forms.ComboBox
    Friend WithEvents rbCC4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCC3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCC2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCC1 As System.Windows.Forms.RadioButton
    Friend WithEvents cbCC As System.Windows.Forms.CheckBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiCualquiera As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiBlanco As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiAmarillo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiNaranja As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiRosa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiRojo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiVerde As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiAzul As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCyan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiMagenta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiMarron As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiNegro As System.Windows.Forms.ToolStripMenuItem
End Class
