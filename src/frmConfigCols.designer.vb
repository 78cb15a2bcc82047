<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigCols
    Inherits System.Windows.Forms.Form


    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigCols))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpPartidas = New System.Windows.Forms.TabPage()
        Me.PictureBox19 = New System.Windows.Forms.PictureBox()
        Me.PictureBox20 = New System.Windows.Forms.PictureBox()
        Me.PictureBox17 = New System.Windows.Forms.PictureBox()
        Me.PictureBox18 = New System.Windows.Forms.PictureBox()
        Me.tbPIT2 = New System.Windows.Forms.TextBox()
        Me.tbPCT2 = New System.Windows.Forms.TextBox()
        Me.tbPIC2 = New System.Windows.Forms.TextBox()
        Me.tbPCC2 = New System.Windows.Forms.TextBox()
        Me.tbPIR2 = New System.Windows.Forms.TextBox()
        Me.tbPCR2 = New System.Windows.Forms.TextBox()
        Me.tbPR2 = New System.Windows.Forms.TextBox()
        Me.tbPP2 = New System.Windows.Forms.TextBox()
        Me.tbPD2 = New System.Windows.Forms.TextBox()
        Me.tbPU2 = New System.Windows.Forms.TextBox()
        Me.tbPC2 = New System.Windows.Forms.TextBox()
        Me.tbPIT = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tbPCT = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.tbPIC = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbPCC = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbPIR = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbPCR = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbPR = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbPP = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbPD = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbPU = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbPC = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tpMediciones = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.tbML2 = New System.Windows.Forms.TextBox()
        Me.tbMU2 = New System.Windows.Forms.TextBox()
        Me.tbMC2 = New System.Windows.Forms.TextBox()
        Me.tbMT2 = New System.Windows.Forms.TextBox()
        Me.tbMR2 = New System.Windows.Forms.TextBox()
        Me.tbMA2 = New System.Windows.Forms.TextBox()
        Me.tbMT = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.tbMR = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.tbMA = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.tbML = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tbMU = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.tbMC = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.tpCertificaciones = New System.Windows.Forms.TabPage()
        Me.tbCT2 = New System.Windows.Forms.TextBox()
        Me.tbCR2 = New System.Windows.Forms.TextBox()
        Me.tbCA2 = New System.Windows.Forms.TextBox()
        Me.tbCL2 = New System.Windows.Forms.TextBox()
        Me.tbCU2 = New System.Windows.Forms.TextBox()
        Me.tbCC2 = New System.Windows.Forms.TextBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.tbCT = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.tbCR = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.tbCA = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.tbCL = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.tbCU = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.tbCC = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.tpDescomposicion = New System.Windows.Forms.TabPage()
        Me.PictureBox23 = New System.Windows.Forms.PictureBox()
        Me.PictureBox24 = New System.Windows.Forms.PictureBox()
        Me.PictureBox21 = New System.Windows.Forms.PictureBox()
        Me.PictureBox22 = New System.Windows.Forms.PictureBox()
        Me.tbDI2 = New System.Windows.Forms.TextBox()
        Me.tbDP2 = New System.Windows.Forms.TextBox()
        Me.tbDM2 = New System.Windows.Forms.TextBox()
        Me.tbDD2 = New System.Windows.Forms.TextBox()
        Me.tbDU2 = New System.Windows.Forms.TextBox()
        Me.tbDC2 = New System.Windows.Forms.TextBox()
        Me.tbDI = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.tbDP = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.tbDM = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.tbDD = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.tbDU = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.tbDC = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.btRestaurar = New System.Windows.Forms.Button()
        Me.btAceptar = New System.Windows.Forms.Button()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        Me.PictureBox14 = New System.Windows.Forms.PictureBox()
        Me.PictureBox15 = New System.Windows.Forms.PictureBox()
        Me.PictureBox16 = New System.Windows.Forms.PictureBox()
        Me.TextBox16 = New System.Windows.Forms.TextBox()
        Me.TextBox17 = New System.Windows.Forms.TextBox()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TextBox20 = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.TextBox24 = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.tpPartidas.SuspendLayout()
        CType(Me.PictureBox19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox18, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpMediciones.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpCertificaciones.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDescomposicion.SuspendLayout()
        CType(Me.PictureBox23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpPartidas)
        Me.TabControl1.Controls.Add(Me.tpMediciones)
        Me.TabControl1.Controls.Add(Me.tpCertificaciones)
        Me.TabControl1.Controls.Add(Me.tpDescomposicion)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(389, 208)
        Me.TabControl1.TabIndex = 0
        '
        'tpPartidas
        '
        Me.tpPartidas.Controls.Add(Me.PictureBox19)
        Me.tpPartidas.Controls.Add(Me.PictureBox20)
        Me.tpPartidas.Controls.Add(Me.PictureBox17)
        Me.tpPartidas.Controls.Add(Me.PictureBox18)
        Me.tpPartidas.Controls.Add(Me.tbPIT2)
        Me.tpPartidas.Controls.Add(Me.tbPCT2)
        Me.tpPartidas.Controls.Add(Me.tbPIC2)
        Me.tpPartidas.Controls.Add(Me.tbPCC2)
        Me.tpPartidas.Controls.Add(Me.tbPIR2)
        Me.tpPartidas.Controls.Add(Me.tbPCR2)
        Me.tpPartidas.Controls.Add(Me.tbPR2)
        Me.tpPartidas.Controls.Add(Me.tbPP2)
        Me.tpPartidas.Controls.Add(Me.tbPD2)
        Me.tpPartidas.Controls.Add(Me.tbPU2)
        Me.tpPartidas.Controls.Add(Me.tbPC2)
        Me.tpPartidas.Controls.Add(Me.tbPIT)
        Me.tpPartidas.Controls.Add(Me.Label12)
        Me.tpPartidas.Controls.Add(Me.tbPCT)
        Me.tpPartidas.Controls.Add(Me.Label11)
        Me.tpPartidas.Controls.Add(Me.tbPIC)
        Me.tpPartidas.Controls.Add(Me.Label10)
        Me.tpPartidas.Controls.Add(Me.tbPCC)
        Me.tpPartidas.Controls.Add(Me.Label9)
        Me.tpPartidas.Controls.Add(Me.tbPIR)
        Me.tpPartidas.Controls.Add(Me.Label8)
        Me.tpPartidas.Controls.Add(Me.tbPCR)
        Me.tpPartidas.Controls.Add(Me.Label7)
        Me.tpPartidas.Controls.Add(Me.tbPR)
        Me.tpPartidas.Controls.Add(Me.Label6)
        Me.tpPartidas.Controls.Add(Me.tbPP)
        Me.tpPartidas.Controls.Add(Me.Label5)
        Me.tpPartidas.Controls.Add(Me.tbPD)
        Me.tpPartidas.Controls.Add(Me.Label4)
        Me.tpPartidas.Controls.Add(Me.tbPU)
        Me.tpPartidas.Controls.Add(Me.Label3)
        Me.tpPartidas.Controls.Add(Me.tbPC)
        Me.tpPartidas.Controls.Add(Me.Label2)
        Me.tpPartidas.Controls.Add(Me.Label1)
        Me.tpPartidas.Location = New System.Drawing.Point(4, 22)
        Me.tpPartidas.Name = "tpPartidas"
        Me.tpPartidas.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPartidas.Size = New System.Drawing.Size(381, 182)
        Me.tpPartidas.TabIndex = 0
        Me.tpPartidas.Text = "Partidas"
        Me.tpPartidas.UseVisualStyleBackColor = True
        '
        'PictureBox19
        '
        Me.PictureBox19.Image = CType(resources.GetObject("PictureBox19.Image"), System.Drawing.Image)
        Me.PictureBox19.Location = New System.Drawing.Point(334, -2)
        Me.PictureBox19.Name = "PictureBox19"
        Me.PictureBox19.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox19.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox19.TabIndex = 37
        Me.PictureBox19.TabStop = False
        '
        'PictureBox20
        '
        Me.PictureBox20.Image = CType(resources.GetObject("PictureBox20.Image"), System.Drawing.Image)
        Me.PictureBox20.Location = New System.Drawing.Point(299, -2)
        Me.PictureBox20.Name = "PictureBox20"
        Me.PictureBox20.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox20.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox20.TabIndex = 36
        Me.PictureBox20.TabStop = False
        '
        'PictureBox17
        '
        Me.PictureBox17.Image = CType(resources.GetObject("PictureBox17.Image"), System.Drawing.Image)
        Me.PictureBox17.Location = New System.Drawing.Point(143, 22)
        Me.PictureBox17.Name = "PictureBox17"
        Me.PictureBox17.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox17.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox17.TabIndex = 35
        Me.PictureBox17.TabStop = False
        '
        'PictureBox18
        '
        Me.PictureBox18.Image = CType(resources.GetObject("PictureBox18.Image"), System.Drawing.Image)
        Me.PictureBox18.Location = New System.Drawing.Point(106, 22)
        Me.PictureBox18.Name = "PictureBox18"
        Me.PictureBox18.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox18.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox18.TabIndex = 34
        Me.PictureBox18.TabStop = False
        '
        'tbPIT2
        '
        Me.tbPIT2.Location = New System.Drawing.Point(332, 157)
        Me.tbPIT2.Name = "tbPIT2"
        Me.tbPIT2.Size = New System.Drawing.Size(29, 21)
        Me.tbPIT2.TabIndex = 33
        Me.tbPIT2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPCT2
        '
        Me.tbPCT2.Location = New System.Drawing.Point(332, 130)
        Me.tbPCT2.Name = "tbPCT2"
        Me.tbPCT2.Size = New System.Drawing.Size(29, 21)
        Me.tbPCT2.TabIndex = 32
        Me.tbPCT2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPIC2
        '
        Me.tbPIC2.Location = New System.Drawing.Point(332, 103)
        Me.tbPIC2.Name = "tbPIC2"
        Me.tbPIC2.Size = New System.Drawing.Size(29, 21)
        Me.tbPIC2.TabIndex = 31
        Me.tbPIC2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPCC2
        '
        Me.tbPCC2.Location = New System.Drawing.Point(332, 76)
        Me.tbPCC2.Name = "tbPCC2"
        Me.tbPCC2.Size = New System.Drawing.Size(29, 21)
        Me.tbPCC2.TabIndex = 30
        Me.tbPCC2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPIR2
        '
        Me.tbPIR2.Location = New System.Drawing.Point(332, 49)
        Me.tbPIR2.Name = "tbPIR2"
        Me.tbPIR2.Size = New System.Drawing.Size(29, 21)
        Me.tbPIR2.TabIndex = 29
        Me.tbPIR2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPCR2
        '
        Me.tbPCR2.Location = New System.Drawing.Point(332, 22)
        Me.tbPCR2.Name = "tbPCR2"
        Me.tbPCR2.Size = New System.Drawing.Size(29, 21)
        Me.tbPCR2.TabIndex = 28
        Me.tbPCR2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPR2
        '
        Me.tbPR2.Location = New System.Drawing.Point(141, 157)
        Me.tbPR2.Name = "tbPR2"
        Me.tbPR2.Size = New System.Drawing.Size(29, 21)
        Me.tbPR2.TabIndex = 27
        Me.tbPR2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPP2
        '
        Me.tbPP2.Location = New System.Drawing.Point(141, 130)
        Me.tbPP2.Name = "tbPP2"
        Me.tbPP2.Size = New System.Drawing.Size(29, 21)
        Me.tbPP2.TabIndex = 26
        Me.tbPP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPD2
        '
        Me.tbPD2.Location = New System.Drawing.Point(141, 103)
        Me.tbPD2.Name = "tbPD2"
        Me.tbPD2.Size = New System.Drawing.Size(29, 21)
        Me.tbPD2.TabIndex = 25
        Me.tbPD2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPU2
        '
        Me.tbPU2.Location = New System.Drawing.Point(141, 76)
        Me.tbPU2.Name = "tbPU2"
        Me.tbPU2.Size = New System.Drawing.Size(29, 21)
        Me.tbPU2.TabIndex = 24
        Me.tbPU2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPC2
        '
        Me.tbPC2.Location = New System.Drawing.Point(141, 49)
        Me.tbPC2.Name = "tbPC2"
        Me.tbPC2.Size = New System.Drawing.Size(29, 21)
        Me.tbPC2.TabIndex = 23
        Me.tbPC2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbPIT
        '
        Me.tbPIT.Location = New System.Drawing.Point(297, 157)
        Me.tbPIT.Name = "tbPIT"
        Me.tbPIT.Size = New System.Drawing.Size(29, 21)
        Me.tbPIT.TabIndex = 22
        Me.tbPIT.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(188, 160)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(66, 13)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "Importe tipo"
        '
        'tbPCT
        '
        Me.tbPCT.Location = New System.Drawing.Point(297, 130)
        Me.tbPCT.Name = "tbPCT"
        Me.tbPCT.Size = New System.Drawing.Size(29, 21)
        Me.tbPCT.TabIndex = 20
        Me.tbPCT.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(188, 133)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(71, 13)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "Cantidad tipo"
        '
        'tbPIC
        '
        Me.tbPIC.Location = New System.Drawing.Point(297, 103)
        Me.tbPIC.Name = "tbPIC"
        Me.tbPIC.Size = New System.Drawing.Size(29, 21)
        Me.tbPIC.TabIndex = 18
        Me.tbPIC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(188, 106)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(98, 13)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Importe certificado"
        '
        'tbPCC
        '
        Me.tbPCC.Location = New System.Drawing.Point(297, 76)
        Me.tbPCC.Name = "tbPCC"
        Me.tbPCC.Size = New System.Drawing.Size(29, 21)
        Me.tbPCC.TabIndex = 16
        Me.tbPCC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(188, 79)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(103, 13)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Cantidad certificada"
        '
        'tbPIR
        '
        Me.tbPIR.Location = New System.Drawing.Point(297, 49)
        Me.tbPIR.Name = "tbPIR"
        Me.tbPIR.Size = New System.Drawing.Size(29, 21)
        Me.tbPIR.TabIndex = 14
        Me.tbPIR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(188, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Importe real"
        '
        'tbPCR
        '
        Me.tbPCR.Location = New System.Drawing.Point(297, 22)
        Me.tbPCR.Name = "tbPCR"
        Me.tbPCR.Size = New System.Drawing.Size(29, 21)
        Me.tbPCR.TabIndex = 12
        Me.tbPCR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(188, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Cantidad real"
        '
        'tbPR
        '
        Me.tbPR.Location = New System.Drawing.Point(106, 157)
        Me.tbPR.Name = "tbPR"
        Me.tbPR.Size = New System.Drawing.Size(29, 21)
        Me.tbPR.TabIndex = 10
        Me.tbPR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(36, 160)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Porcentaje"
        '
        'tbPP
        '
        Me.tbPP.Location = New System.Drawing.Point(106, 130)
        Me.tbPP.Name = "tbPP"
        Me.tbPP.Size = New System.Drawing.Size(29, 21)
        Me.tbPP.TabIndex = 8
        Me.tbPP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(36, 133)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Precio"
        '
        'tbPD
        '
        Me.tbPD.Location = New System.Drawing.Point(106, 103)
        Me.tbPD.Name = "tbPD"
        Me.tbPD.Size = New System.Drawing.Size(29, 21)
        Me.tbPD.TabIndex = 6
        Me.tbPD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(36, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Descripción"
        '
        'tbPU
        '
        Me.tbPU.Location = New System.Drawing.Point(106, 76)
        Me.tbPU.Name = "tbPU"
        Me.tbPU.Size = New System.Drawing.Size(29, 21)
        Me.tbPU.TabIndex = 4
        Me.tbPU.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Unidades"
        '
        'tbPC
        '
        Me.tbPC.Location = New System.Drawing.Point(106, 49)
        Me.tbPC.Name = "tbPC"
        Me.tbPC.Size = New System.Drawing.Size(29, 21)
        Me.tbPC.TabIndex = 2
        Me.tbPC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(36, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Código"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ancho de columnas:"
        '
        'tpMediciones
        '
        Me.tpMediciones.Controls.Add(Me.PictureBox1)
        Me.tpMediciones.Controls.Add(Me.PictureBox2)
        Me.tpMediciones.Controls.Add(Me.PictureBox3)
        Me.tpMediciones.Controls.Add(Me.PictureBox4)
        Me.tpMediciones.Controls.Add(Me.tbML2)
        Me.tpMediciones.Controls.Add(Me.tbMU2)
        Me.tpMediciones.Controls.Add(Me.tbMC2)
        Me.tpMediciones.Controls.Add(Me.tbMT2)
        Me.tpMediciones.Controls.Add(Me.tbMR2)
        Me.tpMediciones.Controls.Add(Me.tbMA2)
        Me.tpMediciones.Controls.Add(Me.tbMT)
        Me.tpMediciones.Controls.Add(Me.Label18)
        Me.tpMediciones.Controls.Add(Me.tbMR)
        Me.tpMediciones.Controls.Add(Me.Label19)
        Me.tpMediciones.Controls.Add(Me.tbMA)
        Me.tpMediciones.Controls.Add(Me.Label20)
        Me.tpMediciones.Controls.Add(Me.tbML)
        Me.tpMediciones.Controls.Add(Me.Label14)
        Me.tpMediciones.Controls.Add(Me.tbMU)
        Me.tpMediciones.Controls.Add(Me.Label15)
        Me.tpMediciones.Controls.Add(Me.tbMC)
        Me.tpMediciones.Controls.Add(Me.Label16)
        Me.tpMediciones.Controls.Add(Me.Label17)
        Me.tpMediciones.Location = New System.Drawing.Point(4, 22)
        Me.tpMediciones.Name = "tpMediciones"
        Me.tpMediciones.Padding = New System.Windows.Forms.Padding(3)
        Me.tpMediciones.Size = New System.Drawing.Size(381, 182)
        Me.tpMediciones.TabIndex = 1
        Me.tpMediciones.Text = "Mediciones"
        Me.tpMediciones.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(332, 35)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 35
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(288, 35)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 34
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(179, 35)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 33
        Me.PictureBox3.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(135, 35)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 32
        Me.PictureBox4.TabStop = False
        '
        'tbML2
        '
        Me.tbML2.Location = New System.Drawing.Point(177, 118)
        Me.tbML2.Name = "tbML2"
        Me.tbML2.Size = New System.Drawing.Size(29, 21)
        Me.tbML2.TabIndex = 31
        Me.tbML2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbMU2
        '
        Me.tbMU2.Location = New System.Drawing.Point(177, 91)
        Me.tbMU2.Name = "tbMU2"
        Me.tbMU2.Size = New System.Drawing.Size(29, 21)
        Me.tbMU2.TabIndex = 30
        Me.tbMU2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbMC2
        '
        Me.tbMC2.Location = New System.Drawing.Point(177, 64)
        Me.tbMC2.Name = "tbMC2"
        Me.tbMC2.Size = New System.Drawing.Size(29, 21)
        Me.tbMC2.TabIndex = 29
        Me.tbMC2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbMT2
        '
        Me.tbMT2.Location = New System.Drawing.Point(332, 118)
        Me.tbMT2.Name = "tbMT2"
        Me.tbMT2.Size = New System.Drawing.Size(29, 21)
        Me.tbMT2.TabIndex = 28
        Me.tbMT2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbMR2
        '
        Me.tbMR2.Location = New System.Drawing.Point(332, 91)
        Me.tbMR2.Name = "tbMR2"
        Me.tbMR2.Size = New System.Drawing.Size(29, 21)
        Me.tbMR2.TabIndex = 27
        Me.tbMR2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbMA2
        '
        Me.tbMA2.Location = New System.Drawing.Point(332, 64)
        Me.tbMA2.Name = "tbMA2"
        Me.tbMA2.Size = New System.Drawing.Size(29, 21)
        Me.tbMA2.TabIndex = 26
        Me.tbMA2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbMT
        '
        Me.tbMT.Location = New System.Drawing.Point(288, 118)
        Me.tbMT.Name = "tbMT"
        Me.tbMT.Size = New System.Drawing.Size(29, 21)
        Me.tbMT.TabIndex = 23
        Me.tbMT.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(218, 121)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(56, 13)
        Me.Label18.TabIndex = 22
        Me.Label18.Text = "Total línea"
        '
        'tbMR
        '
        Me.tbMR.Location = New System.Drawing.Point(288, 91)
        Me.tbMR.Name = "tbMR"
        Me.tbMR.Size = New System.Drawing.Size(29, 21)
        Me.tbMR.TabIndex = 21
        Me.tbMR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(218, 94)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(36, 13)
        Me.Label19.TabIndex = 20
        Me.Label19.Text = "Altura"
        '
        'tbMA
        '
        Me.tbMA.Location = New System.Drawing.Point(288, 64)
        Me.tbMA.Name = "tbMA"
        Me.tbMA.Size = New System.Drawing.Size(29, 21)
        Me.tbMA.TabIndex = 19
        Me.tbMA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(218, 67)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(47, 13)
        Me.Label20.TabIndex = 18
        Me.Label20.Text = "Anchura"
        '
        'tbML
        '
        Me.tbML.Location = New System.Drawing.Point(133, 118)
        Me.tbML.Name = "tbML"
        Me.tbML.Size = New System.Drawing.Size(29, 21)
        Me.tbML.TabIndex = 15
        Me.tbML.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(63, 121)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(48, 13)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "Longitud"
        '
        'tbMU
        '
        Me.tbMU.Location = New System.Drawing.Point(133, 91)
        Me.tbMU.Name = "tbMU"
        Me.tbMU.Size = New System.Drawing.Size(29, 21)
        Me.tbMU.TabIndex = 13
        Me.tbMU.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(63, 94)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(51, 13)
        Me.Label15.TabIndex = 12
        Me.Label15.Text = "Unidades"
        '
        'tbMC
        '
        Me.tbMC.Location = New System.Drawing.Point(133, 64)
        Me.tbMC.Name = "tbMC"
        Me.tbMC.Size = New System.Drawing.Size(29, 21)
        Me.tbMC.TabIndex = 11
        Me.tbMC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(63, 67)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(62, 13)
        Me.Label16.TabIndex = 10
        Me.Label16.Text = "Comentario"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(22, 15)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(103, 13)
        Me.Label17.TabIndex = 9
        Me.Label17.Text = "Ancho de columnas:"
        '
        'tpCertificaciones
        '
        Me.tpCertificaciones.Controls.Add(Me.tbCT2)
        Me.tpCertificaciones.Controls.Add(Me.tbCR2)
        Me.tpCertificaciones.Controls.Add(Me.tbCA2)
        Me.tpCertificaciones.Controls.Add(Me.tbCL2)
        Me.tpCertificaciones.Controls.Add(Me.tbCU2)
        Me.tpCertificaciones.Controls.Add(Me.tbCC2)
        Me.tpCertificaciones.Controls.Add(Me.PictureBox5)
        Me.tpCertificaciones.Controls.Add(Me.PictureBox6)
        Me.tpCertificaciones.Controls.Add(Me.PictureBox7)
        Me.tpCertificaciones.Controls.Add(Me.PictureBox8)
        Me.tpCertificaciones.Controls.Add(Me.tbCT)
        Me.tpCertificaciones.Controls.Add(Me.Label13)
        Me.tpCertificaciones.Controls.Add(Me.tbCR)
        Me.tpCertificaciones.Controls.Add(Me.Label21)
        Me.tpCertificaciones.Controls.Add(Me.tbCA)
        Me.tpCertificaciones.Controls.Add(Me.Label22)
        Me.tpCertificaciones.Controls.Add(Me.tbCL)
        Me.tpCertificaciones.Controls.Add(Me.Label23)
        Me.tpCertificaciones.Controls.Add(Me.tbCU)
        Me.tpCertificaciones.Controls.Add(Me.Label24)
        Me.tpCertificaciones.Controls.Add(Me.tbCC)
        Me.tpCertificaciones.Controls.Add(Me.Label25)
        Me.tpCertificaciones.Controls.Add(Me.Label26)
        Me.tpCertificaciones.Location = New System.Drawing.Point(4, 22)
        Me.tpCertificaciones.Name = "tpCertificaciones"
        Me.tpCertificaciones.Size = New System.Drawing.Size(381, 182)
        Me.tpCertificaciones.TabIndex = 3
        Me.tpCertificaciones.Text = "Certificaciones"
        Me.tpCertificaciones.UseVisualStyleBackColor = True
        '
        'tbCT2
        '
        Me.tbCT2.Location = New System.Drawing.Point(332, 118)
        Me.tbCT2.Name = "tbCT2"
        Me.tbCT2.Size = New System.Drawing.Size(29, 21)
        Me.tbCT2.TabIndex = 46
        Me.tbCT2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbCR2
        '
        Me.tbCR2.Location = New System.Drawing.Point(332, 91)
        Me.tbCR2.Name = "tbCR2"
        Me.tbCR2.Size = New System.Drawing.Size(29, 21)
        Me.tbCR2.TabIndex = 45
        Me.tbCR2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbCA2
        '
        Me.tbCA2.Location = New System.Drawing.Point(332, 64)
        Me.tbCA2.Name = "tbCA2"
        Me.tbCA2.Size = New System.Drawing.Size(29, 21)
        Me.tbCA2.TabIndex = 44
        Me.tbCA2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbCL2
        '
        Me.tbCL2.Location = New System.Drawing.Point(177, 118)
        Me.tbCL2.Name = "tbCL2"
        Me.tbCL2.Size = New System.Drawing.Size(29, 21)
        Me.tbCL2.TabIndex = 43
        Me.tbCL2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbCU2
        '
        Me.tbCU2.Location = New System.Drawing.Point(177, 91)
        Me.tbCU2.Name = "tbCU2"
        Me.tbCU2.Size = New System.Drawing.Size(29, 21)
        Me.tbCU2.TabIndex = 42
        Me.tbCU2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbCC2
        '
        Me.tbCC2.Location = New System.Drawing.Point(177, 64)
        Me.tbCC2.Name = "tbCC2"
        Me.tbCC2.Size = New System.Drawing.Size(29, 21)
        Me.tbCC2.TabIndex = 41
        Me.tbCC2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(332, 35)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox5.TabIndex = 40
        Me.PictureBox5.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(288, 35)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox6.TabIndex = 39
        Me.PictureBox6.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = CType(resources.GetObject("PictureBox7.Image"), System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(179, 35)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox7.TabIndex = 38
        Me.PictureBox7.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Image = CType(resources.GetObject("PictureBox8.Image"), System.Drawing.Image)
        Me.PictureBox8.Location = New System.Drawing.Point(135, 35)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox8.TabIndex = 37
        Me.PictureBox8.TabStop = False
        '
        'tbCT
        '
        Me.tbCT.Location = New System.Drawing.Point(288, 118)
        Me.tbCT.Name = "tbCT"
        Me.tbCT.Size = New System.Drawing.Size(29, 21)
        Me.tbCT.TabIndex = 36
        Me.tbCT.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(218, 121)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 13)
        Me.Label13.TabIndex = 35
        Me.Label13.Text = "Total línea"
        '
        'tbCR
        '
        Me.tbCR.Location = New System.Drawing.Point(288, 91)
        Me.tbCR.Name = "tbCR"
        Me.tbCR.Size = New System.Drawing.Size(29, 21)
        Me.tbCR.TabIndex = 34
        Me.tbCR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(218, 94)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(36, 13)
        Me.Label21.TabIndex = 33
        Me.Label21.Text = "Altura"
        '
        'tbCA
        '
        Me.tbCA.Location = New System.Drawing.Point(288, 64)
        Me.tbCA.Name = "tbCA"
        Me.tbCA.Size = New System.Drawing.Size(29, 21)
        Me.tbCA.TabIndex = 32
        Me.tbCA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(218, 67)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(47, 13)
        Me.Label22.TabIndex = 31
        Me.Label22.Text = "Anchura"
        '
        'tbCL
        '
        Me.tbCL.Location = New System.Drawing.Point(133, 118)
        Me.tbCL.Name = "tbCL"
        Me.tbCL.Size = New System.Drawing.Size(29, 21)
        Me.tbCL.TabIndex = 30
        Me.tbCL.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(63, 121)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(48, 13)
        Me.Label23.TabIndex = 29
        Me.Label23.Text = "Longitud"
        '
        'tbCU
        '
        Me.tbCU.Location = New System.Drawing.Point(133, 91)
        Me.tbCU.Name = "tbCU"
        Me.tbCU.Size = New System.Drawing.Size(29, 21)
        Me.tbCU.TabIndex = 28
        Me.tbCU.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(63, 94)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(51, 13)
        Me.Label24.TabIndex = 27
        Me.Label24.Text = "Unidades"
        '
        'tbCC
        '
        Me.tbCC.Location = New System.Drawing.Point(133, 64)
        Me.tbCC.Name = "tbCC"
        Me.tbCC.Size = New System.Drawing.Size(29, 21)
        Me.tbCC.TabIndex = 26
        Me.tbCC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(63, 67)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(62, 13)
        Me.Label25.TabIndex = 25
        Me.Label25.Text = "Comentario"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(22, 15)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(103, 13)
        Me.Label26.TabIndex = 24
        Me.Label26.Text = "Ancho de columnas:"
        '
        'tpDescomposicion
        '
        Me.tpDescomposicion.Controls.Add(Me.PictureBox23)
        Me.tpDescomposicion.Controls.Add(Me.PictureBox24)
        Me.tpDescomposicion.Controls.Add(Me.PictureBox21)
        Me.tpDescomposicion.Controls.Add(Me.PictureBox22)
        Me.tpDescomposicion.Controls.Add(Me.tbDI2)
        Me.tpDescomposicion.Controls.Add(Me.tbDP2)
        Me.tpDescomposicion.Controls.Add(Me.tbDM2)
        Me.tpDescomposicion.Controls.Add(Me.tbDD2)
        Me.tpDescomposicion.Controls.Add(Me.tbDU2)
        Me.tpDescomposicion.Controls.Add(Me.tbDC2)
        Me.tpDescomposicion.Controls.Add(Me.tbDI)
        Me.tpDescomposicion.Controls.Add(Me.Label27)
        Me.tpDescomposicion.Controls.Add(Me.tbDP)
        Me.tpDescomposicion.Controls.Add(Me.Label28)
        Me.tpDescomposicion.Controls.Add(Me.tbDM)
        Me.tpDescomposicion.Controls.Add(Me.Label29)
        Me.tpDescomposicion.Controls.Add(Me.tbDD)
        Me.tpDescomposicion.Controls.Add(Me.Label30)
        Me.tpDescomposicion.Controls.Add(Me.tbDU)
        Me.tpDescomposicion.Controls.Add(Me.Label31)
        Me.tpDescomposicion.Controls.Add(Me.tbDC)
        Me.tpDescomposicion.Controls.Add(Me.Label32)
        Me.tpDescomposicion.Controls.Add(Me.Label33)
        Me.tpDescomposicion.Location = New System.Drawing.Point(4, 22)
        Me.tpDescomposicion.Name = "tpDescomposicion"
        Me.tpDescomposicion.Size = New System.Drawing.Size(381, 182)
        Me.tpDescomposicion.TabIndex = 2
        Me.tpDescomposicion.Text = "Descomposición"
        Me.tpDescomposicion.UseVisualStyleBackColor = True
        '
        'PictureBox23
        '
        Me.PictureBox23.Image = CType(resources.GetObject("PictureBox23.Image"), System.Drawing.Image)
        Me.PictureBox23.Location = New System.Drawing.Point(329, 37)
        Me.PictureBox23.Name = "PictureBox23"
        Me.PictureBox23.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox23.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox23.TabIndex = 59
        Me.PictureBox23.TabStop = False
        '
        'PictureBox24
        '
        Me.PictureBox24.Image = CType(resources.GetObject("PictureBox24.Image"), System.Drawing.Image)
        Me.PictureBox24.Location = New System.Drawing.Point(296, 37)
        Me.PictureBox24.Name = "PictureBox24"
        Me.PictureBox24.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox24.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox24.TabIndex = 58
        Me.PictureBox24.TabStop = False
        '
        'PictureBox21
        '
        Me.PictureBox21.Image = CType(resources.GetObject("PictureBox21.Image"), System.Drawing.Image)
        Me.PictureBox21.Location = New System.Drawing.Point(170, 37)
        Me.PictureBox21.Name = "PictureBox21"
        Me.PictureBox21.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox21.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox21.TabIndex = 57
        Me.PictureBox21.TabStop = False
        '
        'PictureBox22
        '
        Me.PictureBox22.Image = CType(resources.GetObject("PictureBox22.Image"), System.Drawing.Image)
        Me.PictureBox22.Location = New System.Drawing.Point(136, 37)
        Me.PictureBox22.Name = "PictureBox22"
        Me.PictureBox22.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox22.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox22.TabIndex = 56
        Me.PictureBox22.TabStop = False
        '
        'tbDI2
        '
        Me.tbDI2.Location = New System.Drawing.Point(329, 120)
        Me.tbDI2.Name = "tbDI2"
        Me.tbDI2.Size = New System.Drawing.Size(29, 21)
        Me.tbDI2.TabIndex = 55
        Me.tbDI2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDP2
        '
        Me.tbDP2.Location = New System.Drawing.Point(329, 93)
        Me.tbDP2.Name = "tbDP2"
        Me.tbDP2.Size = New System.Drawing.Size(29, 21)
        Me.tbDP2.TabIndex = 54
        Me.tbDP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDM2
        '
        Me.tbDM2.Location = New System.Drawing.Point(329, 66)
        Me.tbDM2.Name = "tbDM2"
        Me.tbDM2.Size = New System.Drawing.Size(29, 21)
        Me.tbDM2.TabIndex = 53
        Me.tbDM2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDD2
        '
        Me.tbDD2.Location = New System.Drawing.Point(170, 120)
        Me.tbDD2.Name = "tbDD2"
        Me.tbDD2.Size = New System.Drawing.Size(29, 21)
        Me.tbDD2.TabIndex = 52
        Me.tbDD2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDU2
        '
        Me.tbDU2.Location = New System.Drawing.Point(170, 93)
        Me.tbDU2.Name = "tbDU2"
        Me.tbDU2.Size = New System.Drawing.Size(29, 21)
        Me.tbDU2.TabIndex = 51
        Me.tbDU2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDC2
        '
        Me.tbDC2.Location = New System.Drawing.Point(170, 66)
        Me.tbDC2.Name = "tbDC2"
        Me.tbDC2.Size = New System.Drawing.Size(29, 21)
        Me.tbDC2.TabIndex = 50
        Me.tbDC2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDI
        '
        Me.tbDI.Location = New System.Drawing.Point(294, 120)
        Me.tbDI.Name = "tbDI"
        Me.tbDI.Size = New System.Drawing.Size(29, 21)
        Me.tbDI.TabIndex = 49
        Me.tbDI.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(224, 123)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(45, 13)
        Me.Label27.TabIndex = 48
        Me.Label27.Text = "Importe"
        '
        'tbDP
        '
        Me.tbDP.Location = New System.Drawing.Point(294, 93)
        Me.tbDP.Name = "tbDP"
        Me.tbDP.Size = New System.Drawing.Size(29, 21)
        Me.tbDP.TabIndex = 47
        Me.tbDP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(224, 96)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(36, 13)
        Me.Label28.TabIndex = 46
        Me.Label28.Text = "Precio"
        '
        'tbDM
        '
        Me.tbDM.Location = New System.Drawing.Point(294, 66)
        Me.tbDM.Name = "tbDM"
        Me.tbDM.Size = New System.Drawing.Size(29, 21)
        Me.tbDM.TabIndex = 45
        Me.tbDM.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(224, 69)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(50, 13)
        Me.Label29.TabIndex = 44
        Me.Label29.Text = "Cantidad"
        '
        'tbDD
        '
        Me.tbDD.Location = New System.Drawing.Point(135, 120)
        Me.tbDD.Name = "tbDD"
        Me.tbDD.Size = New System.Drawing.Size(29, 21)
        Me.tbDD.TabIndex = 43
        Me.tbDD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(65, 123)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(61, 13)
        Me.Label30.TabIndex = 42
        Me.Label30.Text = "Descripción"
        '
        'tbDU
        '
        Me.tbDU.Location = New System.Drawing.Point(135, 93)
        Me.tbDU.Name = "tbDU"
        Me.tbDU.Size = New System.Drawing.Size(29, 21)
        Me.tbDU.TabIndex = 41
        Me.tbDU.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(65, 96)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(51, 13)
        Me.Label31.TabIndex = 40
        Me.Label31.Text = "Unidades"
        '
        'tbDC
        '
        Me.tbDC.Location = New System.Drawing.Point(135, 66)
        Me.tbDC.Name = "tbDC"
        Me.tbDC.Size = New System.Drawing.Size(29, 21)
        Me.tbDC.TabIndex = 39
        Me.tbDC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(65, 69)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(40, 13)
        Me.Label32.TabIndex = 38
        Me.Label32.Text = "Código"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(22, 15)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(103, 13)
        Me.Label33.TabIndex = 37
        Me.Label33.Text = "Ancho de columnas:"
        '
        'btRestaurar
        '
        Me.btRestaurar.Location = New System.Drawing.Point(234, 226)
        Me.btRestaurar.Name = "btRestaurar"
        Me.btRestaurar.Size = New System.Drawing.Size(163, 26)
        Me.btRestaurar.TabIndex = 24
        Me.btRestaurar.Text = "Restaurar valores por defecto"
        Me.btRestaurar.UseVisualStyleBackColor = True
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(40, 226)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(63, 26)
        Me.btAceptar.TabIndex = 25
        Me.btAceptar.Text = "Aceptar"
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(122, 226)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(63, 26)
        Me.btCancelar.TabIndex = 26
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(177, 118)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(29, 20)
        Me.TextBox1.TabIndex = 31
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(332, 118)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(29, 20)
        Me.TextBox2.TabIndex = 28
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(332, 91)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(29, 20)
        Me.TextBox3.TabIndex = 27
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = CType(resources.GetObject("PictureBox9.Image"), System.Drawing.Image)
        Me.PictureBox9.Location = New System.Drawing.Point(332, 35)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox9.TabIndex = 35
        Me.PictureBox9.TabStop = False
        '
        'PictureBox10
        '
        Me.PictureBox10.Image = CType(resources.GetObject("PictureBox10.Image"), System.Drawing.Image)
        Me.PictureBox10.Location = New System.Drawing.Point(288, 35)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox10.TabIndex = 34
        Me.PictureBox10.TabStop = False
        '
        'PictureBox11
        '
        Me.PictureBox11.Image = CType(resources.GetObject("PictureBox11.Image"), System.Drawing.Image)
        Me.PictureBox11.Location = New System.Drawing.Point(179, 35)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox11.TabIndex = 33
        Me.PictureBox11.TabStop = False
        '
        'PictureBox12
        '
        Me.PictureBox12.Image = CType(resources.GetObject("PictureBox12.Image"), System.Drawing.Image)
        Me.PictureBox12.Location = New System.Drawing.Point(135, 35)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox12.TabIndex = 32
        Me.PictureBox12.TabStop = False
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(177, 91)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(29, 20)
        Me.TextBox4.TabIndex = 30
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(177, 64)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(29, 20)
        Me.TextBox5.TabIndex = 29
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(332, 64)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(29, 20)
        Me.TextBox6.TabIndex = 26
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(288, 118)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(29, 20)
        Me.TextBox7.TabIndex = 23
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(218, 121)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(58, 13)
        Me.Label34.TabIndex = 22
        Me.Label34.Text = "Total línea"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(288, 91)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(29, 20)
        Me.TextBox8.TabIndex = 21
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(218, 94)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(34, 13)
        Me.Label35.TabIndex = 20
        Me.Label35.Text = "Altura"
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(288, 64)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(29, 20)
        Me.TextBox9.TabIndex = 19
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(218, 67)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(47, 13)
        Me.Label36.TabIndex = 18
        Me.Label36.Text = "Anchura"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(133, 118)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(29, 20)
        Me.TextBox10.TabIndex = 15
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(63, 121)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(48, 13)
        Me.Label37.TabIndex = 14
        Me.Label37.Text = "Longitud"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(133, 91)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(29, 20)
        Me.TextBox11.TabIndex = 13
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(63, 94)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(52, 13)
        Me.Label38.TabIndex = 12
        Me.Label38.Text = "Unidades"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(133, 64)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(29, 20)
        Me.TextBox12.TabIndex = 11
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(63, 67)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(60, 13)
        Me.Label39.TabIndex = 10
        Me.Label39.Text = "Comentario"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(22, 15)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(103, 13)
        Me.Label40.TabIndex = 9
        Me.Label40.Text = "Ancho de columnas:"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(177, 118)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(29, 20)
        Me.TextBox13.TabIndex = 31
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(332, 118)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(29, 20)
        Me.TextBox14.TabIndex = 28
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(332, 91)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(29, 20)
        Me.TextBox15.TabIndex = 27
        '
        'PictureBox13
        '
        Me.PictureBox13.Image = CType(resources.GetObject("PictureBox13.Image"), System.Drawing.Image)
        Me.PictureBox13.Location = New System.Drawing.Point(332, 35)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox13.TabIndex = 35
        Me.PictureBox13.TabStop = False
        '
        'PictureBox14
        '
        Me.PictureBox14.Image = CType(resources.GetObject("PictureBox14.Image"), System.Drawing.Image)
        Me.PictureBox14.Location = New System.Drawing.Point(288, 35)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox14.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox14.TabIndex = 34
        Me.PictureBox14.TabStop = False
        '
        'PictureBox15
        '
        Me.PictureBox15.Image = CType(resources.GetObject("PictureBox15.Image"), System.Drawing.Image)
        Me.PictureBox15.Location = New System.Drawing.Point(179, 35)
        Me.PictureBox15.Name = "PictureBox15"
        Me.PictureBox15.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox15.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox15.TabIndex = 33
        Me.PictureBox15.TabStop = False
        '
        'PictureBox16
        '
        Me.PictureBox16.Image = CType(resources.GetObject("PictureBox16.Image"), System.Drawing.Image)
        Me.PictureBox16.Location = New System.Drawing.Point(135, 35)
        Me.PictureBox16.Name = "PictureBox16"
        Me.PictureBox16.Size = New System.Drawing.Size(27, 23)
        Me.PictureBox16.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox16.TabIndex = 32
        Me.PictureBox16.TabStop = False
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(177, 91)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(29, 20)
        Me.TextBox16.TabIndex = 30
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(177, 64)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(29, 20)
        Me.TextBox17.TabIndex = 29
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(332, 64)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(29, 20)
        Me.TextBox18.TabIndex = 26
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(288, 118)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(29, 20)
        Me.TextBox19.TabIndex = 23
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(218, 121)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(58, 13)
        Me.Label41.TabIndex = 22
        Me.Label41.Text = "Total línea"
        '
        'TextBox20
        '
        Me.TextBox20.Location = New System.Drawing.Point(288, 91)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(29, 20)
        Me.TextBox20.TabIndex = 21
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(218, 94)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(34, 13)
        Me.Label42.TabIndex = 20
        Me.Label42.Text = "Altura"
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(288, 64)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(29, 20)
        Me.TextBox21.TabIndex = 19
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(218, 67)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(47, 13)
        Me.Label43.TabIndex = 18
        Me.Label43.Text = "Anchura"
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(133, 118)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(29, 20)
        Me.TextBox22.TabIndex = 15
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(63, 121)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(48, 13)
        Me.Label44.TabIndex = 14
        Me.Label44.Text = "Longitud"
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(133, 91)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(29, 20)
        Me.TextBox23.TabIndex = 13
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(63, 94)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(52, 13)
        Me.Label45.TabIndex = 12
        Me.Label45.Text = "Unidades"
        '
        'TextBox24
        '
        Me.TextBox24.Location = New System.Drawing.Point(133, 64)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(29, 20)
        Me.TextBox24.TabIndex = 11
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(63, 67)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(60, 13)
        Me.Label46.TabIndex = 10
        Me.Label46.Text = "Comentario"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.Location = New System.Drawing.Point(22, 15)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(103, 13)
        Me.Label47.TabIndex = 9
        Me.Label47.Text = "Ancho de columnas:"
        '
        'frmConfigCols
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(413, 261)
        Me.ControlBox = False
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btAceptar)
        Me.Controls.Add(Me.btRestaurar)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmConfigCols"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuración de columnas"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.tpPartidas.ResumeLayout(False)
        Me.tpPartidas.PerformLayout()
        CType(Me.PictureBox19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox18, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpMediciones.ResumeLayout(False)
        Me.tpMediciones.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpCertificaciones.ResumeLayout(False)
        Me.tpCertificaciones.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDescomposicion.ResumeLayout(False)
        Me.tpDescomposicion.PerformLayout()
        CType(Me.PictureBox23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpPartidas As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox19 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox20 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox17 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox18 As System.Windows.Forms.PictureBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tpMediciones As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tpCertificaciones As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents tpDescomposicion As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox23 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox24 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox21 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox22 As System.Windows.Forms.PictureBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents btRestaurar As System.Windows.Forms.Button
    Friend WithEvents btAceptar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox15 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox16 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
End Class
