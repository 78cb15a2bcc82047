Partial Class frmReportRC
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportRC))
        Me.lblIVA = New System.Windows.Forms.Label
        Me.lblBI = New System.Windows.Forms.Label
        Me.lblGG = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.cbLogotipo = New System.Windows.Forms.CheckBox
        Me.tbNotaInferior = New System.Windows.Forms.TextBox
        Me.tbNotaSuperior = New System.Windows.Forms.TextBox
        Me.btContinuar = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.tbIH = New System.Windows.Forms.TextBox
        Me.tbHDEO = New System.Windows.Forms.TextBox
        Me.tbHDO = New System.Windows.Forms.TextBox
        Me.cbNotaInferior = New System.Windows.Forms.CheckBox
        Me.cbNotaSuperior = New System.Windows.Forms.CheckBox
        Me.tbPag = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbCab2 = New System.Windows.Forms.ComboBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cbCab3 = New System.Windows.Forms.ComboBox
        Me.cbCab1 = New System.Windows.Forms.ComboBox
        Me.tbIC = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btMargenes = New System.Windows.Forms.Button
        Me.cbPieIzquierdo = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.lblBaja = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.tbRetencion = New System.Windows.Forms.TextBox
        Me.tbBaja = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.tbDeducion = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.tbBI = New System.Windows.Forms.TextBox
        Me.tbGG = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbPieCentral = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cbPieDerecho = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.tbTituloLiquidacion = New System.Windows.Forms.TextBox
        Me.rbLiquidacion = New System.Windows.Forms.RadioButton
        Me.tbTituloCertificacion = New System.Windows.Forms.TextBox
        Me.rbCertificacion = New System.Windows.Forms.RadioButton
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.lbNDC = New System.Windows.Forms.Label
        Me.tbImporteNDC = New System.Windows.Forms.TextBox
        Me.lbNPC = New System.Windows.Forms.Label
        Me.tbImporteNPC = New System.Windows.Forms.TextBox
        Me.lbNDE = New System.Windows.Forms.Label
        Me.tbImporteNDE = New System.Windows.Forms.TextBox
        Me.lbNPE = New System.Windows.Forms.Label
        Me.tbImporteNPE = New System.Windows.Forms.TextBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.tbImporteDiferencia = New System.Windows.Forms.TextBox
        Me.tbImporteDeducion = New System.Windows.Forms.TextBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.tbImporteRetencion = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.tbImporteBaja = New System.Windows.Forms.TextBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.tbImporteIH = New System.Windows.Forms.TextBox
        Me.tbImporteHDEO = New System.Windows.Forms.TextBox
        Me.tbImporteHDO = New System.Windows.Forms.TextBox
        Me.tbImporteTotal = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.tbImporteContrata = New System.Windows.Forms.TextBox
        Me.lblvpIVA = New System.Windows.Forms.Label
        Me.lblvpBI = New System.Windows.Forms.Label
        Me.lblvpGG = New System.Windows.Forms.Label
        Me.tbImporteIC = New System.Windows.Forms.TextBox
        Me.tbImporteBI = New System.Windows.Forms.TextBox
        Me.tbImporteGG = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.tbImporteEjecucion = New System.Windows.Forms.TextBox
        Me.cbPorcentajes = New System.Windows.Forms.CheckBox
        Me.cbImporteLetra = New System.Windows.Forms.CheckBox
        Me.btCancelar = New System.Windows.Forms.Button
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.cbSubcap = New System.Windows.Forms.CheckBox
        Me.cbHasta = New System.Windows.Forms.ComboBox
        Me.cbDesde = New System.Windows.Forms.ComboBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.rbCapitulos = New System.Windows.Forms.RadioButton
        Me.Label39 = New System.Windows.Forms.Label
        Me.rbSeleccion = New System.Windows.Forms.RadioButton
        Me.rbTodos = New System.Windows.Forms.RadioButton
        Me.cbUltimaCert = New System.Windows.Forms.CheckBox
        Me.btEmitirFactura = New System.Windows.Forms.Button
        Me.btVolver = New System.Windows.Forms.Button
        Me.btConfigurarLogo = New System.Windows.Forms.Button
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.cbAND2 = New System.Windows.Forms.ComboBox
        Me.cbAND1 = New System.Windows.Forms.ComboBox
        Me.cbANP2 = New System.Windows.Forms.ComboBox
        Me.tbNuevoPorcentaje2 = New System.Windows.Forms.TextBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.tbNP2 = New System.Windows.Forms.TextBox
        Me.cbANP1 = New System.Windows.Forms.ComboBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.tbNuevoDescuento2 = New System.Windows.Forms.TextBox
        Me.tbND2 = New System.Windows.Forms.TextBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.tbNuevoDescuento1 = New System.Windows.Forms.TextBox
        Me.tbNuevoPorcentaje1 = New System.Windows.Forms.TextBox
        Me.Label43 = New System.Windows.Forms.Label
        Me.tbND1 = New System.Windows.Forms.TextBox
        Me.tbNP1 = New System.Windows.Forms.TextBox
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblIVA
        '
        Me.lblIVA.AutoSize = True
        Me.lblIVA.Location = New System.Drawing.Point(12, 122)
        Me.lblIVA.Name = "lblIVA"
        Me.lblIVA.Size = New System.Drawing.Size(83, 13)
        Me.lblIVA.TabIndex = 14
        Me.lblIVA.Text = "IVA de contrata"
        '
        'lblBI
        '
        Me.lblBI.AutoSize = True
        Me.lblBI.Location = New System.Drawing.Point(12, 70)
        Me.lblBI.Name = "lblBI"
        Me.lblBI.Size = New System.Drawing.Size(96, 13)
        Me.lblBI.TabIndex = 13
        Me.lblBI.Text = "Beneficio industrial"
        '
        'lblGG
        '
        Me.lblGG.AutoSize = True
        Me.lblGG.Location = New System.Drawing.Point(12, 44)
        Me.lblGG.Name = "lblGG"
        Me.lblGG.Size = New System.Drawing.Size(90, 13)
        Me.lblGG.TabIndex = 12
        Me.lblGG.Text = "Gastos generales"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(216, 71)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(18, 13)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "%"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(216, 45)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 13)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "%"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(216, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(18, 13)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "%"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 19)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(90, 13)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "Dirección de obra"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 71)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(93, 13)
        Me.Label18.TabIndex = 19
        Me.Label18.Text = "IVA de honorarios"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(216, 122)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "%"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(216, 70)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(18, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "%"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 45)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(153, 13)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Dirección de ejecución de obra"
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(159, 325)
        Me.cbLogotipo.Name = "cbLogotipo"
        Me.cbLogotipo.Size = New System.Drawing.Size(96, 17)
        Me.cbLogotipo.TabIndex = 61
        Me.cbLogotipo.Text = "Incluir logotipo"
        Me.cbLogotipo.UseVisualStyleBackColor = True
        '
        'tbNotaInferior
        '
        Me.tbNotaInferior.AcceptsReturn = True
        Me.tbNotaInferior.BackColor = System.Drawing.SystemColors.Window
        Me.tbNotaInferior.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbNotaInferior.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbNotaInferior.Location = New System.Drawing.Point(11, 487)
        Me.tbNotaInferior.MaxLength = 0
        Me.tbNotaInferior.Multiline = True
        Me.tbNotaInferior.Name = "tbNotaInferior"
        Me.tbNotaInferior.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbNotaInferior.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbNotaInferior.Size = New System.Drawing.Size(159, 49)
        Me.tbNotaInferior.TabIndex = 60
        Me.tbNotaInferior.Visible = False
        '
        'tbNotaSuperior
        '
        Me.tbNotaSuperior.AcceptsReturn = True
        Me.tbNotaSuperior.BackColor = System.Drawing.SystemColors.Window
        Me.tbNotaSuperior.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbNotaSuperior.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbNotaSuperior.Location = New System.Drawing.Point(12, 418)
        Me.tbNotaSuperior.MaxLength = 0
        Me.tbNotaSuperior.Multiline = True
        Me.tbNotaSuperior.Name = "tbNotaSuperior"
        Me.tbNotaSuperior.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbNotaSuperior.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbNotaSuperior.Size = New System.Drawing.Size(158, 49)
        Me.tbNotaSuperior.TabIndex = 59
        Me.tbNotaSuperior.Visible = False
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.Location = New System.Drawing.Point(690, 524)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 30)
        Me.btContinuar.TabIndex = 58
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label18)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Controls.Add(Me.Label10)
        Me.GroupBox6.Controls.Add(Me.Label9)
        Me.GroupBox6.Controls.Add(Me.tbIH)
        Me.GroupBox6.Controls.Add(Me.tbHDEO)
        Me.GroupBox6.Controls.Add(Me.tbHDO)
        Me.GroupBox6.Location = New System.Drawing.Point(284, 297)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(237, 99)
        Me.GroupBox6.TabIndex = 54
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Honorarios"
        '
        'tbIH
        '
        Me.tbIH.Location = New System.Drawing.Point(173, 68)
        Me.tbIH.Name = "tbIH"
        Me.tbIH.Size = New System.Drawing.Size(42, 21)
        Me.tbIH.TabIndex = 13
        Me.tbIH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbHDEO
        '
        Me.tbHDEO.Location = New System.Drawing.Point(173, 42)
        Me.tbHDEO.Name = "tbHDEO"
        Me.tbHDEO.Size = New System.Drawing.Size(42, 21)
        Me.tbHDEO.TabIndex = 12
        Me.tbHDEO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbHDO
        '
        Me.tbHDO.Location = New System.Drawing.Point(173, 16)
        Me.tbHDO.Name = "tbHDO"
        Me.tbHDO.Size = New System.Drawing.Size(42, 21)
        Me.tbHDO.TabIndex = 11
        Me.tbHDO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbNotaInferior
        '
        Me.cbNotaInferior.AutoSize = True
        Me.cbNotaInferior.Location = New System.Drawing.Point(11, 473)
        Me.cbNotaInferior.Name = "cbNotaInferior"
        Me.cbNotaInferior.Size = New System.Drawing.Size(86, 17)
        Me.cbNotaInferior.TabIndex = 56
        Me.cbNotaInferior.Text = "Nota inferior"
        Me.cbNotaInferior.UseVisualStyleBackColor = True
        '
        'cbNotaSuperior
        '
        Me.cbNotaSuperior.AutoSize = True
        Me.cbNotaSuperior.Location = New System.Drawing.Point(12, 404)
        Me.cbNotaSuperior.Name = "cbNotaSuperior"
        Me.cbNotaSuperior.Size = New System.Drawing.Size(91, 17)
        Me.cbNotaSuperior.TabIndex = 55
        Me.cbNotaSuperior.Text = "Nota superior"
        Me.cbNotaSuperior.UseVisualStyleBackColor = True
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tbPag)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.tbFecha)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 248)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(266, 64)
        Me.GroupBox5.TabIndex = 50
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Pie de página"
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
        'cbCab2
        '
        Me.cbCab2.FormattingEnabled = True
        Me.cbCab2.Location = New System.Drawing.Point(20, 36)
        Me.cbCab2.Name = "cbCab2"
        Me.cbCab2.Size = New System.Drawing.Size(233, 21)
        Me.cbCab2.TabIndex = 1
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cbCab3)
        Me.GroupBox4.Controls.Add(Me.cbCab2)
        Me.GroupBox4.Controls.Add(Me.cbCab1)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 68)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(266, 84)
        Me.GroupBox4.TabIndex = 48
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Cabecera"
        '
        'cbCab3
        '
        Me.cbCab3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCab3.FormattingEnabled = True
        Me.cbCab3.Location = New System.Drawing.Point(21, 58)
        Me.cbCab3.Name = "cbCab3"
        Me.cbCab3.Size = New System.Drawing.Size(231, 21)
        Me.cbCab3.TabIndex = 3
        '
        'cbCab1
        '
        Me.cbCab1.FormattingEnabled = True
        Me.cbCab1.Location = New System.Drawing.Point(20, 14)
        Me.cbCab1.Name = "cbCab1"
        Me.cbCab1.Size = New System.Drawing.Size(233, 21)
        Me.cbCab1.TabIndex = 0
        '
        'tbIC
        '
        Me.tbIC.Location = New System.Drawing.Point(173, 119)
        Me.tbIC.Name = "tbIC"
        Me.tbIC.Size = New System.Drawing.Size(42, 21)
        Me.tbIC.TabIndex = 9
        Me.tbIC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(216, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(18, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "%"
        '
        'btMargenes
        '
        Me.btMargenes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMargenes.Location = New System.Drawing.Point(12, 315)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(126, 25)
        Me.btMargenes.TabIndex = 52
        Me.btMargenes.Text = "Configurar márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'cbPieIzquierdo
        '
        Me.cbPieIzquierdo.FormattingEnabled = True
        Me.cbPieIzquierdo.Location = New System.Drawing.Point(73, 21)
        Me.cbPieIzquierdo.Name = "cbPieIzquierdo"
        Me.cbPieIzquierdo.Size = New System.Drawing.Size(180, 21)
        Me.cbPieIzquierdo.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.lblBaja)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.tbRetencion)
        Me.GroupBox2.Controls.Add(Me.tbBaja)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.tbDeducion)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.lblIVA)
        Me.GroupBox2.Controls.Add(Me.lblBI)
        Me.GroupBox2.Controls.Add(Me.lblGG)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.tbIC)
        Me.GroupBox2.Controls.Add(Me.tbBI)
        Me.GroupBox2.Controls.Add(Me.tbGG)
        Me.GroupBox2.Location = New System.Drawing.Point(284, 118)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(237, 173)
        Me.GroupBox2.TabIndex = 53
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Opciones de contrata"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(216, 148)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(18, 13)
        Me.Label25.TabIndex = 24
        Me.Label25.Text = "%"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(157, 96)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(11, 14)
        Me.Label24.TabIndex = 23
        Me.Label24.Text = "-"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(12, 148)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(131, 13)
        Me.Label23.TabIndex = 22
        Me.Label23.Text = "Retención según contrato"
        '
        'lblBaja
        '
        Me.lblBaja.AutoSize = True
        Me.lblBaja.Location = New System.Drawing.Point(12, 96)
        Me.lblBaja.Name = "lblBaja"
        Me.lblBaja.Size = New System.Drawing.Size(109, 13)
        Me.lblBaja.TabIndex = 21
        Me.lblBaja.Text = "Baja por adjudicación"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(216, 96)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(18, 13)
        Me.Label21.TabIndex = 20
        Me.Label21.Text = "%"
        '
        'tbRetencion
        '
        Me.tbRetencion.Location = New System.Drawing.Point(173, 145)
        Me.tbRetencion.Name = "tbRetencion"
        Me.tbRetencion.Size = New System.Drawing.Size(42, 21)
        Me.tbRetencion.TabIndex = 10
        Me.tbRetencion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbBaja
        '
        Me.tbBaja.Location = New System.Drawing.Point(173, 93)
        Me.tbBaja.Name = "tbBaja"
        Me.tbBaja.Size = New System.Drawing.Size(42, 21)
        Me.tbBaja.TabIndex = 8
        Me.tbBaja.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(221, 18)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(13, 14)
        Me.Label20.TabIndex = 17
        Me.Label20.Text = "€"
        '
        'tbDeducion
        '
        Me.tbDeducion.Location = New System.Drawing.Point(160, 15)
        Me.tbDeducion.Name = "tbDeducion"
        Me.tbDeducion.Size = New System.Drawing.Size(61, 21)
        Me.tbDeducion.TabIndex = 5
        Me.tbDeducion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(12, 18)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(153, 13)
        Me.Label19.TabIndex = 15
        Me.Label19.Text = "A deducir certificación anterior"
        '
        'tbBI
        '
        Me.tbBI.Location = New System.Drawing.Point(173, 67)
        Me.tbBI.Name = "tbBI"
        Me.tbBI.Size = New System.Drawing.Size(42, 21)
        Me.tbBI.TabIndex = 7
        Me.tbBI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbGG
        '
        Me.tbGG.Location = New System.Drawing.Point(173, 41)
        Me.tbGG.Name = "tbGG"
        Me.tbGG.Size = New System.Drawing.Size(42, 21)
        Me.tbGG.TabIndex = 6
        Me.tbGG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Derecho"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Izquierdo"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbPieCentral)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cbPieDerecho)
        Me.GroupBox1.Controls.Add(Me.cbPieIzquierdo)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 153)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(266, 94)
        Me.GroupBox1.TabIndex = 51
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Pies de firma"
        '
        'cbPieCentral
        '
        Me.cbPieCentral.FormattingEnabled = True
        Me.cbPieCentral.Location = New System.Drawing.Point(73, 44)
        Me.cbPieCentral.Name = "cbPieCentral"
        Me.cbPieCentral.Size = New System.Drawing.Size(180, 21)
        Me.cbPieCentral.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(17, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(42, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Central"
        '
        'cbPieDerecho
        '
        Me.cbPieDerecho.FormattingEnabled = True
        Me.cbPieDerecho.Location = New System.Drawing.Point(73, 67)
        Me.cbPieDerecho.Name = "cbPieDerecho"
        Me.cbPieDerecho.Size = New System.Drawing.Size(180, 21)
        Me.cbPieDerecho.TabIndex = 2
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.tbTituloLiquidacion)
        Me.GroupBox3.Controls.Add(Me.rbLiquidacion)
        Me.GroupBox3.Controls.Add(Me.tbTituloCertificacion)
        Me.GroupBox3.Controls.Add(Me.rbCertificacion)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(266, 61)
        Me.GroupBox3.TabIndex = 62
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Título"
        '
        'tbTituloLiquidacion
        '
        Me.tbTituloLiquidacion.Enabled = False
        Me.tbTituloLiquidacion.Location = New System.Drawing.Point(39, 35)
        Me.tbTituloLiquidacion.Name = "tbTituloLiquidacion"
        Me.tbTituloLiquidacion.Size = New System.Drawing.Size(214, 21)
        Me.tbTituloLiquidacion.TabIndex = 19
        Me.tbTituloLiquidacion.Text = "LIQUIDACIÓN"
        Me.tbTituloLiquidacion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'rbLiquidacion
        '
        Me.rbLiquidacion.AutoSize = True
        Me.rbLiquidacion.Location = New System.Drawing.Point(22, 38)
        Me.rbLiquidacion.Name = "rbLiquidacion"
        Me.rbLiquidacion.Size = New System.Drawing.Size(14, 13)
        Me.rbLiquidacion.TabIndex = 18
        Me.rbLiquidacion.UseVisualStyleBackColor = True
        '
        'tbTituloCertificacion
        '
        Me.tbTituloCertificacion.Location = New System.Drawing.Point(149, 12)
        Me.tbTituloCertificacion.Name = "tbTituloCertificacion"
        Me.tbTituloCertificacion.Size = New System.Drawing.Size(104, 21)
        Me.tbTituloCertificacion.TabIndex = 17
        Me.tbTituloCertificacion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rbCertificacion
        '
        Me.rbCertificacion.AutoSize = True
        Me.rbCertificacion.Checked = True
        Me.rbCertificacion.Location = New System.Drawing.Point(22, 16)
        Me.rbCertificacion.Name = "rbCertificacion"
        Me.rbCertificacion.Size = New System.Drawing.Size(112, 17)
        Me.rbCertificacion.TabIndex = 0
        Me.rbCertificacion.TabStop = True
        Me.rbCertificacion.Text = "Nº de certificación"
        Me.rbCertificacion.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lbNDC)
        Me.GroupBox7.Controls.Add(Me.tbImporteNDC)
        Me.GroupBox7.Controls.Add(Me.lbNPC)
        Me.GroupBox7.Controls.Add(Me.tbImporteNPC)
        Me.GroupBox7.Controls.Add(Me.lbNDE)
        Me.GroupBox7.Controls.Add(Me.tbImporteNDE)
        Me.GroupBox7.Controls.Add(Me.lbNPE)
        Me.GroupBox7.Controls.Add(Me.tbImporteNPE)
        Me.GroupBox7.Controls.Add(Me.Label37)
        Me.GroupBox7.Controls.Add(Me.tbImporteDiferencia)
        Me.GroupBox7.Controls.Add(Me.tbImporteDeducion)
        Me.GroupBox7.Controls.Add(Me.Label36)
        Me.GroupBox7.Controls.Add(Me.tbImporteRetencion)
        Me.GroupBox7.Controls.Add(Me.Label29)
        Me.GroupBox7.Controls.Add(Me.tbImporteBaja)
        Me.GroupBox7.Controls.Add(Me.Label35)
        Me.GroupBox7.Controls.Add(Me.Label28)
        Me.GroupBox7.Controls.Add(Me.Label26)
        Me.GroupBox7.Controls.Add(Me.Label15)
        Me.GroupBox7.Controls.Add(Me.Label27)
        Me.GroupBox7.Controls.Add(Me.tbImporteIH)
        Me.GroupBox7.Controls.Add(Me.tbImporteHDEO)
        Me.GroupBox7.Controls.Add(Me.tbImporteHDO)
        Me.GroupBox7.Controls.Add(Me.tbImporteTotal)
        Me.GroupBox7.Controls.Add(Me.Label30)
        Me.GroupBox7.Controls.Add(Me.tbImporteContrata)
        Me.GroupBox7.Controls.Add(Me.lblvpIVA)
        Me.GroupBox7.Controls.Add(Me.lblvpBI)
        Me.GroupBox7.Controls.Add(Me.lblvpGG)
        Me.GroupBox7.Controls.Add(Me.tbImporteIC)
        Me.GroupBox7.Controls.Add(Me.tbImporteBI)
        Me.GroupBox7.Controls.Add(Me.tbImporteGG)
        Me.GroupBox7.Controls.Add(Me.Label34)
        Me.GroupBox7.Controls.Add(Me.tbImporteEjecucion)
        Me.GroupBox7.Location = New System.Drawing.Point(527, 6)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(261, 468)
        Me.GroupBox7.TabIndex = 63
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Vista previa importes"
        '
        'lbNDC
        '
        Me.lbNDC.Location = New System.Drawing.Point(6, 405)
        Me.lbNDC.Name = "lbNDC"
        Me.lbNDC.Size = New System.Drawing.Size(154, 18)
        Me.lbNDC.TabIndex = 106
        Me.lbNDC.Text = "Nuevo descuento"
        Me.lbNDC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteNDC
        '
        Me.tbImporteNDC.Enabled = False
        Me.tbImporteNDC.Location = New System.Drawing.Point(166, 405)
        Me.tbImporteNDC.Name = "tbImporteNDC"
        Me.tbImporteNDC.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteNDC.TabIndex = 105
        Me.tbImporteNDC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbNPC
        '
        Me.lbNPC.Location = New System.Drawing.Point(6, 382)
        Me.lbNPC.Name = "lbNPC"
        Me.lbNPC.Size = New System.Drawing.Size(154, 18)
        Me.lbNPC.TabIndex = 104
        Me.lbNPC.Text = "Nuevo porcentaje"
        Me.lbNPC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteNPC
        '
        Me.tbImporteNPC.Enabled = False
        Me.tbImporteNPC.Location = New System.Drawing.Point(166, 379)
        Me.tbImporteNPC.Name = "tbImporteNPC"
        Me.tbImporteNPC.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteNPC.TabIndex = 103
        Me.tbImporteNPC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbNDE
        '
        Me.lbNDE.Location = New System.Drawing.Point(6, 225)
        Me.lbNDE.Name = "lbNDE"
        Me.lbNDE.Size = New System.Drawing.Size(155, 19)
        Me.lbNDE.TabIndex = 102
        Me.lbNDE.Text = "Nuevo descuento"
        Me.lbNDE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteNDE
        '
        Me.tbImporteNDE.Enabled = False
        Me.tbImporteNDE.Location = New System.Drawing.Point(167, 223)
        Me.tbImporteNDE.Name = "tbImporteNDE"
        Me.tbImporteNDE.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteNDE.TabIndex = 101
        Me.tbImporteNDE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbNPE
        '
        Me.lbNPE.Location = New System.Drawing.Point(6, 200)
        Me.lbNPE.Name = "lbNPE"
        Me.lbNPE.Size = New System.Drawing.Size(155, 18)
        Me.lbNPE.TabIndex = 100
        Me.lbNPE.Text = "Nuevo porcentaje"
        Me.lbNPE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteNPE
        '
        Me.tbImporteNPE.Enabled = False
        Me.tbImporteNPE.Location = New System.Drawing.Point(167, 197)
        Me.tbImporteNPE.Name = "tbImporteNPE"
        Me.tbImporteNPE.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteNPE.TabIndex = 99
        Me.tbImporteNPE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(52, 71)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(91, 11)
        Me.Label37.TabIndex = 89
        Me.Label37.Text = "(PEM) Diferencia"
        '
        'tbImporteDiferencia
        '
        Me.tbImporteDiferencia.Enabled = False
        Me.tbImporteDiferencia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbImporteDiferencia.Location = New System.Drawing.Point(149, 67)
        Me.tbImporteDiferencia.Name = "tbImporteDiferencia"
        Me.tbImporteDiferencia.Size = New System.Drawing.Size(106, 20)
        Me.tbImporteDiferencia.TabIndex = 88
        Me.tbImporteDiferencia.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbImporteDeducion
        '
        Me.tbImporteDeducion.Enabled = False
        Me.tbImporteDeducion.Location = New System.Drawing.Point(167, 41)
        Me.tbImporteDeducion.Name = "tbImporteDeducion"
        Me.tbImporteDeducion.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteDeducion.TabIndex = 87
        Me.tbImporteDeducion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(105, 279)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(55, 13)
        Me.Label36.TabIndex = 86
        Me.Label36.Text = "Retención"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteRetencion
        '
        Me.tbImporteRetencion.Enabled = False
        Me.tbImporteRetencion.Location = New System.Drawing.Point(167, 276)
        Me.tbImporteRetencion.Name = "tbImporteRetencion"
        Me.tbImporteRetencion.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteRetencion.TabIndex = 85
        Me.tbImporteRetencion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(134, 148)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(28, 13)
        Me.Label29.TabIndex = 84
        Me.Label29.Text = "Baja"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteBaja
        '
        Me.tbImporteBaja.Enabled = False
        Me.tbImporteBaja.Location = New System.Drawing.Point(168, 145)
        Me.tbImporteBaja.Name = "tbImporteBaja"
        Me.tbImporteBaja.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteBaja.TabIndex = 83
        Me.tbImporteBaja.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(9, 42)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(153, 13)
        Me.Label35.TabIndex = 82
        Me.Label35.Text = "A deducir certificación anterior"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(47, 438)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(95, 11)
        Me.Label28.TabIndex = 80
        Me.Label28.Text = "Total certificación"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(127, 357)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(31, 13)
        Me.Label26.TabIndex = 79
        Me.Label26.Text = "IVAH"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(123, 331)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(35, 13)
        Me.Label15.TabIndex = 78
        Me.Label15.Text = "HDEO"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(130, 305)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(29, 13)
        Me.Label27.TabIndex = 77
        Me.Label27.Text = "HDO"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteIH
        '
        Me.tbImporteIH.Enabled = False
        Me.tbImporteIH.Location = New System.Drawing.Point(167, 354)
        Me.tbImporteIH.Name = "tbImporteIH"
        Me.tbImporteIH.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteIH.TabIndex = 76
        Me.tbImporteIH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbImporteHDEO
        '
        Me.tbImporteHDEO.Enabled = False
        Me.tbImporteHDEO.Location = New System.Drawing.Point(167, 328)
        Me.tbImporteHDEO.Name = "tbImporteHDEO"
        Me.tbImporteHDEO.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteHDEO.TabIndex = 75
        Me.tbImporteHDEO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbImporteHDO
        '
        Me.tbImporteHDO.Enabled = False
        Me.tbImporteHDO.Location = New System.Drawing.Point(167, 302)
        Me.tbImporteHDO.Name = "tbImporteHDO"
        Me.tbImporteHDO.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteHDO.TabIndex = 74
        Me.tbImporteHDO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbImporteTotal
        '
        Me.tbImporteTotal.Enabled = False
        Me.tbImporteTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbImporteTotal.Location = New System.Drawing.Point(148, 433)
        Me.tbImporteTotal.Name = "tbImporteTotal"
        Me.tbImporteTotal.Size = New System.Drawing.Size(106, 20)
        Me.tbImporteTotal.TabIndex = 71
        Me.tbImporteTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(34, 254)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(109, 11)
        Me.Label30.TabIndex = 70
        Me.Label30.Text = "(PEC) Total contrata"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteContrata
        '
        Me.tbImporteContrata.Enabled = False
        Me.tbImporteContrata.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbImporteContrata.Location = New System.Drawing.Point(149, 250)
        Me.tbImporteContrata.Name = "tbImporteContrata"
        Me.tbImporteContrata.Size = New System.Drawing.Size(106, 20)
        Me.tbImporteContrata.TabIndex = 69
        Me.tbImporteContrata.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblvpIVA
        '
        Me.lblvpIVA.AutoSize = True
        Me.lblvpIVA.Location = New System.Drawing.Point(138, 175)
        Me.lblvpIVA.Name = "lblvpIVA"
        Me.lblvpIVA.Size = New System.Drawing.Size(24, 13)
        Me.lblvpIVA.TabIndex = 67
        Me.lblvpIVA.Text = "IVA"
        Me.lblvpIVA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblvpBI
        '
        Me.lblvpBI.AutoSize = True
        Me.lblvpBI.Location = New System.Drawing.Point(145, 122)
        Me.lblvpBI.Name = "lblvpBI"
        Me.lblvpBI.Size = New System.Drawing.Size(17, 13)
        Me.lblvpBI.TabIndex = 68
        Me.lblvpBI.Text = "BI"
        Me.lblvpBI.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblvpGG
        '
        Me.lblvpGG.AutoSize = True
        Me.lblvpGG.Location = New System.Drawing.Point(139, 96)
        Me.lblvpGG.Name = "lblvpGG"
        Me.lblvpGG.Size = New System.Drawing.Size(21, 13)
        Me.lblvpGG.TabIndex = 66
        Me.lblvpGG.Text = "GG"
        Me.lblvpGG.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteIC
        '
        Me.tbImporteIC.Enabled = False
        Me.tbImporteIC.Location = New System.Drawing.Point(168, 171)
        Me.tbImporteIC.Name = "tbImporteIC"
        Me.tbImporteIC.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteIC.TabIndex = 65
        Me.tbImporteIC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbImporteBI
        '
        Me.tbImporteBI.Enabled = False
        Me.tbImporteBI.Location = New System.Drawing.Point(168, 119)
        Me.tbImporteBI.Name = "tbImporteBI"
        Me.tbImporteBI.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteBI.TabIndex = 64
        Me.tbImporteBI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbImporteGG
        '
        Me.tbImporteGG.Enabled = False
        Me.tbImporteGG.Location = New System.Drawing.Point(168, 93)
        Me.tbImporteGG.Name = "tbImporteGG"
        Me.tbImporteGG.Size = New System.Drawing.Size(87, 21)
        Me.tbImporteGG.TabIndex = 63
        Me.tbImporteGG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(9, 20)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(135, 13)
        Me.Label34.TabIndex = 62
        Me.Label34.Text = "Ejecución material a origen"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImporteEjecucion
        '
        Me.tbImporteEjecucion.Enabled = False
        Me.tbImporteEjecucion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbImporteEjecucion.Location = New System.Drawing.Point(149, 17)
        Me.tbImporteEjecucion.Name = "tbImporteEjecucion"
        Me.tbImporteEjecucion.Size = New System.Drawing.Size(106, 20)
        Me.tbImporteEjecucion.TabIndex = 7
        Me.tbImporteEjecucion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbPorcentajes
        '
        Me.cbPorcentajes.AutoSize = True
        Me.cbPorcentajes.Location = New System.Drawing.Point(160, 348)
        Me.cbPorcentajes.Name = "cbPorcentajes"
        Me.cbPorcentajes.Size = New System.Drawing.Size(115, 17)
        Me.cbPorcentajes.TabIndex = 64
        Me.cbPorcentajes.Text = "Incluir porcentajes"
        Me.cbPorcentajes.UseVisualStyleBackColor = True
        '
        'cbImporteLetra
        '
        Me.cbImporteLetra.AutoSize = True
        Me.cbImporteLetra.Location = New System.Drawing.Point(12, 348)
        Me.cbImporteLetra.Name = "cbImporteLetra"
        Me.cbImporteLetra.Size = New System.Drawing.Size(120, 17)
        Me.cbImporteLetra.TabIndex = 65
        Me.cbImporteLetra.Text = "Incluir total en letra"
        Me.cbImporteLetra.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(614, 524)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(70, 30)
        Me.btCancelar.TabIndex = 66
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cbSubcap)
        Me.GroupBox8.Controls.Add(Me.cbHasta)
        Me.GroupBox8.Controls.Add(Me.cbDesde)
        Me.GroupBox8.Controls.Add(Me.Label38)
        Me.GroupBox8.Controls.Add(Me.rbCapitulos)
        Me.GroupBox8.Controls.Add(Me.Label39)
        Me.GroupBox8.Controls.Add(Me.rbSeleccion)
        Me.GroupBox8.Controls.Add(Me.rbTodos)
        Me.GroupBox8.Location = New System.Drawing.Point(284, 6)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(237, 106)
        Me.GroupBox8.TabIndex = 69
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Intervalo de capítulos"
        '
        'cbSubcap
        '
        Me.cbSubcap.AutoSize = True
        Me.cbSubcap.Checked = True
        Me.cbSubcap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSubcap.Location = New System.Drawing.Point(111, 21)
        Me.cbSubcap.Name = "cbSubcap"
        Me.cbSubcap.Size = New System.Drawing.Size(117, 17)
        Me.cbSubcap.TabIndex = 48
        Me.cbSubcap.Text = "Incluir subcapítulos"
        Me.cbSubcap.UseVisualStyleBackColor = True
        '
        'cbHasta
        '
        Me.cbHasta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHasta.FormattingEnabled = True
        Me.cbHasta.Location = New System.Drawing.Point(152, 80)
        Me.cbHasta.Name = "cbHasta"
        Me.cbHasta.Size = New System.Drawing.Size(65, 21)
        Me.cbHasta.TabIndex = 4
        '
        'cbDesde
        '
        Me.cbDesde.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDesde.FormattingEnabled = True
        Me.cbDesde.Location = New System.Drawing.Point(152, 57)
        Me.cbDesde.Name = "cbDesde"
        Me.cbDesde.Size = New System.Drawing.Size(65, 21)
        Me.cbDesde.TabIndex = 3
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(108, 84)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(35, 13)
        Me.Label38.TabIndex = 2
        Me.Label38.Text = "Hasta"
        '
        'rbCapitulos
        '
        Me.rbCapitulos.AutoSize = True
        Me.rbCapitulos.Location = New System.Drawing.Point(15, 65)
        Me.rbCapitulos.Name = "rbCapitulos"
        Me.rbCapitulos.Size = New System.Drawing.Size(69, 17)
        Me.rbCapitulos.TabIndex = 2
        Me.rbCapitulos.Text = "Capítulos"
        Me.rbCapitulos.UseVisualStyleBackColor = True
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(108, 60)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(37, 13)
        Me.Label39.TabIndex = 1
        Me.Label39.Text = "Desde"
        '
        'rbSeleccion
        '
        Me.rbSeleccion.AutoSize = True
        Me.rbSeleccion.Location = New System.Drawing.Point(15, 42)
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
        Me.rbTodos.Location = New System.Drawing.Point(15, 19)
        Me.rbTodos.Name = "rbTodos"
        Me.rbTodos.Size = New System.Drawing.Size(54, 17)
        Me.rbTodos.TabIndex = 0
        Me.rbTodos.TabStop = True
        Me.rbTodos.Text = "Todos"
        Me.rbTodos.UseVisualStyleBackColor = True
        '
        'cbUltimaCert
        '
        Me.cbUltimaCert.AutoSize = True
        Me.cbUltimaCert.Location = New System.Drawing.Point(12, 371)
        Me.cbUltimaCert.Name = "cbUltimaCert"
        Me.cbUltimaCert.Size = New System.Drawing.Size(176, 17)
        Me.cbUltimaCert.TabIndex = 70
        Me.cbUltimaCert.Text = "Mostrar sólo última certificación"
        Me.cbUltimaCert.UseVisualStyleBackColor = True
        '
        'btEmitirFactura
        '
        Me.btEmitirFactura.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btEmitirFactura.Image = CType(resources.GetObject("btEmitirFactura.Image"), System.Drawing.Image)
        Me.btEmitirFactura.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btEmitirFactura.Location = New System.Drawing.Point(600, 493)
        Me.btEmitirFactura.Name = "btEmitirFactura"
        Me.btEmitirFactura.Size = New System.Drawing.Size(115, 25)
        Me.btEmitirFactura.TabIndex = 72
        Me.btEmitirFactura.Text = "Emitir factura..."
        Me.btEmitirFactura.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btEmitirFactura.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.BackColor = System.Drawing.Color.Transparent
        Me.btVolver.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btVolver.Image = CType(resources.GetObject("btVolver.Image"), System.Drawing.Image)
        Me.btVolver.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btVolver.Location = New System.Drawing.Point(542, 524)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(66, 30)
        Me.btVolver.TabIndex = 81
        Me.btVolver.Text = "Volver"
        Me.btVolver.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btVolver.UseVisualStyleBackColor = False
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btConfigurarLogo.Location = New System.Drawing.Point(251, 323)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(24, 20)
        Me.btConfigurarLogo.TabIndex = 86
        Me.btConfigurarLogo.Text = "..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.cbAND2)
        Me.GroupBox9.Controls.Add(Me.cbAND1)
        Me.GroupBox9.Controls.Add(Me.cbANP2)
        Me.GroupBox9.Controls.Add(Me.tbNuevoPorcentaje2)
        Me.GroupBox9.Controls.Add(Me.Label40)
        Me.GroupBox9.Controls.Add(Me.tbNP2)
        Me.GroupBox9.Controls.Add(Me.cbANP1)
        Me.GroupBox9.Controls.Add(Me.Label41)
        Me.GroupBox9.Controls.Add(Me.tbNuevoDescuento2)
        Me.GroupBox9.Controls.Add(Me.tbND2)
        Me.GroupBox9.Controls.Add(Me.Label42)
        Me.GroupBox9.Controls.Add(Me.tbNuevoDescuento1)
        Me.GroupBox9.Controls.Add(Me.tbNuevoPorcentaje1)
        Me.GroupBox9.Controls.Add(Me.Label43)
        Me.GroupBox9.Controls.Add(Me.tbND1)
        Me.GroupBox9.Controls.Add(Me.tbNP1)
        Me.GroupBox9.Location = New System.Drawing.Point(197, 404)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(324, 127)
        Me.GroupBox9.TabIndex = 87
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Otros porcentajes o descuentos"
        '
        'cbAND2
        '
        Me.cbAND2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAND2.FormattingEnabled = True
        Me.cbAND2.Location = New System.Drawing.Point(148, 99)
        Me.cbAND2.Name = "cbAND2"
        Me.cbAND2.Size = New System.Drawing.Size(82, 21)
        Me.cbAND2.TabIndex = 60
        '
        'cbAND1
        '
        Me.cbAND1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAND1.FormattingEnabled = True
        Me.cbAND1.Location = New System.Drawing.Point(148, 72)
        Me.cbAND1.Name = "cbAND1"
        Me.cbAND1.Size = New System.Drawing.Size(82, 21)
        Me.cbAND1.TabIndex = 59
        '
        'cbANP2
        '
        Me.cbANP2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbANP2.FormattingEnabled = True
        Me.cbANP2.Location = New System.Drawing.Point(148, 44)
        Me.cbANP2.Name = "cbANP2"
        Me.cbANP2.Size = New System.Drawing.Size(82, 21)
        Me.cbANP2.TabIndex = 58
        '
        'tbNuevoPorcentaje2
        '
        Me.tbNuevoPorcentaje2.ForeColor = System.Drawing.Color.DimGray
        Me.tbNuevoPorcentaje2.Location = New System.Drawing.Point(15, 45)
        Me.tbNuevoPorcentaje2.Name = "tbNuevoPorcentaje2"
        Me.tbNuevoPorcentaje2.Size = New System.Drawing.Size(127, 21)
        Me.tbNuevoPorcentaje2.TabIndex = 56
        Me.tbNuevoPorcentaje2.Text = "Nuevo porcentaje"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(297, 48)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(18, 13)
        Me.Label40.TabIndex = 55
        Me.Label40.Text = "%"
        '
        'tbNP2
        '
        Me.tbNP2.Location = New System.Drawing.Point(254, 45)
        Me.tbNP2.Name = "tbNP2"
        Me.tbNP2.Size = New System.Drawing.Size(42, 21)
        Me.tbNP2.TabIndex = 57
        Me.tbNP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbANP1
        '
        Me.cbANP1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbANP1.FormattingEnabled = True
        Me.cbANP1.Location = New System.Drawing.Point(148, 18)
        Me.cbANP1.Name = "cbANP1"
        Me.cbANP1.Size = New System.Drawing.Size(82, 21)
        Me.cbANP1.TabIndex = 54
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(303, 102)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(13, 13)
        Me.Label41.TabIndex = 53
        Me.Label41.Text = "€"
        '
        'tbNuevoDescuento2
        '
        Me.tbNuevoDescuento2.ForeColor = System.Drawing.Color.DimGray
        Me.tbNuevoDescuento2.Location = New System.Drawing.Point(15, 99)
        Me.tbNuevoDescuento2.Name = "tbNuevoDescuento2"
        Me.tbNuevoDescuento2.Size = New System.Drawing.Size(127, 21)
        Me.tbNuevoDescuento2.TabIndex = 51
        Me.tbNuevoDescuento2.Text = "Nuevo descuento"
        '
        'tbND2
        '
        Me.tbND2.Location = New System.Drawing.Point(236, 99)
        Me.tbND2.Name = "tbND2"
        Me.tbND2.Size = New System.Drawing.Size(64, 21)
        Me.tbND2.TabIndex = 52
        Me.tbND2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(303, 75)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(13, 13)
        Me.Label42.TabIndex = 50
        Me.Label42.Text = "€"
        '
        'tbNuevoDescuento1
        '
        Me.tbNuevoDescuento1.ForeColor = System.Drawing.Color.DimGray
        Me.tbNuevoDescuento1.Location = New System.Drawing.Point(15, 72)
        Me.tbNuevoDescuento1.Name = "tbNuevoDescuento1"
        Me.tbNuevoDescuento1.Size = New System.Drawing.Size(127, 21)
        Me.tbNuevoDescuento1.TabIndex = 18
        Me.tbNuevoDescuento1.Text = "Nuevo descuento"
        '
        'tbNuevoPorcentaje1
        '
        Me.tbNuevoPorcentaje1.ForeColor = System.Drawing.Color.DimGray
        Me.tbNuevoPorcentaje1.Location = New System.Drawing.Point(15, 19)
        Me.tbNuevoPorcentaje1.Name = "tbNuevoPorcentaje1"
        Me.tbNuevoPorcentaje1.Size = New System.Drawing.Size(127, 21)
        Me.tbNuevoPorcentaje1.TabIndex = 16
        Me.tbNuevoPorcentaje1.Text = "Nuevo porcentaje"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(297, 22)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(18, 13)
        Me.Label43.TabIndex = 13
        Me.Label43.Text = "%"
        '
        'tbND1
        '
        Me.tbND1.Location = New System.Drawing.Point(236, 72)
        Me.tbND1.Name = "tbND1"
        Me.tbND1.Size = New System.Drawing.Size(64, 21)
        Me.tbND1.TabIndex = 19
        Me.tbND1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbNP1
        '
        Me.tbNP1.Location = New System.Drawing.Point(254, 19)
        Me.tbNP1.Name = "tbNP1"
        Me.tbNP1.Size = New System.Drawing.Size(42, 21)
        Me.tbNP1.TabIndex = 17
        Me.tbNP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmReportRC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(797, 564)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.btConfigurarLogo)
        Me.Controls.Add(Me.btVolver)
        Me.Controls.Add(Me.btEmitirFactura)
        Me.Controls.Add(Me.cbUltimaCert)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.tbNotaSuperior)
        Me.Controls.Add(Me.cbNotaSuperior)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.cbImporteLetra)
        Me.Controls.Add(Me.cbPorcentajes)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cbLogotipo)
        Me.Controls.Add(Me.tbNotaInferior)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.cbNotaInferior)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportRC"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones de la HOJA RESUMEN DE LA CERTIFICACIÓN"
        Me.TopMost = True
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
