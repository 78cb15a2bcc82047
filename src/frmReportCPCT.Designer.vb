<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportCPCT
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportCPCT))
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btMargenes = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.tbPag = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cbCab3 = New System.Windows.Forms.ComboBox
        Me.cbCab2 = New System.Windows.Forms.ComboBox
        Me.cbCab1 = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbHasta = New System.Windows.Forms.ComboBox
        Me.cbDesde = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.rbCapitulos = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.rbSeleccion = New System.Windows.Forms.RadioButton
        Me.rbTodos = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbTituloA = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.rbTipoA3 = New System.Windows.Forms.RadioButton
        Me.rbTipoA2 = New System.Windows.Forms.RadioButton
        Me.rbTipoA1 = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cbTituloB = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btRutaB = New System.Windows.Forms.Button
        Me.tbRutaB = New System.Windows.Forms.TextBox
        Me.rbTipoB3 = New System.Windows.Forms.RadioButton
        Me.rbTipoB2 = New System.Windows.Forms.RadioButton
        Me.rbTipoB1 = New System.Windows.Forms.RadioButton
        Me.gbPresupuestoC = New System.Windows.Forms.GroupBox
        Me.cbTituloC = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.btRutaC = New System.Windows.Forms.Button
        Me.tbRutaC = New System.Windows.Forms.TextBox
        Me.rbTipoC3 = New System.Windows.Forms.RadioButton
        Me.rbTipoC2 = New System.Windows.Forms.RadioButton
        Me.rbTipoC1 = New System.Windows.Forms.RadioButton
        Me.cbPresupuestoC = New System.Windows.Forms.CheckBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.cbColumna1 = New System.Windows.Forms.CheckBox
        Me.cbColumna2 = New System.Windows.Forms.CheckBox
        Me.gbColumna2 = New System.Windows.Forms.GroupBox
        Me.rb2BA = New System.Windows.Forms.RadioButton
        Me.rb2AB = New System.Windows.Forms.RadioButton
        Me.rb2CB = New System.Windows.Forms.RadioButton
        Me.rb2CA = New System.Windows.Forms.RadioButton
        Me.rb2BC = New System.Windows.Forms.RadioButton
        Me.rb2AC = New System.Windows.Forms.RadioButton
        Me.gbColumna1 = New System.Windows.Forms.GroupBox
        Me.rb1CB = New System.Windows.Forms.RadioButton
        Me.rb1BC = New System.Windows.Forms.RadioButton
        Me.rb1CA = New System.Windows.Forms.RadioButton
        Me.rb1AC = New System.Windows.Forms.RadioButton
        Me.rb1BA = New System.Windows.Forms.RadioButton
        Me.rb1AB = New System.Windows.Forms.RadioButton
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.btConfigurarLogo = New System.Windows.Forms.Button
        Me.cbPorcentajes = New System.Windows.Forms.CheckBox
        Me.cbLogotipo = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btVolver = New System.Windows.Forms.Button
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbPresupuestoC.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.gbColumna2.SuspendLayout()
        Me.gbColumna1.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.SuspendLayout()
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.Location = New System.Drawing.Point(723, 291)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 30)
        Me.btContinuar.TabIndex = 21
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btMargenes
        '
        Me.btMargenes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMargenes.Location = New System.Drawing.Point(12, 346)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(132, 25)
        Me.btMargenes.TabIndex = 19
        Me.btMargenes.Text = "Configurar márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tbPag)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.tbFecha)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 204)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(266, 64)
        Me.GroupBox5.TabIndex = 18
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
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cbCab3)
        Me.GroupBox4.Controls.Add(Me.cbCab2)
        Me.GroupBox4.Controls.Add(Me.cbCab1)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 112)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(266, 84)
        Me.GroupBox4.TabIndex = 17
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbHasta)
        Me.GroupBox1.Controls.Add(Me.cbDesde)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.rbCapitulos)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.rbSeleccion)
        Me.GroupBox1.Controls.Add(Me.rbTodos)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(266, 94)
        Me.GroupBox1.TabIndex = 15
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
        Me.GroupBox2.Controls.Add(Me.cbTituloA)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.rbTipoA3)
        Me.GroupBox2.Controls.Add(Me.rbTipoA2)
        Me.GroupBox2.Controls.Add(Me.rbTipoA1)
        Me.GroupBox2.Location = New System.Drawing.Point(284, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(266, 78)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Presupuesto A (proyecto actual)"
        '
        'cbTituloA
        '
        Me.cbTituloA.FormattingEnabled = True
        Me.cbTituloA.Location = New System.Drawing.Point(55, 18)
        Me.cbTituloA.Name = "cbTituloA"
        Me.cbTituloA.Size = New System.Drawing.Size(194, 21)
        Me.cbTituloA.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Título"
        '
        'rbTipoA3
        '
        Me.rbTipoA3.AutoSize = True
        Me.rbTipoA3.Location = New System.Drawing.Point(172, 49)
        Me.rbTipoA3.Name = "rbTipoA3"
        Me.rbTipoA3.Size = New System.Drawing.Size(77, 17)
        Me.rbTipoA3.TabIndex = 2
        Me.rbTipoA3.Text = "Certificado"
        Me.rbTipoA3.UseVisualStyleBackColor = True
        '
        'rbTipoA2
        '
        Me.rbTipoA2.AutoSize = True
        Me.rbTipoA2.Location = New System.Drawing.Point(106, 49)
        Me.rbTipoA2.Name = "rbTipoA2"
        Me.rbTipoA2.Size = New System.Drawing.Size(45, 17)
        Me.rbTipoA2.TabIndex = 1
        Me.rbTipoA2.Text = "Tipo"
        Me.rbTipoA2.UseVisualStyleBackColor = True
        '
        'rbTipoA1
        '
        Me.rbTipoA1.AutoSize = True
        Me.rbTipoA1.Checked = True
        Me.rbTipoA1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTipoA1.Location = New System.Drawing.Point(35, 49)
        Me.rbTipoA1.Name = "rbTipoA1"
        Me.rbTipoA1.Size = New System.Drawing.Size(46, 17)
        Me.rbTipoA1.TabIndex = 0
        Me.rbTipoA1.TabStop = True
        Me.rbTipoA1.Text = "Real"
        Me.rbTipoA1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbTituloB)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.btRutaB)
        Me.GroupBox3.Controls.Add(Me.tbRutaB)
        Me.GroupBox3.Controls.Add(Me.rbTipoB3)
        Me.GroupBox3.Controls.Add(Me.rbTipoB2)
        Me.GroupBox3.Controls.Add(Me.rbTipoB1)
        Me.GroupBox3.Location = New System.Drawing.Point(284, 100)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(266, 102)
        Me.GroupBox3.TabIndex = 24
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Presupuesto B"
        '
        'cbTituloB
        '
        Me.cbTituloB.FormattingEnabled = True
        Me.cbTituloB.Location = New System.Drawing.Point(55, 54)
        Me.cbTituloB.Name = "cbTituloB"
        Me.cbTituloB.Size = New System.Drawing.Size(194, 21)
        Me.cbTituloB.TabIndex = 28
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 57)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Título"
        '
        'btRutaB
        '
        Me.btRutaB.Location = New System.Drawing.Point(233, 20)
        Me.btRutaB.Name = "btRutaB"
        Me.btRutaB.Size = New System.Drawing.Size(27, 21)
        Me.btRutaB.TabIndex = 25
        Me.btRutaB.Text = "..."
        Me.btRutaB.UseVisualStyleBackColor = True
        '
        'tbRutaB
        '
        Me.tbRutaB.Location = New System.Drawing.Point(19, 20)
        Me.tbRutaB.Name = "tbRutaB"
        Me.tbRutaB.ReadOnly = True
        Me.tbRutaB.Size = New System.Drawing.Size(213, 21)
        Me.tbRutaB.TabIndex = 4
        '
        'rbTipoB3
        '
        Me.rbTipoB3.AutoSize = True
        Me.rbTipoB3.Location = New System.Drawing.Point(172, 79)
        Me.rbTipoB3.Name = "rbTipoB3"
        Me.rbTipoB3.Size = New System.Drawing.Size(77, 17)
        Me.rbTipoB3.TabIndex = 2
        Me.rbTipoB3.Text = "Certificado"
        Me.rbTipoB3.UseVisualStyleBackColor = True
        '
        'rbTipoB2
        '
        Me.rbTipoB2.AutoSize = True
        Me.rbTipoB2.Location = New System.Drawing.Point(106, 80)
        Me.rbTipoB2.Name = "rbTipoB2"
        Me.rbTipoB2.Size = New System.Drawing.Size(45, 17)
        Me.rbTipoB2.TabIndex = 1
        Me.rbTipoB2.Text = "Tipo"
        Me.rbTipoB2.UseVisualStyleBackColor = True
        '
        'rbTipoB1
        '
        Me.rbTipoB1.AutoSize = True
        Me.rbTipoB1.Checked = True
        Me.rbTipoB1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTipoB1.Location = New System.Drawing.Point(35, 79)
        Me.rbTipoB1.Name = "rbTipoB1"
        Me.rbTipoB1.Size = New System.Drawing.Size(46, 17)
        Me.rbTipoB1.TabIndex = 0
        Me.rbTipoB1.TabStop = True
        Me.rbTipoB1.Text = "Real"
        Me.rbTipoB1.UseVisualStyleBackColor = True
        '
        'gbPresupuestoC
        '
        Me.gbPresupuestoC.Controls.Add(Me.cbTituloC)
        Me.gbPresupuestoC.Controls.Add(Me.Label7)
        Me.gbPresupuestoC.Controls.Add(Me.btRutaC)
        Me.gbPresupuestoC.Controls.Add(Me.tbRutaC)
        Me.gbPresupuestoC.Controls.Add(Me.rbTipoC3)
        Me.gbPresupuestoC.Controls.Add(Me.rbTipoC2)
        Me.gbPresupuestoC.Controls.Add(Me.rbTipoC1)
        Me.gbPresupuestoC.Enabled = False
        Me.gbPresupuestoC.Location = New System.Drawing.Point(286, 238)
        Me.gbPresupuestoC.Name = "gbPresupuestoC"
        Me.gbPresupuestoC.Size = New System.Drawing.Size(264, 102)
        Me.gbPresupuestoC.TabIndex = 25
        Me.gbPresupuestoC.TabStop = False
        Me.gbPresupuestoC.Text = "Presupuesto C"
        '
        'cbTituloC
        '
        Me.cbTituloC.FormattingEnabled = True
        Me.cbTituloC.Location = New System.Drawing.Point(53, 54)
        Me.cbTituloC.Name = "cbTituloC"
        Me.cbTituloC.Size = New System.Drawing.Size(194, 21)
        Me.cbTituloC.TabIndex = 28
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(16, 57)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(33, 13)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Título"
        '
        'btRutaC
        '
        Me.btRutaC.Location = New System.Drawing.Point(231, 19)
        Me.btRutaC.Name = "btRutaC"
        Me.btRutaC.Size = New System.Drawing.Size(27, 21)
        Me.btRutaC.TabIndex = 25
        Me.btRutaC.Text = "..."
        Me.btRutaC.UseVisualStyleBackColor = True
        '
        'tbRutaC
        '
        Me.tbRutaC.Location = New System.Drawing.Point(17, 20)
        Me.tbRutaC.Name = "tbRutaC"
        Me.tbRutaC.ReadOnly = True
        Me.tbRutaC.Size = New System.Drawing.Size(213, 21)
        Me.tbRutaC.TabIndex = 4
        '
        'rbTipoC3
        '
        Me.rbTipoC3.AutoSize = True
        Me.rbTipoC3.Location = New System.Drawing.Point(170, 79)
        Me.rbTipoC3.Name = "rbTipoC3"
        Me.rbTipoC3.Size = New System.Drawing.Size(77, 17)
        Me.rbTipoC3.TabIndex = 2
        Me.rbTipoC3.Text = "Certificado"
        Me.rbTipoC3.UseVisualStyleBackColor = True
        '
        'rbTipoC2
        '
        Me.rbTipoC2.AutoSize = True
        Me.rbTipoC2.Location = New System.Drawing.Point(104, 80)
        Me.rbTipoC2.Name = "rbTipoC2"
        Me.rbTipoC2.Size = New System.Drawing.Size(45, 17)
        Me.rbTipoC2.TabIndex = 1
        Me.rbTipoC2.Text = "Tipo"
        Me.rbTipoC2.UseVisualStyleBackColor = True
        '
        'rbTipoC1
        '
        Me.rbTipoC1.AutoSize = True
        Me.rbTipoC1.Checked = True
        Me.rbTipoC1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTipoC1.Location = New System.Drawing.Point(33, 79)
        Me.rbTipoC1.Name = "rbTipoC1"
        Me.rbTipoC1.Size = New System.Drawing.Size(46, 17)
        Me.rbTipoC1.TabIndex = 0
        Me.rbTipoC1.TabStop = True
        Me.rbTipoC1.Text = "Real"
        Me.rbTipoC1.UseVisualStyleBackColor = True
        '
        'cbPresupuestoC
        '
        Me.cbPresupuestoC.AutoSize = True
        Me.cbPresupuestoC.Location = New System.Drawing.Point(286, 219)
        Me.cbPresupuestoC.Name = "cbPresupuestoC"
        Me.cbPresupuestoC.Size = New System.Drawing.Size(207, 17)
        Me.cbPresupuestoC.TabIndex = 29
        Me.cbPresupuestoC.Text = "Comparación entre tres presupuestos"
        Me.cbPresupuestoC.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cbColumna1)
        Me.GroupBox7.Controls.Add(Me.cbColumna2)
        Me.GroupBox7.Controls.Add(Me.gbColumna2)
        Me.GroupBox7.Controls.Add(Me.gbColumna1)
        Me.GroupBox7.Location = New System.Drawing.Point(556, 31)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(257, 226)
        Me.GroupBox7.TabIndex = 26
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Columnas de comparación"
        '
        'cbColumna1
        '
        Me.cbColumna1.AutoSize = True
        Me.cbColumna1.Checked = True
        Me.cbColumna1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbColumna1.Enabled = False
        Me.cbColumna1.Location = New System.Drawing.Point(6, 68)
        Me.cbColumna1.Name = "cbColumna1"
        Me.cbColumna1.Size = New System.Drawing.Size(15, 14)
        Me.cbColumna1.TabIndex = 29
        Me.cbColumna1.UseVisualStyleBackColor = True
        '
        'cbColumna2
        '
        Me.cbColumna2.AutoSize = True
        Me.cbColumna2.Enabled = False
        Me.cbColumna2.Location = New System.Drawing.Point(6, 167)
        Me.cbColumna2.Name = "cbColumna2"
        Me.cbColumna2.Size = New System.Drawing.Size(15, 14)
        Me.cbColumna2.TabIndex = 28
        Me.cbColumna2.UseVisualStyleBackColor = True
        '
        'gbColumna2
        '
        Me.gbColumna2.Controls.Add(Me.rb2BA)
        Me.gbColumna2.Controls.Add(Me.rb2AB)
        Me.gbColumna2.Controls.Add(Me.rb2CB)
        Me.gbColumna2.Controls.Add(Me.rb2CA)
        Me.gbColumna2.Controls.Add(Me.rb2BC)
        Me.gbColumna2.Controls.Add(Me.rb2AC)
        Me.gbColumna2.Enabled = False
        Me.gbColumna2.Location = New System.Drawing.Point(23, 136)
        Me.gbColumna2.Name = "gbColumna2"
        Me.gbColumna2.Size = New System.Drawing.Size(221, 69)
        Me.gbColumna2.TabIndex = 1
        Me.gbColumna2.TabStop = False
        Me.gbColumna2.Text = "Columna 2"
        '
        'rb2BA
        '
        Me.rb2BA.AutoSize = True
        Me.rb2BA.Location = New System.Drawing.Point(31, 24)
        Me.rb2BA.Name = "rb2BA"
        Me.rb2BA.Size = New System.Drawing.Size(48, 17)
        Me.rb2BA.TabIndex = 5
        Me.rb2BA.Text = "B - A"
        Me.rb2BA.UseVisualStyleBackColor = True
        '
        'rb2AB
        '
        Me.rb2AB.AutoSize = True
        Me.rb2AB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb2AB.Location = New System.Drawing.Point(31, 44)
        Me.rb2AB.Name = "rb2AB"
        Me.rb2AB.Size = New System.Drawing.Size(48, 17)
        Me.rb2AB.TabIndex = 4
        Me.rb2AB.Text = "A - B"
        Me.rb2AB.UseVisualStyleBackColor = True
        '
        'rb2CB
        '
        Me.rb2CB.AutoSize = True
        Me.rb2CB.Location = New System.Drawing.Point(167, 24)
        Me.rb2CB.Name = "rb2CB"
        Me.rb2CB.Size = New System.Drawing.Size(48, 17)
        Me.rb2CB.TabIndex = 3
        Me.rb2CB.Text = "C - B"
        Me.rb2CB.UseVisualStyleBackColor = True
        '
        'rb2CA
        '
        Me.rb2CA.AutoSize = True
        Me.rb2CA.Checked = True
        Me.rb2CA.Location = New System.Drawing.Point(100, 25)
        Me.rb2CA.Name = "rb2CA"
        Me.rb2CA.Size = New System.Drawing.Size(49, 17)
        Me.rb2CA.TabIndex = 3
        Me.rb2CA.TabStop = True
        Me.rb2CA.Text = "C - A"
        Me.rb2CA.UseVisualStyleBackColor = True
        '
        'rb2BC
        '
        Me.rb2BC.AutoSize = True
        Me.rb2BC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb2BC.Location = New System.Drawing.Point(167, 44)
        Me.rb2BC.Name = "rb2BC"
        Me.rb2BC.Size = New System.Drawing.Size(48, 17)
        Me.rb2BC.TabIndex = 2
        Me.rb2BC.Text = "B - C"
        Me.rb2BC.UseVisualStyleBackColor = True
        '
        'rb2AC
        '
        Me.rb2AC.AutoSize = True
        Me.rb2AC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb2AC.Location = New System.Drawing.Point(100, 44)
        Me.rb2AC.Name = "rb2AC"
        Me.rb2AC.Size = New System.Drawing.Size(49, 17)
        Me.rb2AC.TabIndex = 2
        Me.rb2AC.Text = "A - C"
        Me.rb2AC.UseVisualStyleBackColor = True
        '
        'gbColumna1
        '
        Me.gbColumna1.Controls.Add(Me.rb1CB)
        Me.gbColumna1.Controls.Add(Me.rb1BC)
        Me.gbColumna1.Controls.Add(Me.rb1CA)
        Me.gbColumna1.Controls.Add(Me.rb1AC)
        Me.gbColumna1.Controls.Add(Me.rb1BA)
        Me.gbColumna1.Controls.Add(Me.rb1AB)
        Me.gbColumna1.Location = New System.Drawing.Point(23, 36)
        Me.gbColumna1.Name = "gbColumna1"
        Me.gbColumna1.Size = New System.Drawing.Size(221, 74)
        Me.gbColumna1.TabIndex = 0
        Me.gbColumna1.TabStop = False
        Me.gbColumna1.Text = "Columna 1"
        '
        'rb1CB
        '
        Me.rb1CB.AutoSize = True
        Me.rb1CB.Enabled = False
        Me.rb1CB.Location = New System.Drawing.Point(167, 24)
        Me.rb1CB.Name = "rb1CB"
        Me.rb1CB.Size = New System.Drawing.Size(48, 17)
        Me.rb1CB.TabIndex = 7
        Me.rb1CB.Text = "C - B"
        Me.rb1CB.UseVisualStyleBackColor = True
        '
        'rb1BC
        '
        Me.rb1BC.AutoSize = True
        Me.rb1BC.Enabled = False
        Me.rb1BC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb1BC.Location = New System.Drawing.Point(167, 43)
        Me.rb1BC.Name = "rb1BC"
        Me.rb1BC.Size = New System.Drawing.Size(48, 17)
        Me.rb1BC.TabIndex = 6
        Me.rb1BC.Text = "B - C"
        Me.rb1BC.UseVisualStyleBackColor = True
        '
        'rb1CA
        '
        Me.rb1CA.AutoSize = True
        Me.rb1CA.Enabled = False
        Me.rb1CA.Location = New System.Drawing.Point(100, 24)
        Me.rb1CA.Name = "rb1CA"
        Me.rb1CA.Size = New System.Drawing.Size(49, 17)
        Me.rb1CA.TabIndex = 5
        Me.rb1CA.Text = "C - A"
        Me.rb1CA.UseVisualStyleBackColor = True
        '
        'rb1AC
        '
        Me.rb1AC.AutoSize = True
        Me.rb1AC.Enabled = False
        Me.rb1AC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb1AC.Location = New System.Drawing.Point(100, 42)
        Me.rb1AC.Name = "rb1AC"
        Me.rb1AC.Size = New System.Drawing.Size(49, 17)
        Me.rb1AC.TabIndex = 4
        Me.rb1AC.Text = "A - C"
        Me.rb1AC.UseVisualStyleBackColor = True
        '
        'rb1BA
        '
        Me.rb1BA.AutoSize = True
        Me.rb1BA.Checked = True
        Me.rb1BA.Location = New System.Drawing.Point(31, 24)
        Me.rb1BA.Name = "rb1BA"
        Me.rb1BA.Size = New System.Drawing.Size(48, 17)
        Me.rb1BA.TabIndex = 3
        Me.rb1BA.TabStop = True
        Me.rb1BA.Text = "B - A"
        Me.rb1BA.UseVisualStyleBackColor = True
        '
        'rb1AB
        '
        Me.rb1AB.AutoSize = True
        Me.rb1AB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb1AB.Location = New System.Drawing.Point(31, 42)
        Me.rb1AB.Name = "rb1AB"
        Me.rb1AB.Size = New System.Drawing.Size(48, 17)
        Me.rb1AB.TabIndex = 2
        Me.rb1AB.Text = "A - B"
        Me.rb1AB.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.btConfigurarLogo)
        Me.GroupBox11.Controls.Add(Me.cbPorcentajes)
        Me.GroupBox11.Controls.Add(Me.cbLogotipo)
        Me.GroupBox11.Location = New System.Drawing.Point(12, 274)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(266, 66)
        Me.GroupBox11.TabIndex = 27
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Opciones"
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btConfigurarLogo.Location = New System.Drawing.Point(124, 20)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(24, 20)
        Me.btConfigurarLogo.TabIndex = 67
        Me.btConfigurarLogo.Text = "..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'cbPorcentajes
        '
        Me.cbPorcentajes.AutoSize = True
        Me.cbPorcentajes.Location = New System.Drawing.Point(22, 43)
        Me.cbPorcentajes.Name = "cbPorcentajes"
        Me.cbPorcentajes.Size = New System.Drawing.Size(115, 17)
        Me.cbPorcentajes.TabIndex = 4
        Me.cbPorcentajes.Text = "Incluir porcentajes"
        Me.cbPorcentajes.UseVisualStyleBackColor = True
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
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(647, 291)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(70, 30)
        Me.btCancelar.TabIndex = 30
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.BackColor = System.Drawing.Color.Transparent
        Me.btVolver.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btVolver.Image = CType(resources.GetObject("btVolver.Image"), System.Drawing.Image)
        Me.btVolver.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btVolver.Location = New System.Drawing.Point(575, 291)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(66, 30)
        Me.btVolver.TabIndex = 81
        Me.btVolver.Text = "Volver"
        Me.btVolver.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btVolver.UseVisualStyleBackColor = False
        '
        'frmReportCPCT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(827, 383)
        Me.Controls.Add(Me.btVolver)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.cbPresupuestoC)
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.gbPresupuestoC)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportCPCT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones del LISTADO DE COMPARACIÓN DE PRESUPUESTOS"
        Me.TopMost = True
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.gbPresupuestoC.ResumeLayout(False)
        Me.gbPresupuestoC.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.gbColumna2.ResumeLayout(False)
        Me.gbColumna2.PerformLayout()
        Me.gbColumna1.ResumeLayout(False)
        Me.gbColumna1.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btMargenes As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents tbPag As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbFecha As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbCab2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCab1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbHasta As System.Windows.Forms.ComboBox
    Friend WithEvents cbDesde As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbCapitulos As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbSeleccion As System.Windows.Forms.RadioButton
    Friend WithEvents rbTodos As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbTipoA3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTipoA2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTipoA1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btRutaB As System.Windows.Forms.Button
    Friend WithEvents tbRutaB As System.Windows.Forms.TextBox
    Friend WithEvents rbTipoB3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTipoB2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTipoB1 As System.Windows.Forms.RadioButton
    Friend WithEvents gbPresupuestoC As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btRutaC As System.Windows.Forms.Button
    Friend WithEvents tbRutaC As System.Windows.Forms.TextBox
    Friend WithEvents rbTipoC3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTipoC2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTipoC1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents gbColumna2 As System.Windows.Forms.GroupBox
    Friend WithEvents rb2CA As System.Windows.Forms.RadioButton
    Friend WithEvents rb2AC As System.Windows.Forms.RadioButton
    Friend WithEvents gbColumna1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb1BA As System.Windows.Forms.RadioButton
    Friend WithEvents rb1AB As System.Windows.Forms.RadioButton
    Friend WithEvents cbColumna1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbColumna2 As System.Windows.Forms.CheckBox
    Friend WithEvents rb2CB As System.Windows.Forms.RadioButton
    Friend WithEvents rb2BC As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPorcentajes As System.Windows.Forms.CheckBox
    Friend WithEvents cbLogotipo As System.Windows.Forms.CheckBox
    Friend WithEvents rb1CB As System.Windows.Forms.RadioButton
    Friend WithEvents rb1BC As System.Windows.Forms.RadioButton
    Friend WithEvents rb1CA As System.Windows.Forms.RadioButton
    Friend WithEvents rb1AC As System.Windows.Forms.RadioButton
    Friend WithEvents rb2BA As System.Windows.Forms.RadioButton
    Friend WithEvents rb2AB As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cbPresupuestoC As System.Windows.Forms.CheckBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents cbTituloA As System.Windows.Forms.ComboBox
    Friend WithEvents cbTituloB As System.Windows.Forms.ComboBox
    Friend WithEvents cbTituloC As System.Windows.Forms.ComboBox
    Friend WithEvents cbCab3 As System.Windows.Forms.ComboBox
    Friend WithEvents btVolver As System.Windows.Forms.Button
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button
End Class
