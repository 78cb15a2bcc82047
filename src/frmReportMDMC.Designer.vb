<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportMDMC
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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportMDMC))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbHasta = New System.Windows.Forms.ComboBox
        Me.cbDesde = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.rbCapitulos = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.rbSeleccion = New System.Windows.Forms.RadioButton
        Me.rbTodos = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbCodigos = New System.Windows.Forms.CheckBox
        Me.cbObservaciones = New System.Windows.Forms.CheckBox
        Me.ckMostrarNulos = New System.Windows.Forms.CheckBox
        Me.btConfigurarLogo = New System.Windows.Forms.Button
        Me.cbCompacto = New System.Windows.Forms.CheckBox
        Me.cbLineas = New System.Windows.Forms.CheckBox
        Me.cbPrecios = New System.Windows.Forms.CheckBox
        Me.cbTextos = New System.Windows.Forms.CheckBox
        Me.cbLogotipo = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rbTipo = New System.Windows.Forms.RadioButton
        Me.rbReal = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cbCab3 = New System.Windows.Forms.ComboBox
        Me.cbCab2 = New System.Windows.Forms.ComboBox
        Me.cbCab1 = New System.Windows.Forms.ComboBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.tbPag = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btMargenes = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btVolver = New System.Windows.Forms.Button
        Me.btConfigurarColores = New System.Windows.Forms.Button
        Me.cbCC = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.btCCC4 = New System.Windows.Forms.Button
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
        Me.tsmBlanco = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmAmarillo = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmNaranja = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmRosa = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmRojo = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmVerde = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmAzul = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmCyan = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmMagenta = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmMarron = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmNegro = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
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
        Me.GroupBox1.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(266, 94)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Intervalo de capítulos"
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
        'cbDesde
        '
        Me.cbDesde.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDesde.FormattingEnabled = True
        Me.cbDesde.Location = New System.Drawing.Point(76, 62)
        Me.cbDesde.Name = "cbDesde"
        Me.cbDesde.Size = New System.Drawing.Size(65, 21)
        Me.cbDesde.TabIndex = 3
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
        Me.rbTodos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTodos.Location = New System.Drawing.Point(25, 19)
        Me.rbTodos.Name = "rbTodos"
        Me.rbTodos.Size = New System.Drawing.Size(54, 17)
        Me.rbTodos.TabIndex = 0
        Me.rbTodos.TabStop = True
        Me.rbTodos.Text = "Todos"
        Me.rbTodos.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbCodigos)
        Me.GroupBox2.Controls.Add(Me.cbObservaciones)
        Me.GroupBox2.Controls.Add(Me.ckMostrarNulos)
        Me.GroupBox2.Controls.Add(Me.btConfigurarLogo)
        Me.GroupBox2.Controls.Add(Me.cbCompacto)
        Me.GroupBox2.Controls.Add(Me.cbLineas)
        Me.GroupBox2.Controls.Add(Me.cbPrecios)
        Me.GroupBox2.Controls.Add(Me.cbTextos)
        Me.GroupBox2.Controls.Add(Me.cbLogotipo)
        Me.GroupBox2.Location = New System.Drawing.Point(291, 63)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(237, 207)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Opciones"
        '
        'cbCodigos
        '
        Me.cbCodigos.AutoSize = True
        Me.cbCodigos.Location = New System.Drawing.Point(22, 183)
        Me.cbCodigos.Name = "cbCodigos"
        Me.cbCodigos.Size = New System.Drawing.Size(139, 17)
        Me.cbCodigos.TabIndex = 89
        Me.cbCodigos.Text = "Mostrar código partidas"
        Me.cbCodigos.UseVisualStyleBackColor = True
        '
        'cbObservaciones
        '
        Me.cbObservaciones.AutoSize = True
        Me.cbObservaciones.Location = New System.Drawing.Point(22, 114)
        Me.cbObservaciones.Name = "cbObservaciones"
        Me.cbObservaciones.Size = New System.Drawing.Size(127, 17)
        Me.cbObservaciones.TabIndex = 88
        Me.cbObservaciones.Text = "Incluir observaciones"
        Me.cbObservaciones.UseVisualStyleBackColor = True
        '
        'ckMostrarNulos
        '
        Me.ckMostrarNulos.AutoSize = True
        Me.ckMostrarNulos.Location = New System.Drawing.Point(22, 160)
        Me.ckMostrarNulos.Name = "ckMostrarNulos"
        Me.ckMostrarNulos.Size = New System.Drawing.Size(197, 17)
        Me.ckMostrarNulos.TabIndex = 87
        Me.ckMostrarNulos.Text = "Mostrar conceptos con importe nulo"
        Me.ckMostrarNulos.UseVisualStyleBackColor = True
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btConfigurarLogo.Location = New System.Drawing.Point(117, 20)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(24, 20)
        Me.btConfigurarLogo.TabIndex = 86
        Me.btConfigurarLogo.Text = "..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'cbCompacto
        '
        Me.cbCompacto.AutoSize = True
        Me.cbCompacto.Location = New System.Drawing.Point(22, 137)
        Me.cbCompacto.Name = "cbCompacto"
        Me.cbCompacto.Size = New System.Drawing.Size(137, 17)
        Me.cbCompacto.TabIndex = 4
        Me.cbCompacto.Text = "Presentación compacta"
        Me.cbCompacto.UseVisualStyleBackColor = True
        '
        'cbLineas
        '
        Me.cbLineas.AutoSize = True
        Me.cbLineas.Location = New System.Drawing.Point(22, 91)
        Me.cbLineas.Name = "cbLineas"
        Me.cbLineas.Size = New System.Drawing.Size(144, 17)
        Me.cbLineas.TabIndex = 3
        Me.cbLineas.Text = "Incluir líneas de medición"
        Me.cbLineas.UseVisualStyleBackColor = True
        '
        'cbPrecios
        '
        Me.cbPrecios.AutoSize = True
        Me.cbPrecios.Location = New System.Drawing.Point(22, 68)
        Me.cbPrecios.Name = "cbPrecios"
        Me.cbPrecios.Size = New System.Drawing.Size(92, 17)
        Me.cbPrecios.TabIndex = 2
        Me.cbPrecios.Text = "Incluir precios"
        Me.cbPrecios.UseVisualStyleBackColor = True
        '
        'cbTextos
        '
        Me.cbTextos.AutoSize = True
        Me.cbTextos.Location = New System.Drawing.Point(22, 45)
        Me.cbTextos.Name = "cbTextos"
        Me.cbTextos.Size = New System.Drawing.Size(121, 17)
        Me.cbTextos.TabIndex = 1
        Me.cbTextos.Text = "Incluir textos largos"
        Me.cbTextos.UseVisualStyleBackColor = True
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(22, 22)
        Me.cbLogotipo.Name = "cbLogotipo"
        Me.cbLogotipo.Size = New System.Drawing.Size(96, 17)
        Me.cbLogotipo.TabIndex = 0
        Me.cbLogotipo.Text = "Incluir logotipo"
        Me.cbLogotipo.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbTipo)
        Me.GroupBox3.Controls.Add(Me.rbReal)
        Me.GroupBox3.Location = New System.Drawing.Point(291, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(237, 45)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Importes a utilizar"
        '
        'rbTipo
        '
        Me.rbTipo.AutoSize = True
        Me.rbTipo.Location = New System.Drawing.Point(125, 20)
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
        Me.rbReal.Location = New System.Drawing.Point(15, 20)
        Me.rbReal.Name = "rbReal"
        Me.rbReal.Size = New System.Drawing.Size(106, 17)
        Me.rbReal.TabIndex = 0
        Me.rbReal.TabStop = True
        Me.rbReal.Text = "Presupuesto real"
        Me.rbReal.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cbCab3)
        Me.GroupBox4.Controls.Add(Me.cbCab2)
        Me.GroupBox4.Controls.Add(Me.cbCab1)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 103)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(266, 84)
        Me.GroupBox4.TabIndex = 3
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
        'cbCab2
        '
        Me.cbCab2.FormattingEnabled = True
        Me.cbCab2.Location = New System.Drawing.Point(20, 36)
        Me.cbCab2.Name = "cbCab2"
        Me.cbCab2.Size = New System.Drawing.Size(233, 21)
        Me.cbCab2.TabIndex = 1
        '
        'cbCab1
        '
        Me.cbCab1.FormattingEnabled = True
        Me.cbCab1.Location = New System.Drawing.Point(20, 14)
        Me.cbCab1.Name = "cbCab1"
        Me.cbCab1.Size = New System.Drawing.Size(233, 21)
        Me.cbCab1.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tbPag)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.tbFecha)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 191)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(266, 64)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Pie de página"
        '
        'tbPag
        '
        Me.tbPag.Location = New System.Drawing.Point(206, 32)
        Me.tbPag.Name = "tbPag"
        Me.tbPag.Size = New System.Drawing.Size(37, 21)
        Me.tbPag.TabIndex = 5
        Me.tbPag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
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
        Me.btMargenes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMargenes.Location = New System.Drawing.Point(12, 261)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(132, 25)
        Me.btMargenes.TabIndex = 5
        Me.btMargenes.Text = "Configurar márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(362, 294)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(70, 30)
        Me.btCancelar.TabIndex = 6
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.Location = New System.Drawing.Point(438, 294)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 30)
        Me.btContinuar.TabIndex = 7
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.BackColor = System.Drawing.Color.Transparent
        Me.btVolver.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btVolver.Image = CType(resources.GetObject("btVolver.Image"), System.Drawing.Image)
        Me.btVolver.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btVolver.Location = New System.Drawing.Point(290, 294)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(66, 30)
        Me.btVolver.TabIndex = 81
        Me.btVolver.Text = "Volver"
        Me.btVolver.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btVolver.UseVisualStyleBackColor = False
        '
        'btConfigurarColores
        '
        Me.btConfigurarColores.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btConfigurarColores.Location = New System.Drawing.Point(150, 261)
        Me.btConfigurarColores.Name = "btConfigurarColores"
        Me.btConfigurarColores.Size = New System.Drawing.Size(128, 25)
        Me.btConfigurarColores.TabIndex = 82
        Me.btConfigurarColores.Text = "Configurar colores ..."
        Me.btConfigurarColores.UseVisualStyleBackColor = True
        '
        'cbCC
        '
        Me.cbCC.AutoSize = True
        Me.cbCC.Location = New System.Drawing.Point(12, 307)
        Me.cbCC.Name = "cbCC"
        Me.cbCC.Size = New System.Drawing.Size(171, 17)
        Me.cbCC.TabIndex = 83
        Me.cbCC.Text = "Filtrar por columnas de control"
        Me.cbCC.UseVisualStyleBackColor = True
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
        Me.GroupBox6.Location = New System.Drawing.Point(5, 330)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(489, 115)
        Me.GroupBox6.TabIndex = 84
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
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiCualquiera, Me.tsmiBlanco, Me.tsmiAmarillo, Me.tsmiNaranja, Me.tsmiRosa, Me.tsmiRojo, Me.tsmiVerde, Me.tsmiAzul, Me.tsmiCyan, Me.tsmiMagenta, Me.tsmiMarron, Me.tsmiNegro})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(153, 290)
        '
        'tsmiCualquiera
        '
        Me.tsmiCualquiera.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.tsmiCualquiera.Name = "tsmiCualquiera"
        Me.tsmiCualquiera.Size = New System.Drawing.Size(152, 22)
        Me.tsmiCualquiera.Text = "(cualquiera)"
        '
        'tsmiBlanco
        '
        Me.tsmiBlanco.BackColor = System.Drawing.Color.White
        Me.tsmiBlanco.Name = "tsmiBlanco"
        Me.tsmiBlanco.Size = New System.Drawing.Size(152, 22)
        Me.tsmiBlanco.Text = "Blanco"
        '
        'tsmiAmarillo
        '
        Me.tsmiAmarillo.BackColor = System.Drawing.Color.Yellow
        Me.tsmiAmarillo.Name = "tsmiAmarillo"
        Me.tsmiAmarillo.Size = New System.Drawing.Size(152, 22)
        Me.tsmiAmarillo.Text = "Amarillo"
        '
        'tsmiNaranja
        '
        Me.tsmiNaranja.BackColor = System.Drawing.Color.Orange
        Me.tsmiNaranja.Name = "tsmiNaranja"
        Me.tsmiNaranja.Size = New System.Drawing.Size(152, 22)
        Me.tsmiNaranja.Text = "Naranja"
        '
        'tsmiRosa
        '
        Me.tsmiRosa.BackColor = System.Drawing.Color.Pink
        Me.tsmiRosa.Name = "tsmiRosa"
        Me.tsmiRosa.Size = New System.Drawing.Size(152, 22)
        Me.tsmiRosa.Text = "Rosa"
        '
        'tsmiRojo
        '
        Me.tsmiRojo.BackColor = System.Drawing.Color.Red
        Me.tsmiRojo.Name = "tsmiRojo"
        Me.tsmiRojo.Size = New System.Drawing.Size(152, 22)
        Me.tsmiRojo.Text = "Rojo"
        '
        'tsmiVerde
        '
        Me.tsmiVerde.BackColor = System.Drawing.Color.Green
        Me.tsmiVerde.ForeColor = System.Drawing.Color.White
        Me.tsmiVerde.Name = "tsmiVerde"
        Me.tsmiVerde.Size = New System.Drawing.Size(152, 22)
        Me.tsmiVerde.Text = "Verde"
        '
        'tsmiAzul
        '
        Me.tsmiAzul.BackColor = System.Drawing.Color.Blue
        Me.tsmiAzul.ForeColor = System.Drawing.Color.White
        Me.tsmiAzul.Name = "tsmiAzul"
        Me.tsmiAzul.Size = New System.Drawing.Size(152, 22)
        Me.tsmiAzul.Text = "Azul"
        '
        'tsmiCyan
        '
        Me.tsmiCyan.BackColor = System.Drawing.Color.Cyan
        Me.tsmiCyan.Name = "tsmiCyan"
        Me.tsmiCyan.Size = New System.Drawing.Size(152, 22)
        Me.tsmiCyan.Text = "Cyan"
        '
        'tsmiMagenta
        '
        Me.tsmiMagenta.BackColor = System.Drawing.Color.Magenta
        Me.tsmiMagenta.Name = "tsmiMagenta"
        Me.tsmiMagenta.Size = New System.Drawing.Size(152, 22)
        Me.tsmiMagenta.Text = "Magenta"
        '
        'tsmiMarron
        '
        Me.tsmiMarron.BackColor = System.Drawing.Color.Brown
        Me.tsmiMarron.ForeColor = System.Drawing.Color.White
        Me.tsmiMarron.Name = "tsmiMarron"
        Me.tsmiMarron.Size = New System.Drawing.Size(152, 22)
        Me.tsmiMarron.Text = "Marrón"
        '
        'tsmiNegro
        '
        Me.tsmiNegro.BackColor = System.Drawing.Color.Black
        Me.tsmiNegro.ForeColor = System.Drawing.Color.White
        Me.tsmiNegro.Name = "tsmiNegro"
        Me.tsmiNegro.Size = New System.Drawing.Size(152, 22)
        Me.tsmiNegro.Text = "Negro"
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
        'tsmBlanco
        '
        Me.tsmBlanco.BackColor = System.Drawing.Color.White
        Me.tsmBlanco.ForeColor = System.Drawing.Color.Black
        Me.tsmBlanco.Name = "tsmBlanco"
        Me.tsmBlanco.Size = New System.Drawing.Size(121, 22)
        Me.tsmBlanco.Text = "Blanco"
        '
        'tsmAmarillo
        '
        Me.tsmAmarillo.BackColor = System.Drawing.Color.Yellow
        Me.tsmAmarillo.ForeColor = System.Drawing.Color.Black
        Me.tsmAmarillo.Name = "tsmAmarillo"
        Me.tsmAmarillo.Size = New System.Drawing.Size(121, 22)
        Me.tsmAmarillo.Text = "Amarillo"
        '
        'tsmNaranja
        '
        Me.tsmNaranja.BackColor = System.Drawing.Color.Orange
        Me.tsmNaranja.ForeColor = System.Drawing.Color.Black
        Me.tsmNaranja.Name = "tsmNaranja"
        Me.tsmNaranja.Size = New System.Drawing.Size(121, 22)
        Me.tsmNaranja.Text = "Naranja"
        '
        'tsmRosa
        '
        Me.tsmRosa.BackColor = System.Drawing.Color.Pink
        Me.tsmRosa.ForeColor = System.Drawing.Color.Black
        Me.tsmRosa.Name = "tsmRosa"
        Me.tsmRosa.Size = New System.Drawing.Size(121, 22)
        Me.tsmRosa.Text = "Rosa"
        '
        'tsmRojo
        '
        Me.tsmRojo.BackColor = System.Drawing.Color.Red
        Me.tsmRojo.ForeColor = System.Drawing.Color.Black
        Me.tsmRojo.Name = "tsmRojo"
        Me.tsmRojo.Size = New System.Drawing.Size(121, 22)
        Me.tsmRojo.Text = "Rojo"
        '
        'tsmVerde
        '
        Me.tsmVerde.BackColor = System.Drawing.Color.Green
        Me.tsmVerde.ForeColor = System.Drawing.Color.White
        Me.tsmVerde.Name = "tsmVerde"
        Me.tsmVerde.Size = New System.Drawing.Size(121, 22)
        Me.tsmVerde.Text = "Verde"
        '
        'tsmAzul
        '
        Me.tsmAzul.BackColor = System.Drawing.Color.Blue
        Me.tsmAzul.ForeColor = System.Drawing.Color.White
        Me.tsmAzul.Name = "tsmAzul"
        Me.tsmAzul.Size = New System.Drawing.Size(121, 22)
        Me.tsmAzul.Text = "Azul"
        '
        'tsmCyan
        '
        Me.tsmCyan.BackColor = System.Drawing.Color.Cyan
        Me.tsmCyan.ForeColor = System.Drawing.Color.Black
        Me.tsmCyan.Name = "tsmCyan"
        Me.tsmCyan.Size = New System.Drawing.Size(121, 22)
        Me.tsmCyan.Text = "Cyan"
        '
        'tsmMagenta
        '
        Me.tsmMagenta.BackColor = System.Drawing.Color.Magenta
        Me.tsmMagenta.ForeColor = System.Drawing.Color.Black
        Me.tsmMagenta.Name = "tsmMagenta"
        Me.tsmMagenta.Size = New System.Drawing.Size(121, 22)
        Me.tsmMagenta.Text = "Magenta"
        '
        'tsmMarron
        '
        Me.tsmMarron.BackColor = System.Drawing.Color.Brown
        Me.tsmMarron.ForeColor = System.Drawing.Color.White
        Me.tsmMarron.Name = "tsmMarron"
        Me.tsmMarron.Size = New System.Drawing.Size(121, 22)
        Me.tsmMarron.Text = "Marrón"
        '
        'tsmNegro
        '
        Me.tsmNegro.BackColor = System.Drawing.Color.Black
        Me.tsmNegro.ForeColor = System.Drawing.Color.White
        Me.tsmNegro.Name = "tsmNegro"
        Me.tsmNegro.Size = New System.Drawing.Size(121, 22)
        Me.tsmNegro.Text = "Negro"
        '
        'frmReportMDMC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(537, 457)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.cbCC)
        Me.Controls.Add(Me.btConfigurarColores)
        Me.Controls.Add(Me.btVolver)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportMDMC"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones del LISTADO DE MEDICIONES Y PRESUPUESTOS"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbTodos As System.Windows.Forms.RadioButton
    Friend WithEvents rbSeleccion As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbCapitulos As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbHasta As System.Windows.Forms.ComboBox
    Friend WithEvents cbDesde As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbTipo As System.Windows.Forms.RadioButton
    Friend WithEvents rbReal As System.Windows.Forms.RadioButton
    Friend WithEvents cbCompacto As System.Windows.Forms.CheckBox
    Friend WithEvents cbLineas As System.Windows.Forms.CheckBox
    Friend WithEvents cbPrecios As System.Windows.Forms.CheckBox
    Friend WithEvents cbTextos As System.Windows.Forms.CheckBox
    Friend WithEvents cbLogotipo As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbCab2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCab1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents tbPag As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbFecha As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btMargenes As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents cbCab3 As System.Windows.Forms.ComboBox
    Friend WithEvents btVolver As System.Windows.Forms.Button
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button
    Friend WithEvents ckMostrarNulos As System.Windows.Forms.CheckBox
    Friend WithEvents cbObservaciones As System.Windows.Forms.CheckBox
    Friend WithEvents btConfigurarColores As System.Windows.Forms.Button
    Friend WithEvents cbCodigos As System.Windows.Forms.CheckBox
    Friend WithEvents cbCC As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rbCC1 As System.Windows.Forms.RadioButton
    Friend WithEvents cbTCC4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbTCC3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbTCC2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbTCC1 As System.Windows.Forms.ComboBox
    Friend WithEvents rbCC4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCC3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCC2 As System.Windows.Forms.RadioButton
    Friend WithEvents tsmBlanco As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAmarillo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmNaranja As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRosa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRojo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmVerde As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAzul As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCyan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmMagenta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmMarron As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmNegro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btCCC1 As System.Windows.Forms.Button
    Friend WithEvents btCCC2 As System.Windows.Forms.Button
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
    Friend WithEvents btCCC4 As System.Windows.Forms.Button
    Friend WithEvents btCCC3 As System.Windows.Forms.Button
End Class
