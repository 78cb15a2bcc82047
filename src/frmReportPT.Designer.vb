<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportPT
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

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportPT))
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.tbPag = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cbCab3 = New System.Windows.Forms.ComboBox
        Me.cbCab2 = New System.Windows.Forms.ComboBox
        Me.cbCab1 = New System.Windows.Forms.ComboBox
        Me.btMargenes = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.tbNuevoPorcentaje = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.tbNP = New System.Windows.Forms.TextBox
        Me.tbBaja = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbIC = New System.Windows.Forms.TextBox
        Me.tbBI = New System.Windows.Forms.TextBox
        Me.tbGG = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btConfigurarLogo = New System.Windows.Forms.Button
        Me.cbTiemposNORNEDOR = New System.Windows.Forms.CheckBox
        Me.cbPorcentajes = New System.Windows.Forms.CheckBox
        Me.cbHitos = New System.Windows.Forms.CheckBox
        Me.cbImportesCertificados = New System.Windows.Forms.CheckBox
        Me.cbFechas = New System.Windows.Forms.CheckBox
        Me.cbImportes = New System.Windows.Forms.CheckBox
        Me.cbLogotipo = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cbTamañoPlanning = New System.Windows.Forms.ComboBox
        Me.tbDuracionProyecto = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.rbTamañoPredeterminado = New System.Windows.Forms.RadioButton
        Me.rbTamañoProyecto = New System.Windows.Forms.RadioButton
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btAtras = New System.Windows.Forms.Button
        Me.gbImpCert = New System.Windows.Forms.GroupBox
        Me.tbImporte = New System.Windows.Forms.TextBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.cbMes = New System.Windows.Forms.ComboBox
        Me.btCancelar = New System.Windows.Forms.Button
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbImpCert.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tbPag)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.tbFecha)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 253)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(266, 64)
        Me.GroupBox5.TabIndex = 55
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
        Me.GroupBox4.Location = New System.Drawing.Point(12, 13)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(266, 84)
        Me.GroupBox4.TabIndex = 54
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
        'btMargenes
        '
        Me.btMargenes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMargenes.Location = New System.Drawing.Point(206, 332)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(126, 25)
        Me.btMargenes.TabIndex = 56
        Me.btMargenes.Text = "Configurar márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tbNuevoPorcentaje)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.tbNP)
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
        Me.GroupBox2.Location = New System.Drawing.Point(11, 103)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(266, 144)
        Me.GroupBox2.TabIndex = 57
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Opciones de contrata"
        '
        'tbNuevoPorcentaje
        '
        Me.tbNuevoPorcentaje.ForeColor = System.Drawing.Color.DimGray
        Me.tbNuevoPorcentaje.Location = New System.Drawing.Point(29, 117)
        Me.tbNuevoPorcentaje.Name = "tbNuevoPorcentaje"
        Me.tbNuevoPorcentaje.Size = New System.Drawing.Size(106, 21)
        Me.tbNuevoPorcentaje.TabIndex = 25
        Me.tbNuevoPorcentaje.Text = "Nuevo porcentaje"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(230, 120)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(18, 13)
        Me.Label25.TabIndex = 24
        Me.Label25.Text = "%"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(171, 94)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(11, 14)
        Me.Label24.TabIndex = 23
        Me.Label24.Text = "-"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(26, 94)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(109, 13)
        Me.Label22.TabIndex = 21
        Me.Label22.Text = "Baja por adjudicación"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(230, 94)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(18, 13)
        Me.Label21.TabIndex = 20
        Me.Label21.Text = "%"
        '
        'tbNP
        '
        Me.tbNP.Location = New System.Drawing.Point(187, 117)
        Me.tbNP.Name = "tbNP"
        Me.tbNP.Size = New System.Drawing.Size(42, 21)
        Me.tbNP.TabIndex = 19
        Me.tbNP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbBaja
        '
        Me.tbBaja.Location = New System.Drawing.Point(187, 91)
        Me.tbBaja.Name = "tbBaja"
        Me.tbBaja.Size = New System.Drawing.Size(42, 21)
        Me.tbBaja.TabIndex = 18
        Me.tbBaja.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(26, 68)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(83, 13)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "IVA de contrata"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(26, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(96, 13)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "Beneficio industrial"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(26, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(90, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Gastos generales"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(230, 68)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "%"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(230, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(18, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "%"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(230, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(18, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "%"
        '
        'tbIC
        '
        Me.tbIC.Location = New System.Drawing.Point(187, 65)
        Me.tbIC.Name = "tbIC"
        Me.tbIC.Size = New System.Drawing.Size(42, 21)
        Me.tbIC.TabIndex = 8
        Me.tbIC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbBI
        '
        Me.tbBI.Location = New System.Drawing.Point(187, 39)
        Me.tbBI.Name = "tbBI"
        Me.tbBI.Size = New System.Drawing.Size(42, 21)
        Me.tbBI.TabIndex = 7
        Me.tbBI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbGG
        '
        Me.tbGG.Location = New System.Drawing.Point(187, 13)
        Me.tbGG.Name = "tbGG"
        Me.tbGG.Size = New System.Drawing.Size(42, 21)
        Me.tbGG.TabIndex = 6
        Me.tbGG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btConfigurarLogo)
        Me.GroupBox1.Controls.Add(Me.cbTiemposNORNEDOR)
        Me.GroupBox1.Controls.Add(Me.cbPorcentajes)
        Me.GroupBox1.Controls.Add(Me.cbHitos)
        Me.GroupBox1.Controls.Add(Me.cbImportesCertificados)
        Me.GroupBox1.Controls.Add(Me.cbFechas)
        Me.GroupBox1.Controls.Add(Me.cbImportes)
        Me.GroupBox1.Controls.Add(Me.cbLogotipo)
        Me.GroupBox1.Location = New System.Drawing.Point(284, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(237, 182)
        Me.GroupBox1.TabIndex = 58
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Opciones"
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btConfigurarLogo.Location = New System.Drawing.Point(113, 20)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(24, 20)
        Me.btConfigurarLogo.TabIndex = 86
        Me.btConfigurarLogo.Text = "..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'cbTiemposNORNEDOR
        '
        Me.cbTiemposNORNEDOR.AutoSize = True
        Me.cbTiemposNORNEDOR.Location = New System.Drawing.Point(22, 160)
        Me.cbTiemposNORNEDOR.Name = "cbTiemposNORNEDOR"
        Me.cbTiemposNORNEDOR.Size = New System.Drawing.Size(214, 17)
        Me.cbTiemposNORNEDOR.TabIndex = 6
        Me.cbTiemposNORNEDOR.Text = "Utilizar tiempos estimados por NORNEDOR"
        Me.cbTiemposNORNEDOR.UseVisualStyleBackColor = True
        '
        'cbPorcentajes
        '
        Me.cbPorcentajes.AutoSize = True
        Me.cbPorcentajes.Location = New System.Drawing.Point(22, 114)
        Me.cbPorcentajes.Name = "cbPorcentajes"
        Me.cbPorcentajes.Size = New System.Drawing.Size(115, 17)
        Me.cbPorcentajes.TabIndex = 4
        Me.cbPorcentajes.Text = "Incluir porcentajes"
        Me.cbPorcentajes.UseVisualStyleBackColor = True
        '
        'cbHitos
        '
        Me.cbHitos.AutoSize = True
        Me.cbHitos.Location = New System.Drawing.Point(22, 91)
        Me.cbHitos.Name = "cbHitos"
        Me.cbHitos.Size = New System.Drawing.Size(81, 17)
        Me.cbHitos.TabIndex = 3
        Me.cbHitos.Text = "Incluir hitos"
        Me.cbHitos.UseVisualStyleBackColor = True
        '
        'cbImportesCertificados
        '
        Me.cbImportesCertificados.AutoSize = True
        Me.cbImportesCertificados.Location = New System.Drawing.Point(22, 137)
        Me.cbImportesCertificados.Name = "cbImportesCertificados"
        Me.cbImportesCertificados.Size = New System.Drawing.Size(157, 17)
        Me.cbImportesCertificados.TabIndex = 60
        Me.cbImportesCertificados.Text = "Incluir importes certificados"
        Me.cbImportesCertificados.UseVisualStyleBackColor = True
        '
        'cbFechas
        '
        Me.cbFechas.AutoSize = True
        Me.cbFechas.Location = New System.Drawing.Point(22, 68)
        Me.cbFechas.Name = "cbFechas"
        Me.cbFechas.Size = New System.Drawing.Size(90, 17)
        Me.cbFechas.TabIndex = 2
        Me.cbFechas.Text = "Incluir fechas"
        Me.cbFechas.UseVisualStyleBackColor = True
        '
        'cbImportes
        '
        Me.cbImportes.AutoSize = True
        Me.cbImportes.Location = New System.Drawing.Point(22, 45)
        Me.cbImportes.Name = "cbImportes"
        Me.cbImportes.Size = New System.Drawing.Size(99, 17)
        Me.cbImportes.TabIndex = 1
        Me.cbImportes.Text = "Incluir importes"
        Me.cbImportes.UseVisualStyleBackColor = True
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
        Me.GroupBox3.Controls.Add(Me.cbTamañoPlanning)
        Me.GroupBox3.Controls.Add(Me.tbDuracionProyecto)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.rbTamañoPredeterminado)
        Me.GroupBox3.Controls.Add(Me.rbTamañoProyecto)
        Me.GroupBox3.Location = New System.Drawing.Point(284, 210)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(236, 107)
        Me.GroupBox3.TabIndex = 59
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Tamaño del planning"
        '
        'cbTamañoPlanning
        '
        Me.cbTamañoPlanning.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTamañoPlanning.FormattingEnabled = True
        Me.cbTamañoPlanning.Location = New System.Drawing.Point(125, 66)
        Me.cbTamañoPlanning.Name = "cbTamañoPlanning"
        Me.cbTamañoPlanning.Size = New System.Drawing.Size(46, 21)
        Me.cbTamañoPlanning.TabIndex = 11
        '
        'tbDuracionProyecto
        '
        Me.tbDuracionProyecto.Location = New System.Drawing.Point(61, 40)
        Me.tbDuracionProyecto.Name = "tbDuracionProyecto"
        Me.tbDuracionProyecto.ReadOnly = True
        Me.tbDuracionProyecto.Size = New System.Drawing.Size(42, 21)
        Me.tbDuracionProyecto.TabIndex = 10
        Me.tbDuracionProyecto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(109, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "meses"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(177, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "meses"
        '
        'rbTamañoPredeterminado
        '
        Me.rbTamañoPredeterminado.AutoSize = True
        Me.rbTamañoPredeterminado.Checked = True
        Me.rbTamañoPredeterminado.Location = New System.Drawing.Point(22, 67)
        Me.rbTamañoPredeterminado.Name = "rbTamañoPredeterminado"
        Me.rbTamañoPredeterminado.Size = New System.Drawing.Size(101, 17)
        Me.rbTamañoPredeterminado.TabIndex = 1
        Me.rbTamañoPredeterminado.TabStop = True
        Me.rbTamañoPredeterminado.Text = "Predeterminado"
        Me.rbTamañoPredeterminado.UseVisualStyleBackColor = True
        '
        'rbTamañoProyecto
        '
        Me.rbTamañoProyecto.AutoSize = True
        Me.rbTamañoProyecto.Location = New System.Drawing.Point(22, 19)
        Me.rbTamañoProyecto.Name = "rbTamañoProyecto"
        Me.rbTamañoProyecto.Size = New System.Drawing.Size(145, 17)
        Me.rbTamañoProyecto.TabIndex = 0
        Me.rbTamañoProyecto.Text = "Según duración proyecto"
        Me.rbTamañoProyecto.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.Location = New System.Drawing.Point(424, 363)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 30)
        Me.btContinuar.TabIndex = 62
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btAtras
        '
        Me.btAtras.Image = CType(resources.GetObject("btAtras.Image"), System.Drawing.Image)
        Me.btAtras.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAtras.Location = New System.Drawing.Point(202, 363)
        Me.btAtras.Name = "btAtras"
        Me.btAtras.Size = New System.Drawing.Size(140, 30)
        Me.btAtras.TabIndex = 61
        Me.btAtras.Text = "Editar plan de tiempos"
        Me.btAtras.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAtras.UseVisualStyleBackColor = True
        '
        'gbImpCert
        '
        Me.gbImpCert.Controls.Add(Me.tbImporte)
        Me.gbImpCert.Controls.Add(Me.Label40)
        Me.gbImpCert.Controls.Add(Me.Label39)
        Me.gbImpCert.Controls.Add(Me.cbMes)
        Me.gbImpCert.Location = New System.Drawing.Point(18, 335)
        Me.gbImpCert.Name = "gbImpCert"
        Me.gbImpCert.Size = New System.Drawing.Size(178, 71)
        Me.gbImpCert.TabIndex = 63
        Me.gbImpCert.TabStop = False
        Me.gbImpCert.Text = "Importes certificados mes a mes"
        '
        'tbImporte
        '
        Me.tbImporte.Location = New System.Drawing.Point(96, 37)
        Me.tbImporte.Name = "tbImporte"
        Me.tbImporte.Size = New System.Drawing.Size(73, 21)
        Me.tbImporte.TabIndex = 58
        Me.tbImporte.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(107, 21)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(45, 13)
        Me.Label40.TabIndex = 57
        Me.Label40.Text = "Importe"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(30, 21)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(26, 13)
        Me.Label39.TabIndex = 56
        Me.Label39.Text = "Mes"
        '
        'cbMes
        '
        Me.cbMes.FormattingEnabled = True
        Me.cbMes.Location = New System.Drawing.Point(17, 37)
        Me.cbMes.Name = "cbMes"
        Me.cbMes.Size = New System.Drawing.Size(52, 21)
        Me.cbMes.TabIndex = 55
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(348, 363)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(70, 30)
        Me.btCancelar.TabIndex = 64
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'frmReportPT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(531, 413)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.gbImpCert)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btAtras)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportPT"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones del PLAN DE TIEMPOS"
        Me.TopMost = True
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.gbImpCert.ResumeLayout(False)
        Me.gbImpCert.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents tbPag As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbFecha As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbCab2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCab1 As System.Windows.Forms.ComboBox
    Friend WithEvents btMargenes As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tbNuevoPorcentaje As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents tbNP As System.Windows.Forms.TextBox
    Friend WithEvents tbBaja As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbIC As System.Windows.Forms.TextBox
    Friend WithEvents tbBI As System.Windows.Forms.TextBox
    Friend WithEvents tbGG As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPorcentajes As System.Windows.Forms.CheckBox
    Friend WithEvents cbHitos As System.Windows.Forms.CheckBox
    Friend WithEvents cbFechas As System.Windows.Forms.CheckBox
    Friend WithEvents cbImportes As System.Windows.Forms.CheckBox
    Friend WithEvents cbLogotipo As System.Windows.Forms.CheckBox
    Friend WithEvents cbTiemposNORNEDOR As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbTamañoPredeterminado As System.Windows.Forms.RadioButton
    Friend WithEvents rbTamañoProyecto As System.Windows.Forms.RadioButton
    Friend WithEvents cbImportesCertificados As System.Windows.Forms.CheckBox
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btAtras As System.Windows.Forms.Button
    Friend WithEvents tbDuracionProyecto As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbImpCert As System.Windows.Forms.GroupBox
    Friend WithEvents cbTamañoPlanning As System.Windows.Forms.ComboBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents tbImporte As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents cbMes As System.Windows.Forms.ComboBox
    Friend WithEvents cbCab3 As System.Windows.Forms.ComboBox
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button
End Class
