<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportRP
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportRP))
        Me.cbLogotipo = New System.Windows.Forms.CheckBox()
        Me.tbNotaInferior = New System.Windows.Forms.TextBox()
        Me.tbNotaSuperior = New System.Windows.Forms.TextBox()
        Me.btContinuar = New System.Windows.Forms.Button()
        Me.cbNotaInferior = New System.Windows.Forms.CheckBox()
        Me.cbNotaSuperior = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbIH = New System.Windows.Forms.TextBox()
        Me.tbHDEO = New System.Windows.Forms.TextBox()
        Me.tbHDO = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.tbBaja = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbIC = New System.Windows.Forms.TextBox()
        Me.tbBI = New System.Windows.Forms.TextBox()
        Me.tbGG = New System.Windows.Forms.TextBox()
        Me.btMargenes = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.tbPag = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbFecha = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cbCab3 = New System.Windows.Forms.ComboBox()
        Me.cbCab2 = New System.Windows.Forms.ComboBox()
        Me.cbCab1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbTipoResumen = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cbPieCentral = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cbPieDerecho = New System.Windows.Forms.ComboBox()
        Me.cbPieIzquierdo = New System.Windows.Forms.ComboBox()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.cbSubcap = New System.Windows.Forms.CheckBox()
        Me.cbHasta = New System.Windows.Forms.ComboBox()
        Me.cbDesde = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.rbCapitulos = New System.Windows.Forms.RadioButton()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.rbSeleccion = New System.Windows.Forms.RadioButton()
        Me.rbTodos = New System.Windows.Forms.RadioButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.tbNuevoDescuento1 = New System.Windows.Forms.TextBox()
        Me.tbNuevoPorcentaje1 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.tbND1 = New System.Windows.Forms.TextBox()
        Me.tbNP1 = New System.Windows.Forms.TextBox()
        Me.btVolver = New System.Windows.Forms.Button()
        Me.btConfigurarLogo = New System.Windows.Forms.Button()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(12, 310)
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
        Me.tbNotaInferior.Location = New System.Drawing.Point(13, 415)
        Me.tbNotaInferior.MaxLength = 0
        Me.tbNotaInferior.Multiline = True
        Me.tbNotaInferior.Name = "tbNotaInferior"
        Me.tbNotaInferior.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbNotaInferior.Size = New System.Drawing.Size(266, 49)
        Me.tbNotaInferior.TabIndex = 60
        Me.tbNotaInferior.Visible = False
        '
        'tbNotaSuperior
        '
        Me.tbNotaSuperior.AcceptsReturn = True
        Me.tbNotaSuperior.BackColor = System.Drawing.SystemColors.Window
        Me.tbNotaSuperior.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbNotaSuperior.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbNotaSuperior.Location = New System.Drawing.Point(13, 347)
        Me.tbNotaSuperior.MaxLength = 0
        Me.tbNotaSuperior.Multiline = True
        Me.tbNotaSuperior.Name = "tbNotaSuperior"
        Me.tbNotaSuperior.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbNotaSuperior.Size = New System.Drawing.Size(267, 49)
        Me.tbNotaSuperior.TabIndex = 59
        Me.tbNotaSuperior.Visible = False
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.Location = New System.Drawing.Point(431, 443)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 30)
        Me.btContinuar.TabIndex = 58
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'cbNotaInferior
        '
        Me.cbNotaInferior.AutoSize = True
        Me.cbNotaInferior.Location = New System.Drawing.Point(12, 401)
        Me.cbNotaInferior.Name = "cbNotaInferior"
        Me.cbNotaInferior.Size = New System.Drawing.Size(86, 17)
        Me.cbNotaInferior.TabIndex = 56
        Me.cbNotaInferior.Text = "Nota inferior"
        Me.cbNotaInferior.UseVisualStyleBackColor = True
        '
        'cbNotaSuperior
        '
        Me.cbNotaSuperior.AutoSize = True
        Me.cbNotaSuperior.Location = New System.Drawing.Point(12, 333)
        Me.cbNotaSuperior.Name = "cbNotaSuperior"
        Me.cbNotaSuperior.Size = New System.Drawing.Size(91, 17)
        Me.cbNotaSuperior.TabIndex = 55
        Me.cbNotaSuperior.Text = "Nota superior"
        Me.cbNotaSuperior.UseVisualStyleBackColor = True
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
        Me.GroupBox6.Location = New System.Drawing.Point(284, 251)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(237, 99)
        Me.GroupBox6.TabIndex = 54
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Honorarios"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 70)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(93, 13)
        Me.Label18.TabIndex = 19
        Me.Label18.Text = "IVA de honorarios"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 44)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(153, 13)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Dirección de ejecución de obra"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 18)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(90, 13)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "Dirección de obra"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(216, 70)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(18, 13)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "%"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(216, 44)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 13)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "%"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(216, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(18, 13)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "%"
        '
        'tbIH
        '
        Me.tbIH.Location = New System.Drawing.Point(173, 67)
        Me.tbIH.Name = "tbIH"
        Me.tbIH.Size = New System.Drawing.Size(42, 21)
        Me.tbIH.TabIndex = 12
        Me.tbIH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbHDEO
        '
        Me.tbHDEO.Location = New System.Drawing.Point(173, 41)
        Me.tbHDEO.Name = "tbHDEO"
        Me.tbHDEO.Size = New System.Drawing.Size(42, 21)
        Me.tbHDEO.TabIndex = 11
        Me.tbHDEO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbHDO
        '
        Me.tbHDO.Location = New System.Drawing.Point(173, 15)
        Me.tbHDO.Name = "tbHDO"
        Me.tbHDO.Size = New System.Drawing.Size(42, 21)
        Me.tbHDO.TabIndex = 10
        Me.tbHDO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.tbBaja)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.tbIC)
        Me.GroupBox2.Controls.Add(Me.tbBI)
        Me.GroupBox2.Controls.Add(Me.tbGG)
        Me.GroupBox2.Location = New System.Drawing.Point(284, 118)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(237, 124)
        Me.GroupBox2.TabIndex = 53
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Opciones de contrata"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(157, 74)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(11, 14)
        Me.Label24.TabIndex = 27
        Me.Label24.Text = "-"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(12, 74)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(109, 13)
        Me.Label22.TabIndex = 26
        Me.Label22.Text = "Baja por adjudicación"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(216, 74)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(18, 13)
        Me.Label21.TabIndex = 25
        Me.Label21.Text = "%"
        '
        'tbBaja
        '
        Me.tbBaja.Location = New System.Drawing.Point(173, 71)
        Me.tbBaja.Name = "tbBaja"
        Me.tbBaja.Size = New System.Drawing.Size(42, 21)
        Me.tbBaja.TabIndex = 8
        Me.tbBaja.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 100)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(83, 13)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "IVA de contrata"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(96, 13)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "Beneficio industrial"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 22)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(90, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Gastos generales"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(216, 102)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "%"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(216, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(18, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "%"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(216, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(18, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "%"
        '
        'tbIC
        '
        Me.tbIC.Location = New System.Drawing.Point(173, 97)
        Me.tbIC.Name = "tbIC"
        Me.tbIC.Size = New System.Drawing.Size(42, 21)
        Me.tbIC.TabIndex = 9
        Me.tbIC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbBI
        '
        Me.tbBI.Location = New System.Drawing.Point(173, 45)
        Me.tbBI.Name = "tbBI"
        Me.tbBI.Size = New System.Drawing.Size(42, 21)
        Me.tbBI.TabIndex = 7
        Me.tbBI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbGG
        '
        Me.tbGG.Location = New System.Drawing.Point(173, 19)
        Me.tbGG.Name = "tbGG"
        Me.tbGG.Size = New System.Drawing.Size(42, 21)
        Me.tbGG.TabIndex = 6
        Me.tbGG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btMargenes
        '
        Me.btMargenes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMargenes.Location = New System.Drawing.Point(139, 310)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(126, 25)
        Me.btMargenes.TabIndex = 52
        Me.btMargenes.Text = "Configurar márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tbPag)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.tbFecha)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 242)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(266, 62)
        Me.GroupBox5.TabIndex = 50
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
        Me.GroupBox4.Location = New System.Drawing.Point(12, 54)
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
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cbTipoResumen)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(266, 45)
        Me.GroupBox1.TabIndex = 63
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Título"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Tipo de resumen"
        '
        'cbTipoResumen
        '
        Me.cbTipoResumen.FormattingEnabled = True
        Me.cbTipoResumen.Location = New System.Drawing.Point(103, 16)
        Me.cbTipoResumen.Name = "cbTipoResumen"
        Me.cbTipoResumen.Size = New System.Drawing.Size(157, 21)
        Me.cbTipoResumen.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbPieCentral)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.cbPieDerecho)
        Me.GroupBox3.Controls.Add(Me.cbPieIzquierdo)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 142)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(266, 94)
        Me.GroupBox3.TabIndex = 64
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Pies de firma"
        '
        'cbPieCentral
        '
        Me.cbPieCentral.FormattingEnabled = True
        Me.cbPieCentral.Location = New System.Drawing.Point(73, 44)
        Me.cbPieCentral.Name = "cbPieCentral"
        Me.cbPieCentral.Size = New System.Drawing.Size(180, 21)
        Me.cbPieCentral.TabIndex = 8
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
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Derecho"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(17, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(52, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Izquierdo"
        '
        'cbPieDerecho
        '
        Me.cbPieDerecho.FormattingEnabled = True
        Me.cbPieDerecho.Location = New System.Drawing.Point(73, 67)
        Me.cbPieDerecho.Name = "cbPieDerecho"
        Me.cbPieDerecho.Size = New System.Drawing.Size(180, 21)
        Me.cbPieDerecho.TabIndex = 1
        '
        'cbPieIzquierdo
        '
        Me.cbPieIzquierdo.FormattingEnabled = True
        Me.cbPieIzquierdo.Location = New System.Drawing.Point(73, 21)
        Me.cbPieIzquierdo.Name = "cbPieIzquierdo"
        Me.cbPieIzquierdo.Size = New System.Drawing.Size(180, 21)
        Me.cbPieIzquierdo.TabIndex = 0
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(355, 443)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(70, 30)
        Me.btCancelar.TabIndex = 65
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cbSubcap)
        Me.GroupBox8.Controls.Add(Me.cbHasta)
        Me.GroupBox8.Controls.Add(Me.cbDesde)
        Me.GroupBox8.Controls.Add(Me.Label27)
        Me.GroupBox8.Controls.Add(Me.rbCapitulos)
        Me.GroupBox8.Controls.Add(Me.Label29)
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
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(108, 84)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(35, 13)
        Me.Label27.TabIndex = 2
        Me.Label27.Text = "Hasta"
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
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(108, 60)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(37, 13)
        Me.Label29.TabIndex = 1
        Me.Label29.Text = "Desde"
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
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label32)
        Me.GroupBox9.Controls.Add(Me.tbNuevoDescuento1)
        Me.GroupBox9.Controls.Add(Me.tbNuevoPorcentaje1)
        Me.GroupBox9.Controls.Add(Me.Label34)
        Me.GroupBox9.Controls.Add(Me.tbND1)
        Me.GroupBox9.Controls.Add(Me.tbNP1)
        Me.GroupBox9.Location = New System.Drawing.Point(284, 356)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(237, 75)
        Me.GroupBox9.TabIndex = 72
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Otros porcentajes o descuentos"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(222, 49)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(13, 13)
        Me.Label32.TabIndex = 50
        Me.Label32.Text = "€"
        '
        'tbNuevoDescuento1
        '
        Me.tbNuevoDescuento1.ForeColor = System.Drawing.Color.DimGray
        Me.tbNuevoDescuento1.Location = New System.Drawing.Point(15, 46)
        Me.tbNuevoDescuento1.Name = "tbNuevoDescuento1"
        Me.tbNuevoDescuento1.Size = New System.Drawing.Size(127, 21)
        Me.tbNuevoDescuento1.TabIndex = 18
        Me.tbNuevoDescuento1.Text = "Nuevo concepto"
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
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(216, 22)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(18, 13)
        Me.Label34.TabIndex = 13
        Me.Label34.Text = "%"
        '
        'tbND1
        '
        Me.tbND1.Location = New System.Drawing.Point(148, 46)
        Me.tbND1.Name = "tbND1"
        Me.tbND1.Size = New System.Drawing.Size(71, 21)
        Me.tbND1.TabIndex = 19
        Me.tbND1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbNP1
        '
        Me.tbNP1.Location = New System.Drawing.Point(173, 19)
        Me.tbNP1.Name = "tbNP1"
        Me.tbNP1.Size = New System.Drawing.Size(42, 21)
        Me.tbNP1.TabIndex = 17
        Me.tbNP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btVolver
        '
        Me.btVolver.BackColor = System.Drawing.Color.Transparent
        Me.btVolver.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btVolver.Image = CType(resources.GetObject("btVolver.Image"), System.Drawing.Image)
        Me.btVolver.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btVolver.Location = New System.Drawing.Point(283, 443)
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
        Me.btConfigurarLogo.Location = New System.Drawing.Point(104, 308)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(24, 20)
        Me.btConfigurarLogo.TabIndex = 86
        Me.btConfigurarLogo.Text = "..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'frmReportRP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(533, 478)
        Me.Controls.Add(Me.btConfigurarLogo)
        Me.Controls.Add(Me.btVolver)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbLogotipo)
        Me.Controls.Add(Me.tbNotaInferior)
        Me.Controls.Add(Me.tbNotaSuperior)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.cbNotaSuperior)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.cbNotaInferior)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportRP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones del RESUMEN DEL PRESUPUESTO COMPARATIVO"
        Me.TopMost = True
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbLogotipo As System.Windows.Forms.CheckBox
    Public WithEvents tbNotaInferior As System.Windows.Forms.TextBox
    Public WithEvents tbNotaSuperior As System.Windows.Forms.TextBox
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents cbNotaInferior As System.Windows.Forms.CheckBox
    Friend WithEvents cbNotaSuperior As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbIH As System.Windows.Forms.TextBox
    Friend WithEvents tbHDEO As System.Windows.Forms.TextBox
    Friend WithEvents tbHDO As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbIC As System.Windows.Forms.TextBox
    Friend WithEvents tbBI As System.Windows.Forms.TextBox
    Friend WithEvents tbGG As System.Windows.Forms.TextBox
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
    Friend WithEvents cbTipoResumen As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents tbBaja As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPieCentral As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cbPieDerecho As System.Windows.Forms.ComboBox
    Friend WithEvents cbPieIzquierdo As System.Windows.Forms.ComboBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents cbSubcap As System.Windows.Forms.CheckBox
    Friend WithEvents cbHasta As System.Windows.Forms.ComboBox
    Friend WithEvents cbDesde As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents rbCapitulos As System.Windows.Forms.RadioButton
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents rbSeleccion As System.Windows.Forms.RadioButton
    Friend WithEvents rbTodos As System.Windows.Forms.RadioButton
    Friend WithEvents cbCab3 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents tbNuevoDescuento1 As System.Windows.Forms.TextBox
    Friend WithEvents tbNuevoPorcentaje1 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents tbND1 As System.Windows.Forms.TextBox
    Friend WithEvents tbNP1 As System.Windows.Forms.TextBox
    Friend WithEvents btVolver As System.Windows.Forms.Button
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button
End Class
