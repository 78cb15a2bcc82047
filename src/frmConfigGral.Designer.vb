<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigGral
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigGral))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpPresent = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbPresupuestoPartidas = New System.Windows.Forms.RadioButton()
        Me.rbDesviacionTipoPartidas = New System.Windows.Forms.RadioButton()
        Me.rbCertificadoPartidas = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.rbPresupuesto = New System.Windows.Forms.RadioButton()
        Me.btEditarColumnas = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.rbDesviacionTipo = New System.Windows.Forms.RadioButton()
        Me.rbCertificado = New System.Windows.Forms.RadioButton()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.cbFontFamily = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tbFontSize = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btVisual = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.btDefecto = New System.Windows.Forms.Button()
        Me.tbAltoFila = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cbRellenarVacios = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tpBusqueda = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.cbCoincidirMayusculasMinisculas = New System.Windows.Forms.CheckBox()
        Me.cbPalabrasCompletas = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.cbOcultarRepeticionesElementos = New System.Windows.Forms.CheckBox()
        Me.cbIncluirElementos = New System.Windows.Forms.CheckBox()
        Me.cbIncluirPartidas = New System.Windows.Forms.CheckBox()
        Me.cbIncluirCapitulos = New System.Windows.Forms.CheckBox()
        Me.tpAjuste = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cbUtilizarMaterialesAuxiliares = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.tbMargenError = New System.Windows.Forms.TextBox()
        Me.tbNumeroVueltas = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rbElMejor = New System.Windows.Forms.RadioButton()
        Me.rbPorExceso = New System.Windows.Forms.RadioButton()
        Me.rbPorDefecto = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tpVarios = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.cbXML = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cbRecuperarPartidasPerdidas = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cbGuardarLive = New System.Windows.Forms.CheckBox()
        Me.cbTransferirArchivosAdjuntos = New System.Windows.Forms.CheckBox()
        Me.cbCopiarLineasMedicion = New System.Windows.Forms.CheckBox()
        Me.cbConfirmarEliminacion = New System.Windows.Forms.CheckBox()
        Me.cbConfirmarReemplazo = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cbEnviarTodosAA = New System.Windows.Forms.CheckBox()
        Me.btDirDefecto = New System.Windows.Forms.Button()
        Me.cbPredecirCodigo = New System.Windows.Forms.CheckBox()
        Me.cbRecordarUltimoDirectorio = New System.Windows.Forms.CheckBox()
        Me.cbMostrarMenuInicio = New System.Windows.Forms.CheckBox()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.btAceptar = New System.Windows.Forms.Button()
        Me.tpVer = New System.Windows.Forms.TabPage()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.cbRejillaMediciones = New System.Windows.Forms.CheckBox()
        Me.cbRejillaCertificaciones = New System.Windows.Forms.CheckBox()
        Me.cbRejillaDescomp = New System.Windows.Forms.CheckBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.cbColumnaTipo = New System.Windows.Forms.CheckBox()
        Me.cbColumnaCertificado = New System.Windows.Forms.CheckBox()
        Me.cbColumnaReal = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.tpPresent.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpBusqueda.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.tpAjuste.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.tpVarios.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tpVer.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpPresent)
        Me.TabControl1.Controls.Add(Me.tpBusqueda)
        Me.TabControl1.Controls.Add(Me.tpVer)
        Me.TabControl1.Controls.Add(Me.tpAjuste)
        Me.TabControl1.Controls.Add(Me.tpVarios)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(410, 362)
        Me.TabControl1.TabIndex = 0
        '
        'tpPresent
        '
        Me.tpPresent.Controls.Add(Me.GroupBox1)
        Me.tpPresent.Controls.Add(Me.GroupBox11)
        Me.tpPresent.Controls.Add(Me.GroupBox10)
        Me.tpPresent.Controls.Add(Me.GroupBox2)
        Me.tpPresent.Location = New System.Drawing.Point(4, 22)
        Me.tpPresent.Name = "tpPresent"
        Me.tpPresent.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPresent.Size = New System.Drawing.Size(402, 336)
        Me.tpPresent.TabIndex = 0
        Me.tpPresent.Text = "Presentación"
        Me.tpPresent.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.rbPresupuesto)
        Me.GroupBox1.Controls.Add(Me.btEditarColumnas)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.rbDesviacionTipo)
        Me.GroupBox1.Controls.Add(Me.rbCertificado)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 173)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(390, 91)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Columnas"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbPresupuestoPartidas)
        Me.Panel1.Controls.Add(Me.rbDesviacionTipoPartidas)
        Me.Panel1.Controls.Add(Me.rbCertificadoPartidas)
        Me.Panel1.Location = New System.Drawing.Point(218, 35)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(165, 50)
        Me.Panel1.TabIndex = 13
        '
        'rbPresupuestoPartidas
        '
        Me.rbPresupuestoPartidas.AutoSize = True
        Me.rbPresupuestoPartidas.Location = New System.Drawing.Point(33, 34)
        Me.rbPresupuestoPartidas.Name = "rbPresupuestoPartidas"
        Me.rbPresupuestoPartidas.Size = New System.Drawing.Size(99, 17)
        Me.rbPresupuestoPartidas.TabIndex = 12
        Me.rbPresupuestoPartidas.Text = "% presupuesto"
        Me.rbPresupuestoPartidas.UseVisualStyleBackColor = True
        '
        'rbDesviacionTipoPartidas
        '
        Me.rbDesviacionTipoPartidas.AutoSize = True
        Me.rbDesviacionTipoPartidas.Location = New System.Drawing.Point(33, 16)
        Me.rbDesviacionTipoPartidas.Name = "rbDesviacionTipoPartidas"
        Me.rbDesviacionTipoPartidas.Size = New System.Drawing.Size(97, 17)
        Me.rbDesviacionTipoPartidas.TabIndex = 11
        Me.rbDesviacionTipoPartidas.Text = "Desviación tipo"
        Me.rbDesviacionTipoPartidas.UseVisualStyleBackColor = True
        '
        'rbCertificadoPartidas
        '
        Me.rbCertificadoPartidas.AutoSize = True
        Me.rbCertificadoPartidas.Checked = True
        Me.rbCertificadoPartidas.Location = New System.Drawing.Point(33, -1)
        Me.rbCertificadoPartidas.Name = "rbCertificadoPartidas"
        Me.rbCertificadoPartidas.Size = New System.Drawing.Size(89, 17)
        Me.rbCertificadoPartidas.TabIndex = 10
        Me.rbCertificadoPartidas.TabStop = True
        Me.rbCertificadoPartidas.Text = "% certificado"
        Me.rbCertificadoPartidas.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(213, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(173, 13)
        Me.Label16.TabIndex = 12
        Me.Label16.Text = "Columna % partidas / subcapítulos"
        '
        'rbPresupuesto
        '
        Me.rbPresupuesto.AutoSize = True
        Me.rbPresupuesto.Checked = True
        Me.rbPresupuesto.Location = New System.Drawing.Point(99, 69)
        Me.rbPresupuesto.Name = "rbPresupuesto"
        Me.rbPresupuesto.Size = New System.Drawing.Size(99, 17)
        Me.rbPresupuesto.TabIndex = 9
        Me.rbPresupuesto.TabStop = True
        Me.rbPresupuesto.Text = "% presupuesto"
        Me.rbPresupuesto.UseVisualStyleBackColor = True
        '
        'btEditarColumnas
        '
        Me.btEditarColumnas.Location = New System.Drawing.Point(12, 16)
        Me.btEditarColumnas.Name = "btEditarColumnas"
        Me.btEditarColumnas.Size = New System.Drawing.Size(73, 69)
        Me.btEditarColumnas.TabIndex = 4
        Me.btEditarColumnas.Text = "Establecer ancho columnas ..."
        Me.btEditarColumnas.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(91, 17)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(106, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Columna % resumen"
        '
        'rbDesviacionTipo
        '
        Me.rbDesviacionTipo.AutoSize = True
        Me.rbDesviacionTipo.Location = New System.Drawing.Point(99, 51)
        Me.rbDesviacionTipo.Name = "rbDesviacionTipo"
        Me.rbDesviacionTipo.Size = New System.Drawing.Size(97, 17)
        Me.rbDesviacionTipo.TabIndex = 1
        Me.rbDesviacionTipo.Text = "Desviación tipo"
        Me.rbDesviacionTipo.UseVisualStyleBackColor = True
        '
        'rbCertificado
        '
        Me.rbCertificado.AutoSize = True
        Me.rbCertificado.Location = New System.Drawing.Point(99, 34)
        Me.rbCertificado.Name = "rbCertificado"
        Me.rbCertificado.Size = New System.Drawing.Size(89, 17)
        Me.rbCertificado.TabIndex = 0
        Me.rbCertificado.Text = "% certificado"
        Me.rbCertificado.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.cbFontFamily)
        Me.GroupBox11.Controls.Add(Me.Label14)
        Me.GroupBox11.Controls.Add(Me.tbFontSize)
        Me.GroupBox11.Controls.Add(Me.Label13)
        Me.GroupBox11.Controls.Add(Me.btVisual)
        Me.GroupBox11.Location = New System.Drawing.Point(6, 265)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(390, 65)
        Me.GroupBox11.TabIndex = 3
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Visualización"
        '
        'cbFontFamily
        '
        Me.cbFontFamily.FormattingEnabled = True
        Me.cbFontFamily.Location = New System.Drawing.Point(147, 24)
        Me.cbFontFamily.Name = "cbFontFamily"
        Me.cbFontFamily.Size = New System.Drawing.Size(96, 21)
        Me.cbFontFamily.TabIndex = 13
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(100, 27)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(41, 13)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "Fuente"
        '
        'tbFontSize
        '
        Me.tbFontSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbFontSize.Location = New System.Drawing.Point(354, 25)
        Me.tbFontSize.Name = "tbFontSize"
        Me.tbFontSize.Size = New System.Drawing.Size(32, 21)
        Me.tbFontSize.TabIndex = 11
        Me.tbFontSize.Text = "18"
        Me.tbFontSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(258, 28)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(85, 13)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "Tamaño de letra"
        '
        'btVisual
        '
        Me.btVisual.Location = New System.Drawing.Point(12, 16)
        Me.btVisual.Name = "btVisual"
        Me.btVisual.Size = New System.Drawing.Size(76, 35)
        Me.btVisual.TabIndex = 4
        Me.btVisual.Text = "Disposición ventanas"
        Me.btVisual.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.btDefecto)
        Me.GroupBox10.Controls.Add(Me.tbAltoFila)
        Me.GroupBox10.Controls.Add(Me.Label12)
        Me.GroupBox10.Controls.Add(Me.cbRellenarVacios)
        Me.GroupBox10.Location = New System.Drawing.Point(6, 111)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(390, 56)
        Me.GroupBox10.TabIndex = 2
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Filas"
        '
        'btDefecto
        '
        Me.btDefecto.Location = New System.Drawing.Point(191, 5)
        Me.btDefecto.Name = "btDefecto"
        Me.btDefecto.Size = New System.Drawing.Size(86, 51)
        Me.btDefecto.TabIndex = 7
        Me.btDefecto.Text = "Restaurar valores por defecto"
        Me.btDefecto.UseVisualStyleBackColor = True
        '
        'tbAltoFila
        '
        Me.tbAltoFila.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbAltoFila.Location = New System.Drawing.Point(353, 20)
        Me.tbAltoFila.Name = "tbAltoFila"
        Me.tbAltoFila.Size = New System.Drawing.Size(32, 21)
        Me.tbAltoFila.TabIndex = 9
        Me.tbAltoFila.Text = "18"
        Me.tbAltoFila.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(285, 23)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Alto de fila"
        '
        'cbRellenarVacios
        '
        Me.cbRellenarVacios.Location = New System.Drawing.Point(12, 14)
        Me.cbRellenarVacios.Name = "cbRellenarVacios"
        Me.cbRellenarVacios.Size = New System.Drawing.Size(203, 33)
        Me.cbRellenarVacios.TabIndex = 0
        Me.cbRellenarVacios.Text = "Rellenar rejillas con filas vacías"
        Me.cbRellenarVacios.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.PictureBox6)
        Me.GroupBox2.Controls.Add(Me.PictureBox5)
        Me.GroupBox2.Controls.Add(Me.PictureBox4)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.PictureBox3)
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(390, 99)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Formato de celda de las partidas"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(247, 54)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(137, 31)
        Me.Label15.TabIndex = 13
        Me.Label15.Text = "Tiene observaciones y archivos adjuntos"
        '
        'PictureBox6
        '
        Me.PictureBox6.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.PictureBox6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox6.Location = New System.Drawing.Point(227, 52)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox6.TabIndex = 12
        Me.PictureBox6.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.BackColor = System.Drawing.Color.Turquoise
        Me.PictureBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox5.Location = New System.Drawing.Point(227, 35)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox5.TabIndex = 11
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.LightYellow
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Location = New System.Drawing.Point(227, 18)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox4.TabIndex = 10
        Me.PictureBox4.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(247, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(105, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Tiene observaciones"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(247, 37)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(121, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Tiene archivos adjuntos"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(91, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Partida"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(91, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Capítulo con subcapítulos"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(91, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(46, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Capítulo"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(16, 71)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(69, 19)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 2
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(16, 20)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(69, 19)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 46)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(69, 19)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'tpBusqueda
        '
        Me.tpBusqueda.Controls.Add(Me.GroupBox9)
        Me.tpBusqueda.Controls.Add(Me.GroupBox8)
        Me.tpBusqueda.Location = New System.Drawing.Point(4, 22)
        Me.tpBusqueda.Name = "tpBusqueda"
        Me.tpBusqueda.Padding = New System.Windows.Forms.Padding(3)
        Me.tpBusqueda.Size = New System.Drawing.Size(402, 336)
        Me.tpBusqueda.TabIndex = 1
        Me.tpBusqueda.Text = "Búsqueda"
        Me.tpBusqueda.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.cbCoincidirMayusculasMinisculas)
        Me.GroupBox9.Controls.Add(Me.cbPalabrasCompletas)
        Me.GroupBox9.Location = New System.Drawing.Point(3, 131)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(369, 69)
        Me.GroupBox9.TabIndex = 1
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Restricciones"
        '
        'cbCoincidirMayusculasMinisculas
        '
        Me.cbCoincidirMayusculasMinisculas.AutoSize = True
        Me.cbCoincidirMayusculasMinisculas.Location = New System.Drawing.Point(22, 43)
        Me.cbCoincidirMayusculasMinisculas.Name = "cbCoincidirMayusculasMinisculas"
        Me.cbCoincidirMayusculasMinisculas.Size = New System.Drawing.Size(187, 17)
        Me.cbCoincidirMayusculasMinisculas.TabIndex = 4
        Me.cbCoincidirMayusculasMinisculas.Text = "Coincidir mayúsculas y minúsculas"
        Me.cbCoincidirMayusculasMinisculas.UseVisualStyleBackColor = True
        '
        'cbPalabrasCompletas
        '
        Me.cbPalabrasCompletas.AutoSize = True
        Me.cbPalabrasCompletas.Location = New System.Drawing.Point(22, 20)
        Me.cbPalabrasCompletas.Name = "cbPalabrasCompletas"
        Me.cbPalabrasCompletas.Size = New System.Drawing.Size(141, 17)
        Me.cbPalabrasCompletas.TabIndex = 3
        Me.cbPalabrasCompletas.Text = "Sólo palabras completas"
        Me.cbPalabrasCompletas.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cbOcultarRepeticionesElementos)
        Me.GroupBox8.Controls.Add(Me.cbIncluirElementos)
        Me.GroupBox8.Controls.Add(Me.cbIncluirPartidas)
        Me.GroupBox8.Controls.Add(Me.cbIncluirCapitulos)
        Me.GroupBox8.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(369, 122)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Ámbito"
        '
        'cbOcultarRepeticionesElementos
        '
        Me.cbOcultarRepeticionesElementos.AutoSize = True
        Me.cbOcultarRepeticionesElementos.Checked = True
        Me.cbOcultarRepeticionesElementos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbOcultarRepeticionesElementos.Location = New System.Drawing.Point(39, 89)
        Me.cbOcultarRepeticionesElementos.Name = "cbOcultarRepeticionesElementos"
        Me.cbOcultarRepeticionesElementos.Size = New System.Drawing.Size(292, 17)
        Me.cbOcultarRepeticionesElementos.TabIndex = 6
        Me.cbOcultarRepeticionesElementos.Text = "Ocultar repeticiones en elementos de descomposiciones"
        Me.cbOcultarRepeticionesElementos.UseVisualStyleBackColor = True
        '
        'cbIncluirElementos
        '
        Me.cbIncluirElementos.AutoSize = True
        Me.cbIncluirElementos.Checked = True
        Me.cbIncluirElementos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbIncluirElementos.Location = New System.Drawing.Point(22, 66)
        Me.cbIncluirElementos.Name = "cbIncluirElementos"
        Me.cbIncluirElementos.Size = New System.Drawing.Size(210, 17)
        Me.cbIncluirElementos.TabIndex = 2
        Me.cbIncluirElementos.Text = "Incluir elementos de descomposiciones"
        Me.cbIncluirElementos.UseVisualStyleBackColor = True
        '
        'cbIncluirPartidas
        '
        Me.cbIncluirPartidas.AutoSize = True
        Me.cbIncluirPartidas.Checked = True
        Me.cbIncluirPartidas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbIncluirPartidas.Location = New System.Drawing.Point(22, 43)
        Me.cbIncluirPartidas.Name = "cbIncluirPartidas"
        Me.cbIncluirPartidas.Size = New System.Drawing.Size(97, 17)
        Me.cbIncluirPartidas.TabIndex = 1
        Me.cbIncluirPartidas.Text = "Incluir partidas"
        Me.cbIncluirPartidas.UseVisualStyleBackColor = True
        '
        'cbIncluirCapitulos
        '
        Me.cbIncluirCapitulos.AutoSize = True
        Me.cbIncluirCapitulos.Checked = True
        Me.cbIncluirCapitulos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbIncluirCapitulos.Location = New System.Drawing.Point(22, 20)
        Me.cbIncluirCapitulos.Name = "cbIncluirCapitulos"
        Me.cbIncluirCapitulos.Size = New System.Drawing.Size(100, 17)
        Me.cbIncluirCapitulos.TabIndex = 0
        Me.cbIncluirCapitulos.Text = "Incluir capítulos"
        Me.cbIncluirCapitulos.UseVisualStyleBackColor = True
        '
        'tpAjuste
        '
        Me.tpAjuste.Controls.Add(Me.GroupBox7)
        Me.tpAjuste.Controls.Add(Me.GroupBox6)
        Me.tpAjuste.Location = New System.Drawing.Point(4, 22)
        Me.tpAjuste.Name = "tpAjuste"
        Me.tpAjuste.Size = New System.Drawing.Size(402, 336)
        Me.tpAjuste.TabIndex = 2
        Me.tpAjuste.Text = "Ajuste del presupuesto"
        Me.tpAjuste.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cbUtilizarMaterialesAuxiliares)
        Me.GroupBox7.Location = New System.Drawing.Point(3, 158)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(369, 45)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Ajuste exacto"
        '
        'cbUtilizarMaterialesAuxiliares
        '
        Me.cbUtilizarMaterialesAuxiliares.AutoSize = True
        Me.cbUtilizarMaterialesAuxiliares.Checked = True
        Me.cbUtilizarMaterialesAuxiliares.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbUtilizarMaterialesAuxiliares.Location = New System.Drawing.Point(22, 20)
        Me.cbUtilizarMaterialesAuxiliares.Name = "cbUtilizarMaterialesAuxiliares"
        Me.cbUtilizarMaterialesAuxiliares.Size = New System.Drawing.Size(265, 17)
        Me.cbUtilizarMaterialesAuxiliares.TabIndex = 0
        Me.cbUtilizarMaterialesAuxiliares.Text = "Utilizar materiales auxiliares cuando sea necesario"
        Me.cbUtilizarMaterialesAuxiliares.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.tbMargenError)
        Me.GroupBox6.Controls.Add(Me.tbNumeroVueltas)
        Me.GroupBox6.Controls.Add(Me.Label5)
        Me.GroupBox6.Controls.Add(Me.Label4)
        Me.GroupBox6.Controls.Add(Me.Label3)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.rbElMejor)
        Me.GroupBox6.Controls.Add(Me.rbPorExceso)
        Me.GroupBox6.Controls.Add(Me.rbPorDefecto)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(369, 149)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Ajuste proporcional"
        '
        'tbMargenError
        '
        Me.tbMargenError.Location = New System.Drawing.Point(160, 121)
        Me.tbMargenError.Name = "tbMargenError"
        Me.tbMargenError.Size = New System.Drawing.Size(44, 21)
        Me.tbMargenError.TabIndex = 9
        Me.tbMargenError.Text = "0.01"
        Me.tbMargenError.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbNumeroVueltas
        '
        Me.tbNumeroVueltas.Location = New System.Drawing.Point(160, 99)
        Me.tbNumeroVueltas.Name = "tbNumeroVueltas"
        Me.tbNumeroVueltas.Size = New System.Drawing.Size(44, 21)
        Me.tbNumeroVueltas.TabIndex = 8
        Me.tbNumeroVueltas.Text = "3"
        Me.tbNumeroVueltas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(210, 124)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(18, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "%"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(43, 124)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Margen de error"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(43, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Número de vueltas"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(19, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Parámetros"
        '
        'rbElMejor
        '
        Me.rbElMejor.AutoSize = True
        Me.rbElMejor.Checked = True
        Me.rbElMejor.Location = New System.Drawing.Point(235, 42)
        Me.rbElMejor.Name = "rbElMejor"
        Me.rbElMejor.Size = New System.Drawing.Size(96, 17)
        Me.rbElMejor.TabIndex = 3
        Me.rbElMejor.TabStop = True
        Me.rbElMejor.Text = "El más cercano"
        Me.rbElMejor.UseVisualStyleBackColor = True
        '
        'rbPorExceso
        '
        Me.rbPorExceso.AutoSize = True
        Me.rbPorExceso.Location = New System.Drawing.Point(139, 42)
        Me.rbPorExceso.Name = "rbPorExceso"
        Me.rbPorExceso.Size = New System.Drawing.Size(78, 17)
        Me.rbPorExceso.TabIndex = 2
        Me.rbPorExceso.Text = "Por exceso"
        Me.rbPorExceso.UseVisualStyleBackColor = True
        '
        'rbPorDefecto
        '
        Me.rbPorDefecto.AutoSize = True
        Me.rbPorDefecto.Location = New System.Drawing.Point(43, 42)
        Me.rbPorDefecto.Name = "rbPorDefecto"
        Me.rbPorDefecto.Size = New System.Drawing.Size(81, 17)
        Me.rbPorDefecto.TabIndex = 1
        Me.rbPorDefecto.Text = "Por defecto"
        Me.rbPorDefecto.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(19, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tipo de ajuste"
        '
        'tpVarios
        '
        Me.tpVarios.Controls.Add(Me.GroupBox12)
        Me.tpVarios.Controls.Add(Me.GroupBox5)
        Me.tpVarios.Controls.Add(Me.GroupBox4)
        Me.tpVarios.Controls.Add(Me.GroupBox3)
        Me.tpVarios.Location = New System.Drawing.Point(4, 22)
        Me.tpVarios.Name = "tpVarios"
        Me.tpVarios.Size = New System.Drawing.Size(402, 336)
        Me.tpVarios.TabIndex = 3
        Me.tpVarios.Text = "Varios"
        Me.tpVarios.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.cbXML)
        Me.GroupBox12.Location = New System.Drawing.Point(6, 182)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(384, 43)
        Me.GroupBox12.TabIndex = 4
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Imprimir"
        '
        'cbXML
        '
        Me.cbXML.AutoSize = True
        Me.cbXML.Location = New System.Drawing.Point(17, 20)
        Me.cbXML.Name = "cbXML"
        Me.cbXML.Size = New System.Drawing.Size(134, 17)
        Me.cbXML.TabIndex = 3
        Me.cbXML.Text = "Utilizar como base XML"
        Me.cbXML.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cbRecuperarPartidasPerdidas)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 139)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(384, 43)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Importación BC3"
        '
        'cbRecuperarPartidasPerdidas
        '
        Me.cbRecuperarPartidasPerdidas.AutoSize = True
        Me.cbRecuperarPartidasPerdidas.Location = New System.Drawing.Point(17, 20)
        Me.cbRecuperarPartidasPerdidas.Name = "cbRecuperarPartidasPerdidas"
        Me.cbRecuperarPartidasPerdidas.Size = New System.Drawing.Size(162, 17)
        Me.cbRecuperarPartidasPerdidas.TabIndex = 3
        Me.cbRecuperarPartidasPerdidas.Text = "Recuperar partidas perdidas"
        Me.cbRecuperarPartidasPerdidas.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cbGuardarLive)
        Me.GroupBox4.Controls.Add(Me.cbTransferirArchivosAdjuntos)
        Me.GroupBox4.Controls.Add(Me.cbCopiarLineasMedicion)
        Me.GroupBox4.Controls.Add(Me.cbConfirmarEliminacion)
        Me.GroupBox4.Controls.Add(Me.cbConfirmarReemplazo)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(384, 136)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Edición del presupuesto"
        '
        'cbGuardarLive
        '
        Me.cbGuardarLive.AutoSize = True
        Me.cbGuardarLive.Location = New System.Drawing.Point(17, 112)
        Me.cbGuardarLive.Name = "cbGuardarLive"
        Me.cbGuardarLive.Size = New System.Drawing.Size(313, 17)
        Me.cbGuardarLive.TabIndex = 5
        Me.cbGuardarLive.Text = "Guardar presupuesto a petición del usuario (botón Guardar)"
        Me.cbGuardarLive.UseVisualStyleBackColor = True
        '
        'cbTransferirArchivosAdjuntos
        '
        Me.cbTransferirArchivosAdjuntos.AutoSize = True
        Me.cbTransferirArchivosAdjuntos.Location = New System.Drawing.Point(17, 89)
        Me.cbTransferirArchivosAdjuntos.Name = "cbTransferirArchivosAdjuntos"
        Me.cbTransferirArchivosAdjuntos.Size = New System.Drawing.Size(246, 17)
        Me.cbTransferirArchivosAdjuntos.TabIndex = 4
        Me.cbTransferirArchivosAdjuntos.Text = "Transferir archivos adjuntos al copiar partidas"
        Me.cbTransferirArchivosAdjuntos.UseVisualStyleBackColor = True
        '
        'cbCopiarLineasMedicion
        '
        Me.cbCopiarLineasMedicion.AutoSize = True
        Me.cbCopiarLineasMedicion.Location = New System.Drawing.Point(17, 66)
        Me.cbCopiarLineasMedicion.Name = "cbCopiarLineasMedicion"
        Me.cbCopiarLineasMedicion.Size = New System.Drawing.Size(247, 17)
        Me.cbCopiarLineasMedicion.TabIndex = 3
        Me.cbCopiarLineasMedicion.Text = "Copiar líneas en la opción ""Igual medición real"""
        Me.cbCopiarLineasMedicion.UseVisualStyleBackColor = True
        '
        'cbConfirmarEliminacion
        '
        Me.cbConfirmarEliminacion.AutoSize = True
        Me.cbConfirmarEliminacion.Location = New System.Drawing.Point(17, 43)
        Me.cbConfirmarEliminacion.Name = "cbConfirmarEliminacion"
        Me.cbConfirmarEliminacion.Size = New System.Drawing.Size(198, 17)
        Me.cbConfirmarEliminacion.TabIndex = 2
        Me.cbConfirmarEliminacion.Text = "Confirmar la eliminación de registros"
        Me.cbConfirmarEliminacion.UseVisualStyleBackColor = True
        '
        'cbConfirmarReemplazo
        '
        Me.cbConfirmarReemplazo.AutoSize = True
        Me.cbConfirmarReemplazo.Location = New System.Drawing.Point(17, 20)
        Me.cbConfirmarReemplazo.Name = "cbConfirmarReemplazo"
        Me.cbConfirmarReemplazo.Size = New System.Drawing.Size(190, 17)
        Me.cbConfirmarReemplazo.TabIndex = 1
        Me.cbConfirmarReemplazo.Text = "Confirmar el reemplazo de códigos"
        Me.cbConfirmarReemplazo.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbEnviarTodosAA)
        Me.GroupBox3.Controls.Add(Me.btDirDefecto)
        Me.GroupBox3.Controls.Add(Me.cbPredecirCodigo)
        Me.GroupBox3.Controls.Add(Me.cbRecordarUltimoDirectorio)
        Me.GroupBox3.Controls.Add(Me.cbMostrarMenuInicio)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 225)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(384, 108)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Miscelánea"
        '
        'cbEnviarTodosAA
        '
        Me.cbEnviarTodosAA.AutoSize = True
        Me.cbEnviarTodosAA.Location = New System.Drawing.Point(17, 80)
        Me.cbEnviarTodosAA.Name = "cbEnviarTodosAA"
        Me.cbEnviarTodosAA.Size = New System.Drawing.Size(302, 17)
        Me.cbEnviarTodosAA.TabIndex = 4
        Me.cbEnviarTodosAA.Text = "Enviar todos los adjuntos al añadir partidas desde la base"
        Me.cbEnviarTodosAA.UseVisualStyleBackColor = True
        '
        'btDirDefecto
        '
        Me.btDirDefecto.Location = New System.Drawing.Point(220, 35)
        Me.btDirDefecto.Name = "btDirDefecto"
        Me.btDirDefecto.Size = New System.Drawing.Size(130, 24)
        Me.btDirDefecto.TabIndex = 3
        Me.btDirDefecto.Text = "Directorio por defecto"
        Me.btDirDefecto.UseVisualStyleBackColor = True
        '
        'cbPredecirCodigo
        '
        Me.cbPredecirCodigo.AutoSize = True
        Me.cbPredecirCodigo.Location = New System.Drawing.Point(17, 60)
        Me.cbPredecirCodigo.Name = "cbPredecirCodigo"
        Me.cbPredecirCodigo.Size = New System.Drawing.Size(261, 17)
        Me.cbPredecirCodigo.TabIndex = 2
        Me.cbPredecirCodigo.Text = "Habilitar predición de código al introducir partidas"
        Me.cbPredecirCodigo.UseVisualStyleBackColor = True
        '
        'cbRecordarUltimoDirectorio
        '
        Me.cbRecordarUltimoDirectorio.AutoSize = True
        Me.cbRecordarUltimoDirectorio.Location = New System.Drawing.Point(17, 40)
        Me.cbRecordarUltimoDirectorio.Name = "cbRecordarUltimoDirectorio"
        Me.cbRecordarUltimoDirectorio.Size = New System.Drawing.Size(197, 17)
        Me.cbRecordarUltimoDirectorio.TabIndex = 1
        Me.cbRecordarUltimoDirectorio.Text = "Recordar el último directorio abierto"
        Me.cbRecordarUltimoDirectorio.UseVisualStyleBackColor = True
        '
        'cbMostrarMenuInicio
        '
        Me.cbMostrarMenuInicio.AutoSize = True
        Me.cbMostrarMenuInicio.Location = New System.Drawing.Point(17, 20)
        Me.cbMostrarMenuInicio.Name = "cbMostrarMenuInicio"
        Me.cbMostrarMenuInicio.Size = New System.Drawing.Size(245, 17)
        Me.cbMostrarMenuInicio.TabIndex = 0
        Me.cbMostrarMenuInicio.Text = "Mostrar el menú inicial al ejecutar el programa"
        Me.cbMostrarMenuInicio.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(230, 380)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(88, 25)
        Me.btCancelar.TabIndex = 4
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(101, 380)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(88, 25)
        Me.btAceptar.TabIndex = 3
        Me.btAceptar.Text = "Aceptar"
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'tpVer
        '
        Me.tpVer.Controls.Add(Me.GroupBox14)
        Me.tpVer.Controls.Add(Me.GroupBox13)
        Me.tpVer.Location = New System.Drawing.Point(4, 22)
        Me.tpVer.Name = "tpVer"
        Me.tpVer.Padding = New System.Windows.Forms.Padding(3)
        Me.tpVer.Size = New System.Drawing.Size(402, 336)
        Me.tpVer.TabIndex = 4
        Me.tpVer.Text = "Ver"
        Me.tpVer.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.cbRejillaDescomp)
        Me.GroupBox13.Controls.Add(Me.cbRejillaCertificaciones)
        Me.GroupBox13.Controls.Add(Me.cbRejillaMediciones)
        Me.GroupBox13.Location = New System.Drawing.Point(6, 180)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(390, 92)
        Me.GroupBox13.TabIndex = 0
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Rejillas a presentar al bajar de nivel en una partida"
        '
        'cbRejillaMediciones
        '
        Me.cbRejillaMediciones.AutoSize = True
        Me.cbRejillaMediciones.Checked = True
        Me.cbRejillaMediciones.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRejillaMediciones.Location = New System.Drawing.Point(21, 20)
        Me.cbRejillaMediciones.Name = "cbRejillaMediciones"
        Me.cbRejillaMediciones.Size = New System.Drawing.Size(146, 17)
        Me.cbRejillaMediciones.TabIndex = 3
        Me.cbRejillaMediciones.Text = "Mostrar rejilla mediciones"
        Me.cbRejillaMediciones.UseVisualStyleBackColor = True
        '
        'cbRejillaCertificaciones
        '
        Me.cbRejillaCertificaciones.AutoSize = True
        Me.cbRejillaCertificaciones.Checked = True
        Me.cbRejillaCertificaciones.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRejillaCertificaciones.Location = New System.Drawing.Point(21, 43)
        Me.cbRejillaCertificaciones.Name = "cbRejillaCertificaciones"
        Me.cbRejillaCertificaciones.Size = New System.Drawing.Size(162, 17)
        Me.cbRejillaCertificaciones.TabIndex = 4
        Me.cbRejillaCertificaciones.Text = "Mostrar rejilla certificaciones"
        Me.cbRejillaCertificaciones.UseVisualStyleBackColor = True
        '
        'cbRejillaDescomp
        '
        Me.cbRejillaDescomp.AutoSize = True
        Me.cbRejillaDescomp.Checked = True
        Me.cbRejillaDescomp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRejillaDescomp.Location = New System.Drawing.Point(21, 66)
        Me.cbRejillaDescomp.Name = "cbRejillaDescomp"
        Me.cbRejillaDescomp.Size = New System.Drawing.Size(168, 17)
        Me.cbRejillaDescomp.TabIndex = 5
        Me.cbRejillaDescomp.Text = "Mostrar rejilla descomposición"
        Me.cbRejillaDescomp.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label17)
        Me.GroupBox14.Controls.Add(Me.cbColumnaTipo)
        Me.GroupBox14.Controls.Add(Me.cbColumnaCertificado)
        Me.GroupBox14.Controls.Add(Me.cbColumnaReal)
        Me.GroupBox14.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(390, 124)
        Me.GroupBox14.TabIndex = 1
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Rejilla principal (partidas y capítulos/subcapítulos)"
        '
        'cbColumnaTipo
        '
        Me.cbColumnaTipo.AutoSize = True
        Me.cbColumnaTipo.Checked = True
        Me.cbColumnaTipo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbColumnaTipo.Location = New System.Drawing.Point(21, 66)
        Me.cbColumnaTipo.Name = "cbColumnaTipo"
        Me.cbColumnaTipo.Size = New System.Drawing.Size(306, 17)
        Me.cbColumnaTipo.TabIndex = 5
        Me.cbColumnaTipo.Text = "Mostrar columna de presupuesto tipo (certificado anterior)"
        Me.cbColumnaTipo.UseVisualStyleBackColor = True
        '
        'cbColumnaCertificado
        '
        Me.cbColumnaCertificado.AutoSize = True
        Me.cbColumnaCertificado.Checked = True
        Me.cbColumnaCertificado.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbColumnaCertificado.Location = New System.Drawing.Point(21, 43)
        Me.cbColumnaCertificado.Name = "cbColumnaCertificado"
        Me.cbColumnaCertificado.Size = New System.Drawing.Size(236, 17)
        Me.cbColumnaCertificado.TabIndex = 4
        Me.cbColumnaCertificado.Text = "Mostrar columna de presupuesto certificado"
        Me.cbColumnaCertificado.UseVisualStyleBackColor = True
        '
        'cbColumnaReal
        '
        Me.cbColumnaReal.AutoSize = True
        Me.cbColumnaReal.Checked = True
        Me.cbColumnaReal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbColumnaReal.Location = New System.Drawing.Point(21, 20)
        Me.cbColumnaReal.Name = "cbColumnaReal"
        Me.cbColumnaReal.Size = New System.Drawing.Size(204, 17)
        Me.cbColumnaReal.TabIndex = 3
        Me.cbColumnaReal.Text = "Mostrar columna de presupuesto real"
        Me.cbColumnaReal.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.ForeColor = System.Drawing.Color.Maroon
        Me.Label17.Location = New System.Drawing.Point(40, 90)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(301, 35)
        Me.Label17.TabIndex = 8
        Me.Label17.Text = "Esta configuración se aplicará sólo a presupuestos nuevos, para modificar la del " & _
    "presupuesto abierto utilice el menú Ver."
        '
        'frmConfigGral
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(433, 417)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btAceptar)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigGral"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones generales"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.tpPresent.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpBusqueda.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.tpAjuste.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.tpVarios.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tpVer.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpPresent As System.Windows.Forms.TabPage
    Friend WithEvents tpBusqueda As System.Windows.Forms.TabPage
    Friend WithEvents tpAjuste As System.Windows.Forms.TabPage
    Friend WithEvents tpVarios As System.Windows.Forms.TabPage
    Friend WithEvents cbMostrarMenuInicio As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAceptar As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cbRecordarUltimoDirectorio As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbConfirmarEliminacion As System.Windows.Forms.CheckBox
    Friend WithEvents cbConfirmarReemplazo As System.Windows.Forms.CheckBox
    Friend WithEvents cbRecuperarPartidasPerdidas As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cbUtilizarMaterialesAuxiliares As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rbElMejor As System.Windows.Forms.RadioButton
    Friend WithEvents rbPorExceso As System.Windows.Forms.RadioButton
    Friend WithEvents rbPorDefecto As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbMargenError As System.Windows.Forms.TextBox
    Friend WithEvents tbNumeroVueltas As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents cbIncluirElementos As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncluirPartidas As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncluirCapitulos As System.Windows.Forms.CheckBox
    Friend WithEvents cbCoincidirMayusculasMinisculas As System.Windows.Forms.CheckBox
    Friend WithEvents cbPalabrasCompletas As System.Windows.Forms.CheckBox
    Friend WithEvents cbOcultarRepeticionesElementos As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents cbRellenarVacios As System.Windows.Forms.CheckBox
    Friend WithEvents cbPredecirCodigo As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents btVisual As System.Windows.Forms.Button
    Friend WithEvents tbAltoFila As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tbFontSize As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cbFontFamily As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cbCopiarLineasMedicion As System.Windows.Forms.CheckBox
    Friend WithEvents cbTransferirArchivosAdjuntos As System.Windows.Forms.CheckBox
    Friend WithEvents btDirDefecto As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents cbXML As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents cbGuardarLive As System.Windows.Forms.CheckBox
    Friend WithEvents btDefecto As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbPresupuesto As System.Windows.Forms.RadioButton
    Friend WithEvents btEditarColumnas As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents rbDesviacionTipo As System.Windows.Forms.RadioButton
    Friend WithEvents rbCertificado As System.Windows.Forms.RadioButton
    Friend WithEvents cbEnviarTodosAA As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbPresupuestoPartidas As System.Windows.Forms.RadioButton
    Friend WithEvents rbDesviacionTipoPartidas As System.Windows.Forms.RadioButton
    Friend WithEvents rbCertificadoPartidas As System.Windows.Forms.RadioButton
    Friend WithEvents tpVer As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents cbRejillaDescomp As System.Windows.Forms.CheckBox
    Friend WithEvents cbRejillaCertificaciones As System.Windows.Forms.CheckBox
    Friend WithEvents cbRejillaMediciones As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents cbColumnaTipo As System.Windows.Forms.CheckBox
    Friend WithEvents cbColumnaCertificado As System.Windows.Forms.CheckBox
    Friend WithEvents cbColumnaReal As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
End Class
