<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigVisual
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigVisual))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tp2w = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.rb1Sa = New System.Windows.Forms.RadioButton
        Me.rb1Sb = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.rb1Ba = New System.Windows.Forms.RadioButton
        Me.rb1Bb = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rb1Ca = New System.Windows.Forms.RadioButton
        Me.rb1Cb = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rb1Ma = New System.Windows.Forms.RadioButton
        Me.rb1Mb = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rb12a = New System.Windows.Forms.RadioButton
        Me.rb12b = New System.Windows.Forms.RadioButton
        Me.tp3w = New System.Windows.Forms.TabPage
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.rb12Bc = New System.Windows.Forms.RadioButton
        Me.rb12Bd = New System.Windows.Forms.RadioButton
        Me.rb12Ba = New System.Windows.Forms.RadioButton
        Me.rb12Bb = New System.Windows.Forms.RadioButton
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.rb12Cc = New System.Windows.Forms.RadioButton
        Me.rb12Cd = New System.Windows.Forms.RadioButton
        Me.rb12Ca = New System.Windows.Forms.RadioButton
        Me.rb12Cb = New System.Windows.Forms.RadioButton
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.rb1MCc = New System.Windows.Forms.RadioButton
        Me.rb1MCd = New System.Windows.Forms.RadioButton
        Me.rb1MCa = New System.Windows.Forms.RadioButton
        Me.rb1MCb = New System.Windows.Forms.RadioButton
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.rb1M2c = New System.Windows.Forms.RadioButton
        Me.rb1M2d = New System.Windows.Forms.RadioButton
        Me.rb1M2a = New System.Windows.Forms.RadioButton
        Me.rb1M2b = New System.Windows.Forms.RadioButton
        Me.tp4w = New System.Windows.Forms.TabPage
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.rb12CBc = New System.Windows.Forms.RadioButton
        Me.rb12CBd = New System.Windows.Forms.RadioButton
        Me.rb12CBa = New System.Windows.Forms.RadioButton
        Me.rb12CBb = New System.Windows.Forms.RadioButton
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.rb1MCBc = New System.Windows.Forms.RadioButton
        Me.rb1MCBd = New System.Windows.Forms.RadioButton
        Me.rb1MCBa = New System.Windows.Forms.RadioButton
        Me.rb1MCBb = New System.Windows.Forms.RadioButton
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.rb12MBc = New System.Windows.Forms.RadioButton
        Me.rb12MBd = New System.Windows.Forms.RadioButton
        Me.rb12MBa = New System.Windows.Forms.RadioButton
        Me.rb12MBb = New System.Windows.Forms.RadioButton
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.rb12MCc = New System.Windows.Forms.RadioButton
        Me.rb12MCd = New System.Windows.Forms.RadioButton
        Me.rb12MCa = New System.Windows.Forms.RadioButton
        Me.rb12MCb = New System.Windows.Forms.RadioButton
        Me.tp5w = New System.Windows.Forms.TabPage
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.rb12MCBa = New System.Windows.Forms.RadioButton
        Me.rb12MCBc = New System.Windows.Forms.RadioButton
        Me.rb12MCBb = New System.Windows.Forms.RadioButton
        Me.btAceptar = New System.Windows.Forms.Button
        Me.btCerrar = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tp2w.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tp3w.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.tp4w.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.tp5w.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tp2w)
        Me.TabControl1.Controls.Add(Me.tp3w)
        Me.TabControl1.Controls.Add(Me.tp4w)
        Me.TabControl1.Controls.Add(Me.tp5w)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(288, 296)
        Me.TabControl1.TabIndex = 0
        '
        'tp2w
        '
        Me.tp2w.Controls.Add(Me.GroupBox5)
        Me.tp2w.Controls.Add(Me.GroupBox4)
        Me.tp2w.Controls.Add(Me.GroupBox3)
        Me.tp2w.Controls.Add(Me.GroupBox2)
        Me.tp2w.Controls.Add(Me.GroupBox1)
        Me.tp2w.Location = New System.Drawing.Point(4, 22)
        Me.tp2w.Name = "tp2w"
        Me.tp2w.Padding = New System.Windows.Forms.Padding(3)
        Me.tp2w.Size = New System.Drawing.Size(280, 270)
        Me.tp2w.TabIndex = 0
        Me.tp2w.Text = "2 ventanas"
        Me.tp2w.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rb1Sa)
        Me.GroupBox5.Controls.Add(Me.rb1Sb)
        Me.GroupBox5.Location = New System.Drawing.Point(21, 211)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(190, 43)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Partidas  +  Resultados Búsqueda"
        '
        'rb1Sa
        '
        Me.rb1Sa.Checked = True
        Me.rb1Sa.Image = CType(resources.GetObject("rb1Sa.Image"), System.Drawing.Image)
        Me.rb1Sa.Location = New System.Drawing.Point(26, 12)
        Me.rb1Sa.Name = "rb1Sa"
        Me.rb1Sa.Size = New System.Drawing.Size(40, 25)
        Me.rb1Sa.TabIndex = 1
        Me.rb1Sa.TabStop = True
        Me.rb1Sa.UseVisualStyleBackColor = True
        '
        'rb1Sb
        '
        Me.rb1Sb.Image = CType(resources.GetObject("rb1Sb.Image"), System.Drawing.Image)
        Me.rb1Sb.Location = New System.Drawing.Point(87, 12)
        Me.rb1Sb.Name = "rb1Sb"
        Me.rb1Sb.Size = New System.Drawing.Size(40, 25)
        Me.rb1Sb.TabIndex = 2
        Me.rb1Sb.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rb1Ba)
        Me.GroupBox4.Controls.Add(Me.rb1Bb)
        Me.GroupBox4.Location = New System.Drawing.Point(21, 162)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(190, 43)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Partidas  +  Base de precios"
        '
        'rb1Ba
        '
        Me.rb1Ba.Checked = True
        Me.rb1Ba.Image = CType(resources.GetObject("rb1Ba.Image"), System.Drawing.Image)
        Me.rb1Ba.Location = New System.Drawing.Point(26, 12)
        Me.rb1Ba.Name = "rb1Ba"
        Me.rb1Ba.Size = New System.Drawing.Size(40, 25)
        Me.rb1Ba.TabIndex = 1
        Me.rb1Ba.TabStop = True
        Me.rb1Ba.UseVisualStyleBackColor = True
        '
        'rb1Bb
        '
        Me.rb1Bb.Image = CType(resources.GetObject("rb1Bb.Image"), System.Drawing.Image)
        Me.rb1Bb.Location = New System.Drawing.Point(87, 12)
        Me.rb1Bb.Name = "rb1Bb"
        Me.rb1Bb.Size = New System.Drawing.Size(40, 25)
        Me.rb1Bb.TabIndex = 2
        Me.rb1Bb.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rb1Ca)
        Me.GroupBox3.Controls.Add(Me.rb1Cb)
        Me.GroupBox3.Location = New System.Drawing.Point(21, 113)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(190, 43)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Partidas  +  Certificaciones"
        '
        'rb1Ca
        '
        Me.rb1Ca.Checked = True
        Me.rb1Ca.Image = CType(resources.GetObject("rb1Ca.Image"), System.Drawing.Image)
        Me.rb1Ca.Location = New System.Drawing.Point(26, 12)
        Me.rb1Ca.Name = "rb1Ca"
        Me.rb1Ca.Size = New System.Drawing.Size(40, 25)
        Me.rb1Ca.TabIndex = 1
        Me.rb1Ca.TabStop = True
        Me.rb1Ca.UseVisualStyleBackColor = True
        '
        'rb1Cb
        '
        Me.rb1Cb.Image = CType(resources.GetObject("rb1Cb.Image"), System.Drawing.Image)
        Me.rb1Cb.Location = New System.Drawing.Point(87, 12)
        Me.rb1Cb.Name = "rb1Cb"
        Me.rb1Cb.Size = New System.Drawing.Size(40, 25)
        Me.rb1Cb.TabIndex = 2
        Me.rb1Cb.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rb1Ma)
        Me.GroupBox2.Controls.Add(Me.rb1Mb)
        Me.GroupBox2.Location = New System.Drawing.Point(21, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(190, 43)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Partidas  +  Mediciones"
        '
        'rb1Ma
        '
        Me.rb1Ma.Checked = True
        Me.rb1Ma.Image = CType(resources.GetObject("rb1Ma.Image"), System.Drawing.Image)
        Me.rb1Ma.Location = New System.Drawing.Point(26, 12)
        Me.rb1Ma.Name = "rb1Ma"
        Me.rb1Ma.Size = New System.Drawing.Size(40, 25)
        Me.rb1Ma.TabIndex = 1
        Me.rb1Ma.TabStop = True
        Me.rb1Ma.UseVisualStyleBackColor = True
        '
        'rb1Mb
        '
        Me.rb1Mb.Image = CType(resources.GetObject("rb1Mb.Image"), System.Drawing.Image)
        Me.rb1Mb.Location = New System.Drawing.Point(87, 12)
        Me.rb1Mb.Name = "rb1Mb"
        Me.rb1Mb.Size = New System.Drawing.Size(40, 25)
        Me.rb1Mb.TabIndex = 2
        Me.rb1Mb.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb12a)
        Me.GroupBox1.Controls.Add(Me.rb12b)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(190, 43)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Partidas  +  Descomposición"
        '
        'rb12a
        '
        Me.rb12a.Checked = True
        Me.rb12a.Image = CType(resources.GetObject("rb12a.Image"), System.Drawing.Image)
        Me.rb12a.Location = New System.Drawing.Point(26, 12)
        Me.rb12a.Name = "rb12a"
        Me.rb12a.Size = New System.Drawing.Size(40, 25)
        Me.rb12a.TabIndex = 1
        Me.rb12a.TabStop = True
        Me.rb12a.UseVisualStyleBackColor = True
        '
        'rb12b
        '
        Me.rb12b.Image = CType(resources.GetObject("rb12b.Image"), System.Drawing.Image)
        Me.rb12b.Location = New System.Drawing.Point(87, 12)
        Me.rb12b.Name = "rb12b"
        Me.rb12b.Size = New System.Drawing.Size(40, 25)
        Me.rb12b.TabIndex = 2
        Me.rb12b.UseVisualStyleBackColor = True
        '
        'tp3w
        '
        Me.tp3w.Controls.Add(Me.GroupBox9)
        Me.tp3w.Controls.Add(Me.GroupBox8)
        Me.tp3w.Controls.Add(Me.GroupBox7)
        Me.tp3w.Controls.Add(Me.GroupBox6)
        Me.tp3w.Location = New System.Drawing.Point(4, 22)
        Me.tp3w.Name = "tp3w"
        Me.tp3w.Padding = New System.Windows.Forms.Padding(3)
        Me.tp3w.Size = New System.Drawing.Size(280, 270)
        Me.tp3w.TabIndex = 1
        Me.tp3w.Text = "3 ventanas"
        Me.tp3w.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.rb12Bc)
        Me.GroupBox9.Controls.Add(Me.rb12Bd)
        Me.GroupBox9.Controls.Add(Me.rb12Ba)
        Me.GroupBox9.Controls.Add(Me.rb12Bb)
        Me.GroupBox9.Location = New System.Drawing.Point(17, 165)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(245, 43)
        Me.GroupBox9.TabIndex = 8
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Partidas  +  ( Rejilla 2 )  +  Base de precios"
        '
        'rb12Bc
        '
        Me.rb12Bc.Image = CType(resources.GetObject("rb12Bc.Image"), System.Drawing.Image)
        Me.rb12Bc.Location = New System.Drawing.Point(119, 12)
        Me.rb12Bc.Name = "rb12Bc"
        Me.rb12Bc.Size = New System.Drawing.Size(45, 25)
        Me.rb12Bc.TabIndex = 5
        Me.rb12Bc.UseVisualStyleBackColor = True
        '
        'rb12Bd
        '
        Me.rb12Bd.Image = CType(resources.GetObject("rb12Bd.Image"), System.Drawing.Image)
        Me.rb12Bd.Location = New System.Drawing.Point(170, 12)
        Me.rb12Bd.Name = "rb12Bd"
        Me.rb12Bd.Size = New System.Drawing.Size(45, 25)
        Me.rb12Bd.TabIndex = 6
        Me.rb12Bd.UseVisualStyleBackColor = True
        '
        'rb12Ba
        '
        Me.rb12Ba.Checked = True
        Me.rb12Ba.Image = CType(resources.GetObject("rb12Ba.Image"), System.Drawing.Image)
        Me.rb12Ba.Location = New System.Drawing.Point(17, 12)
        Me.rb12Ba.Name = "rb12Ba"
        Me.rb12Ba.Size = New System.Drawing.Size(45, 25)
        Me.rb12Ba.TabIndex = 1
        Me.rb12Ba.TabStop = True
        Me.rb12Ba.UseVisualStyleBackColor = True
        '
        'rb12Bb
        '
        Me.rb12Bb.Image = CType(resources.GetObject("rb12Bb.Image"), System.Drawing.Image)
        Me.rb12Bb.Location = New System.Drawing.Point(68, 12)
        Me.rb12Bb.Name = "rb12Bb"
        Me.rb12Bb.Size = New System.Drawing.Size(45, 25)
        Me.rb12Bb.TabIndex = 2
        Me.rb12Bb.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.rb12Cc)
        Me.GroupBox8.Controls.Add(Me.rb12Cd)
        Me.GroupBox8.Controls.Add(Me.rb12Ca)
        Me.GroupBox8.Controls.Add(Me.rb12Cb)
        Me.GroupBox8.Location = New System.Drawing.Point(17, 116)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(245, 43)
        Me.GroupBox8.TabIndex = 7
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Partidas  +  Certificaciones  +  Descomposición"
        '
        'rb12Cc
        '
        Me.rb12Cc.Image = CType(resources.GetObject("rb12Cc.Image"), System.Drawing.Image)
        Me.rb12Cc.Location = New System.Drawing.Point(119, 12)
        Me.rb12Cc.Name = "rb12Cc"
        Me.rb12Cc.Size = New System.Drawing.Size(45, 25)
        Me.rb12Cc.TabIndex = 5
        Me.rb12Cc.UseVisualStyleBackColor = True
        '
        'rb12Cd
        '
        Me.rb12Cd.Image = CType(resources.GetObject("rb12Cd.Image"), System.Drawing.Image)
        Me.rb12Cd.Location = New System.Drawing.Point(170, 12)
        Me.rb12Cd.Name = "rb12Cd"
        Me.rb12Cd.Size = New System.Drawing.Size(45, 25)
        Me.rb12Cd.TabIndex = 6
        Me.rb12Cd.UseVisualStyleBackColor = True
        '
        'rb12Ca
        '
        Me.rb12Ca.Checked = True
        Me.rb12Ca.Image = CType(resources.GetObject("rb12Ca.Image"), System.Drawing.Image)
        Me.rb12Ca.Location = New System.Drawing.Point(17, 12)
        Me.rb12Ca.Name = "rb12Ca"
        Me.rb12Ca.Size = New System.Drawing.Size(45, 25)
        Me.rb12Ca.TabIndex = 1
        Me.rb12Ca.TabStop = True
        Me.rb12Ca.UseVisualStyleBackColor = True
        '
        'rb12Cb
        '
        Me.rb12Cb.Image = CType(resources.GetObject("rb12Cb.Image"), System.Drawing.Image)
        Me.rb12Cb.Location = New System.Drawing.Point(68, 12)
        Me.rb12Cb.Name = "rb12Cb"
        Me.rb12Cb.Size = New System.Drawing.Size(45, 25)
        Me.rb12Cb.TabIndex = 2
        Me.rb12Cb.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.rb1MCc)
        Me.GroupBox7.Controls.Add(Me.rb1MCd)
        Me.GroupBox7.Controls.Add(Me.rb1MCa)
        Me.GroupBox7.Controls.Add(Me.rb1MCb)
        Me.GroupBox7.Location = New System.Drawing.Point(17, 67)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(245, 43)
        Me.GroupBox7.TabIndex = 5
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Partidas  +  Mediciones  +  Certificaciones"
        '
        'rb1MCc
        '
        Me.rb1MCc.Image = CType(resources.GetObject("rb1MCc.Image"), System.Drawing.Image)
        Me.rb1MCc.Location = New System.Drawing.Point(119, 12)
        Me.rb1MCc.Name = "rb1MCc"
        Me.rb1MCc.Size = New System.Drawing.Size(45, 25)
        Me.rb1MCc.TabIndex = 5
        Me.rb1MCc.UseVisualStyleBackColor = True
        '
        'rb1MCd
        '
        Me.rb1MCd.Image = CType(resources.GetObject("rb1MCd.Image"), System.Drawing.Image)
        Me.rb1MCd.Location = New System.Drawing.Point(170, 12)
        Me.rb1MCd.Name = "rb1MCd"
        Me.rb1MCd.Size = New System.Drawing.Size(45, 25)
        Me.rb1MCd.TabIndex = 6
        Me.rb1MCd.UseVisualStyleBackColor = True
        '
        'rb1MCa
        '
        Me.rb1MCa.Checked = True
        Me.rb1MCa.Image = CType(resources.GetObject("rb1MCa.Image"), System.Drawing.Image)
        Me.rb1MCa.Location = New System.Drawing.Point(17, 12)
        Me.rb1MCa.Name = "rb1MCa"
        Me.rb1MCa.Size = New System.Drawing.Size(45, 25)
        Me.rb1MCa.TabIndex = 1
        Me.rb1MCa.TabStop = True
        Me.rb1MCa.UseVisualStyleBackColor = True
        '
        'rb1MCb
        '
        Me.rb1MCb.Image = CType(resources.GetObject("rb1MCb.Image"), System.Drawing.Image)
        Me.rb1MCb.Location = New System.Drawing.Point(68, 12)
        Me.rb1MCb.Name = "rb1MCb"
        Me.rb1MCb.Size = New System.Drawing.Size(45, 25)
        Me.rb1MCb.TabIndex = 2
        Me.rb1MCb.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rb1M2c)
        Me.GroupBox6.Controls.Add(Me.rb1M2d)
        Me.GroupBox6.Controls.Add(Me.rb1M2a)
        Me.GroupBox6.Controls.Add(Me.rb1M2b)
        Me.GroupBox6.Location = New System.Drawing.Point(17, 18)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(245, 43)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Partidas  +  Mediciones  +  Descomposición"
        '
        'rb1M2c
        '
        Me.rb1M2c.Image = CType(resources.GetObject("rb1M2c.Image"), System.Drawing.Image)
        Me.rb1M2c.Location = New System.Drawing.Point(119, 12)
        Me.rb1M2c.Name = "rb1M2c"
        Me.rb1M2c.Size = New System.Drawing.Size(45, 25)
        Me.rb1M2c.TabIndex = 5
        Me.rb1M2c.UseVisualStyleBackColor = True
        '
        'rb1M2d
        '
        Me.rb1M2d.Image = CType(resources.GetObject("rb1M2d.Image"), System.Drawing.Image)
        Me.rb1M2d.Location = New System.Drawing.Point(170, 12)
        Me.rb1M2d.Name = "rb1M2d"
        Me.rb1M2d.Size = New System.Drawing.Size(45, 25)
        Me.rb1M2d.TabIndex = 6
        Me.rb1M2d.UseVisualStyleBackColor = True
        '
        'rb1M2a
        '
        Me.rb1M2a.Checked = True
        Me.rb1M2a.Image = CType(resources.GetObject("rb1M2a.Image"), System.Drawing.Image)
        Me.rb1M2a.Location = New System.Drawing.Point(17, 12)
        Me.rb1M2a.Name = "rb1M2a"
        Me.rb1M2a.Size = New System.Drawing.Size(45, 25)
        Me.rb1M2a.TabIndex = 1
        Me.rb1M2a.TabStop = True
        Me.rb1M2a.UseVisualStyleBackColor = True
        '
        'rb1M2b
        '
        Me.rb1M2b.Image = CType(resources.GetObject("rb1M2b.Image"), System.Drawing.Image)
        Me.rb1M2b.Location = New System.Drawing.Point(68, 12)
        Me.rb1M2b.Name = "rb1M2b"
        Me.rb1M2b.Size = New System.Drawing.Size(45, 25)
        Me.rb1M2b.TabIndex = 2
        Me.rb1M2b.UseVisualStyleBackColor = True
        '
        'tp4w
        '
        Me.tp4w.Controls.Add(Me.GroupBox13)
        Me.tp4w.Controls.Add(Me.GroupBox12)
        Me.tp4w.Controls.Add(Me.GroupBox11)
        Me.tp4w.Controls.Add(Me.GroupBox10)
        Me.tp4w.Location = New System.Drawing.Point(4, 22)
        Me.tp4w.Name = "tp4w"
        Me.tp4w.Size = New System.Drawing.Size(280, 270)
        Me.tp4w.TabIndex = 2
        Me.tp4w.Text = "4 ventanas"
        Me.tp4w.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.rb12CBc)
        Me.GroupBox13.Controls.Add(Me.rb12CBd)
        Me.GroupBox13.Controls.Add(Me.rb12CBa)
        Me.GroupBox13.Controls.Add(Me.rb12CBb)
        Me.GroupBox13.Location = New System.Drawing.Point(12, 204)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(262, 58)
        Me.GroupBox13.TabIndex = 7
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Partidas  +  Certificaciones  +  Descomposición  +  Base de precios"
        '
        'rb12CBc
        '
        Me.rb12CBc.Image = CType(resources.GetObject("rb12CBc.Image"), System.Drawing.Image)
        Me.rb12CBc.Location = New System.Drawing.Point(122, 28)
        Me.rb12CBc.Name = "rb12CBc"
        Me.rb12CBc.Size = New System.Drawing.Size(45, 25)
        Me.rb12CBc.TabIndex = 5
        Me.rb12CBc.UseVisualStyleBackColor = True
        '
        'rb12CBd
        '
        Me.rb12CBd.Image = CType(resources.GetObject("rb12CBd.Image"), System.Drawing.Image)
        Me.rb12CBd.Location = New System.Drawing.Point(173, 28)
        Me.rb12CBd.Name = "rb12CBd"
        Me.rb12CBd.Size = New System.Drawing.Size(45, 25)
        Me.rb12CBd.TabIndex = 6
        Me.rb12CBd.UseVisualStyleBackColor = True
        '
        'rb12CBa
        '
        Me.rb12CBa.Checked = True
        Me.rb12CBa.Image = CType(resources.GetObject("rb12CBa.Image"), System.Drawing.Image)
        Me.rb12CBa.Location = New System.Drawing.Point(20, 28)
        Me.rb12CBa.Name = "rb12CBa"
        Me.rb12CBa.Size = New System.Drawing.Size(45, 25)
        Me.rb12CBa.TabIndex = 1
        Me.rb12CBa.TabStop = True
        Me.rb12CBa.UseVisualStyleBackColor = True
        '
        'rb12CBb
        '
        Me.rb12CBb.Image = CType(resources.GetObject("rb12CBb.Image"), System.Drawing.Image)
        Me.rb12CBb.Location = New System.Drawing.Point(71, 28)
        Me.rb12CBb.Name = "rb12CBb"
        Me.rb12CBb.Size = New System.Drawing.Size(45, 25)
        Me.rb12CBb.TabIndex = 2
        Me.rb12CBb.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.rb1MCBc)
        Me.GroupBox12.Controls.Add(Me.rb1MCBd)
        Me.GroupBox12.Controls.Add(Me.rb1MCBa)
        Me.GroupBox12.Controls.Add(Me.rb1MCBb)
        Me.GroupBox12.Location = New System.Drawing.Point(12, 140)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(262, 58)
        Me.GroupBox12.TabIndex = 7
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Partidas  +  Mediciones  +  Certificaciones  +  Base de precios"
        '
        'rb1MCBc
        '
        Me.rb1MCBc.Image = CType(resources.GetObject("rb1MCBc.Image"), System.Drawing.Image)
        Me.rb1MCBc.Location = New System.Drawing.Point(122, 28)
        Me.rb1MCBc.Name = "rb1MCBc"
        Me.rb1MCBc.Size = New System.Drawing.Size(45, 25)
        Me.rb1MCBc.TabIndex = 5
        Me.rb1MCBc.UseVisualStyleBackColor = True
        '
        'rb1MCBd
        '
        Me.rb1MCBd.Image = CType(resources.GetObject("rb1MCBd.Image"), System.Drawing.Image)
        Me.rb1MCBd.Location = New System.Drawing.Point(173, 28)
        Me.rb1MCBd.Name = "rb1MCBd"
        Me.rb1MCBd.Size = New System.Drawing.Size(45, 25)
        Me.rb1MCBd.TabIndex = 6
        Me.rb1MCBd.UseVisualStyleBackColor = True
        '
        'rb1MCBa
        '
        Me.rb1MCBa.Checked = True
        Me.rb1MCBa.Image = CType(resources.GetObject("rb1MCBa.Image"), System.Drawing.Image)
        Me.rb1MCBa.Location = New System.Drawing.Point(20, 28)
        Me.rb1MCBa.Name = "rb1MCBa"
        Me.rb1MCBa.Size = New System.Drawing.Size(45, 25)
        Me.rb1MCBa.TabIndex = 1
        Me.rb1MCBa.TabStop = True
        Me.rb1MCBa.UseVisualStyleBackColor = True
        '
        'rb1MCBb
        '
        Me.rb1MCBb.Image = CType(resources.GetObject("rb1MCBb.Image"), System.Drawing.Image)
        Me.rb1MCBb.Location = New System.Drawing.Point(71, 28)
        Me.rb1MCBb.Name = "rb1MCBb"
        Me.rb1MCBb.Size = New System.Drawing.Size(45, 25)
        Me.rb1MCBb.TabIndex = 2
        Me.rb1MCBb.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.rb12MBc)
        Me.GroupBox11.Controls.Add(Me.rb12MBd)
        Me.GroupBox11.Controls.Add(Me.rb12MBa)
        Me.GroupBox11.Controls.Add(Me.rb12MBb)
        Me.GroupBox11.Location = New System.Drawing.Point(12, 76)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(262, 58)
        Me.GroupBox11.TabIndex = 6
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Partidas  +  Mediciones  +  Descomposición  +  Base de precios"
        '
        'rb12MBc
        '
        Me.rb12MBc.Image = CType(resources.GetObject("rb12MBc.Image"), System.Drawing.Image)
        Me.rb12MBc.Location = New System.Drawing.Point(122, 28)
        Me.rb12MBc.Name = "rb12MBc"
        Me.rb12MBc.Size = New System.Drawing.Size(45, 25)
        Me.rb12MBc.TabIndex = 5
        Me.rb12MBc.UseVisualStyleBackColor = True
        '
        'rb12MBd
        '
        Me.rb12MBd.Image = CType(resources.GetObject("rb12MBd.Image"), System.Drawing.Image)
        Me.rb12MBd.Location = New System.Drawing.Point(173, 28)
        Me.rb12MBd.Name = "rb12MBd"
        Me.rb12MBd.Size = New System.Drawing.Size(45, 25)
        Me.rb12MBd.TabIndex = 6
        Me.rb12MBd.UseVisualStyleBackColor = True
        '
        'rb12MBa
        '
        Me.rb12MBa.Checked = True
        Me.rb12MBa.Image = CType(resources.GetObject("rb12MBa.Image"), System.Drawing.Image)
        Me.rb12MBa.Location = New System.Drawing.Point(20, 28)
        Me.rb12MBa.Name = "rb12MBa"
        Me.rb12MBa.Size = New System.Drawing.Size(45, 25)
        Me.rb12MBa.TabIndex = 1
        Me.rb12MBa.TabStop = True
        Me.rb12MBa.UseVisualStyleBackColor = True
        '
        'rb12MBb
        '
        Me.rb12MBb.Image = CType(resources.GetObject("rb12MBb.Image"), System.Drawing.Image)
        Me.rb12MBb.Location = New System.Drawing.Point(71, 28)
        Me.rb12MBb.Name = "rb12MBb"
        Me.rb12MBb.Size = New System.Drawing.Size(45, 25)
        Me.rb12MBb.TabIndex = 2
        Me.rb12MBb.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.rb12MCc)
        Me.GroupBox10.Controls.Add(Me.rb12MCd)
        Me.GroupBox10.Controls.Add(Me.rb12MCa)
        Me.GroupBox10.Controls.Add(Me.rb12MCb)
        Me.GroupBox10.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(262, 58)
        Me.GroupBox10.TabIndex = 5
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Partidas  +  Mediciones  +  Certificaciones  +  Descomposición"
        '
        'rb12MCc
        '
        Me.rb12MCc.Checked = True
        Me.rb12MCc.Image = CType(resources.GetObject("rb12MCc.Image"), System.Drawing.Image)
        Me.rb12MCc.Location = New System.Drawing.Point(122, 28)
        Me.rb12MCc.Name = "rb12MCc"
        Me.rb12MCc.Size = New System.Drawing.Size(45, 25)
        Me.rb12MCc.TabIndex = 5
        Me.rb12MCc.TabStop = True
        Me.rb12MCc.UseVisualStyleBackColor = True
        '
        'rb12MCd
        '
        Me.rb12MCd.Image = CType(resources.GetObject("rb12MCd.Image"), System.Drawing.Image)
        Me.rb12MCd.Location = New System.Drawing.Point(173, 28)
        Me.rb12MCd.Name = "rb12MCd"
        Me.rb12MCd.Size = New System.Drawing.Size(45, 25)
        Me.rb12MCd.TabIndex = 6
        Me.rb12MCd.UseVisualStyleBackColor = True
        '
        'rb12MCa
        '
        Me.rb12MCa.Image = CType(resources.GetObject("rb12MCa.Image"), System.Drawing.Image)
        Me.rb12MCa.Location = New System.Drawing.Point(20, 28)
        Me.rb12MCa.Name = "rb12MCa"
        Me.rb12MCa.Size = New System.Drawing.Size(45, 25)
        Me.rb12MCa.TabIndex = 1
        Me.rb12MCa.UseVisualStyleBackColor = True
        '
        'rb12MCb
        '
        Me.rb12MCb.Image = CType(resources.GetObject("rb12MCb.Image"), System.Drawing.Image)
        Me.rb12MCb.Location = New System.Drawing.Point(71, 28)
        Me.rb12MCb.Name = "rb12MCb"
        Me.rb12MCb.Size = New System.Drawing.Size(45, 25)
        Me.rb12MCb.TabIndex = 2
        Me.rb12MCb.UseVisualStyleBackColor = True
        '
        'tp5w
        '
        Me.tp5w.Controls.Add(Me.GroupBox14)
        Me.tp5w.Location = New System.Drawing.Point(4, 22)
        Me.tp5w.Name = "tp5w"
        Me.tp5w.Size = New System.Drawing.Size(280, 270)
        Me.tp5w.TabIndex = 3
        Me.tp5w.Text = "5 ventanas"
        Me.tp5w.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.rb12MCBa)
        Me.GroupBox14.Controls.Add(Me.rb12MCBc)
        Me.GroupBox14.Controls.Add(Me.rb12MCBb)
        Me.GroupBox14.Location = New System.Drawing.Point(15, 32)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(182, 162)
        Me.GroupBox14.TabIndex = 6
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Partidas  +  Descomposición  +  Mediciones  +  Certificaciones  +  Base de precios" & _
            ""
        '
        'rb12MCBa
        '
        Me.rb12MCBa.Checked = True
        Me.rb12MCBa.Image = CType(resources.GetObject("rb12MCBa.Image"), System.Drawing.Image)
        Me.rb12MCBa.Location = New System.Drawing.Point(41, 56)
        Me.rb12MCBa.Name = "rb12MCBa"
        Me.rb12MCBa.Size = New System.Drawing.Size(45, 25)
        Me.rb12MCBa.TabIndex = 5
        Me.rb12MCBa.TabStop = True
        Me.rb12MCBa.UseVisualStyleBackColor = True
        '
        'rb12MCBc
        '
        Me.rb12MCBc.Image = CType(resources.GetObject("rb12MCBc.Image"), System.Drawing.Image)
        Me.rb12MCBc.Location = New System.Drawing.Point(41, 118)
        Me.rb12MCBc.Name = "rb12MCBc"
        Me.rb12MCBc.Size = New System.Drawing.Size(45, 25)
        Me.rb12MCBc.TabIndex = 1
        Me.rb12MCBc.UseVisualStyleBackColor = True
        '
        'rb12MCBb
        '
        Me.rb12MCBb.Image = CType(resources.GetObject("rb12MCBb.Image"), System.Drawing.Image)
        Me.rb12MCBb.Location = New System.Drawing.Point(41, 87)
        Me.rb12MCBb.Name = "rb12MCBb"
        Me.rb12MCBb.Size = New System.Drawing.Size(45, 25)
        Me.rb12MCBb.TabIndex = 2
        Me.rb12MCBb.UseVisualStyleBackColor = True
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(63, 314)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(79, 25)
        Me.btAceptar.TabIndex = 39
        Me.btAceptar.Text = "Aceptar"
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'btCerrar
        '
        Me.btCerrar.Location = New System.Drawing.Point(169, 314)
        Me.btCerrar.Name = "btCerrar"
        Me.btCerrar.Size = New System.Drawing.Size(79, 25)
        Me.btCerrar.TabIndex = 40
        Me.btCerrar.Text = "Cancelar"
        Me.btCerrar.UseVisualStyleBackColor = True
        '
        'frmConfigVisual
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(329, 351)
        Me.Controls.Add(Me.btCerrar)
        Me.Controls.Add(Me.btAceptar)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigVisual"
        Me.Text = "Visualización de ventanas"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.tp2w.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.tp3w.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.tp4w.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.tp5w.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tp2w As System.Windows.Forms.TabPage
    Friend WithEvents tp3w As System.Windows.Forms.TabPage
    Friend WithEvents rb12a As System.Windows.Forms.RadioButton
    Friend WithEvents rb12b As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rb1Ma As System.Windows.Forms.RadioButton
    Friend WithEvents rb1Mb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rb1Sa As System.Windows.Forms.RadioButton
    Friend WithEvents rb1Sb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rb1Ba As System.Windows.Forms.RadioButton
    Friend WithEvents rb1Bb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rb1Ca As System.Windows.Forms.RadioButton
    Friend WithEvents rb1Cb As System.Windows.Forms.RadioButton
    Friend WithEvents tp4w As System.Windows.Forms.TabPage
    Friend WithEvents tp5w As System.Windows.Forms.TabPage
    Friend WithEvents btAceptar As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rb1M2a As System.Windows.Forms.RadioButton
    Friend WithEvents rb1M2b As System.Windows.Forms.RadioButton
    Friend WithEvents btCerrar As System.Windows.Forms.Button
    Friend WithEvents rb1M2c As System.Windows.Forms.RadioButton
    Friend WithEvents rb1M2d As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents rb12Bc As System.Windows.Forms.RadioButton
    Friend WithEvents rb12Bd As System.Windows.Forms.RadioButton
    Friend WithEvents rb12Ba As System.Windows.Forms.RadioButton
    Friend WithEvents rb12Bb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents rb12Cc As System.Windows.Forms.RadioButton
    Friend WithEvents rb12Cd As System.Windows.Forms.RadioButton
    Friend WithEvents rb12Ca As System.Windows.Forms.RadioButton
    Friend WithEvents rb12Cb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents rb1MCc As System.Windows.Forms.RadioButton
    Friend WithEvents rb1MCd As System.Windows.Forms.RadioButton
    Friend WithEvents rb1MCa As System.Windows.Forms.RadioButton
    Friend WithEvents rb1MCb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents rb12MCc As System.Windows.Forms.RadioButton
    Friend WithEvents rb12MCd As System.Windows.Forms.RadioButton
    Friend WithEvents rb12MCa As System.Windows.Forms.RadioButton
    Friend WithEvents rb12MCb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents rb12CBc As System.Windows.Forms.RadioButton
    Friend WithEvents rb12CBd As System.Windows.Forms.RadioButton
    Friend WithEvents rb12CBa As System.Windows.Forms.RadioButton
    Friend WithEvents rb12CBb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents rb1MCBc As System.Windows.Forms.RadioButton
    Friend WithEvents rb1MCBd As System.Windows.Forms.RadioButton
    Friend WithEvents rb1MCBa As System.Windows.Forms.RadioButton
    Friend WithEvents rb1MCBb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents rb12MBc As System.Windows.Forms.RadioButton
    Friend WithEvents rb12MBd As System.Windows.Forms.RadioButton
    Friend WithEvents rb12MBa As System.Windows.Forms.RadioButton
    Friend WithEvents rb12MBb As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents rb12MCBa As System.Windows.Forms.RadioButton
    Friend WithEvents rb12MCBc As System.Windows.Forms.RadioButton
    Friend WithEvents rb12MCBb As System.Windows.Forms.RadioButton
End Class
