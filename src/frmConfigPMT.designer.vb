Partial Class frmConfigPMT
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigPMT))
        Me.btAceptar = New System.Windows.Forms.Button()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.tmrProgress = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btAbrirCarpetaContenedora = New System.Windows.Forms.Button()
        Me.tbLeyendaCC = New System.Windows.Forms.TextBox()
        Me.tpVarios = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.tbNotaInferior0 = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.tbMascaraUnitarios = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cbEnviarAA = New System.Windows.Forms.CheckBox()
        Me.gbCertificaciones = New System.Windows.Forms.GroupBox()
        Me.tbNumCert = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gbOtrasOpciones = New System.Windows.Forms.GroupBox()
        Me.btEliminarTiempos = New System.Windows.Forms.Button()
        Me.btEliminarObservaciones = New System.Windows.Forms.Button()
        Me.gbUbicacion = New System.Windows.Forms.GroupBox()
        Me.tbUbicacion = New System.Windows.Forms.TextBox()
        Me.gbEdicion = New System.Windows.Forms.GroupBox()
        Me.ckPermitirMezclar = New System.Windows.Forms.CheckBox()
        Me.ckBasePrecios = New System.Windows.Forms.CheckBox()
        Me.tpCI = New System.Windows.Forms.TabPage()
        Me.gbOtros = New System.Windows.Forms.GroupBox()
        Me.tbRetencion = New System.Windows.Forms.TextBox()
        Me.lbRetencion = New System.Windows.Forms.Label()
        Me.tbBaja = New System.Windows.Forms.TextBox()
        Me.lbBAJA = New System.Windows.Forms.Label()
        Me.gbHonorarios = New System.Windows.Forms.GroupBox()
        Me.tbIH = New System.Windows.Forms.TextBox()
        Me.tbHDEO = New System.Windows.Forms.TextBox()
        Me.tbHDO = New System.Windows.Forms.TextBox()
        Me.tbHP = New System.Windows.Forms.TextBox()
        Me.lbIVAH = New System.Windows.Forms.Label()
        Me.lbHDEO = New System.Windows.Forms.Label()
        Me.lbHDO = New System.Windows.Forms.Label()
        Me.lbHP = New System.Windows.Forms.Label()
        Me.gbImpuestos = New System.Windows.Forms.GroupBox()
        Me.pbAyuda = New System.Windows.Forms.PictureBox()
        Me.tbIC = New System.Windows.Forms.TextBox()
        Me.lbIVA = New System.Windows.Forms.Label()
        Me.tbBI = New System.Windows.Forms.TextBox()
        Me.lbBI = New System.Windows.Forms.Label()
        Me.tbGG = New System.Windows.Forms.TextBox()
        Me.lbGG = New System.Windows.Forms.Label()
        Me.gbCI = New System.Windows.Forms.GroupBox()
        Me.btSelPEM = New System.Windows.Forms.Button()
        Me.tbCodigoCI = New System.Windows.Forms.TextBox()
        Me.btModificarCI = New System.Windows.Forms.Button()
        Me.btAplicarCI = New System.Windows.Forms.Button()
        Me.lbPorcentaje = New System.Windows.Forms.Label()
        Me.lbValor = New System.Windows.Forms.Label()
        Me.lbCodigo = New System.Windows.Forms.Label()
        Me.btEliminarCI = New System.Windows.Forms.Button()
        Me.btAñadirCI = New System.Windows.Forms.Button()
        Me.pbCI = New System.Windows.Forms.ProgressBar()
        Me.tbValorCI = New System.Windows.Forms.TextBox()
        Me.cbCodigoCI = New System.Windows.Forms.ComboBox()
        Me.tpOpcionesImpresion = New System.Windows.Forms.TabPage()
        Me.btDefinirLogo = New System.Windows.Forms.Button()
        Me.ckMostrarNulos = New System.Windows.Forms.CheckBox()
        Me.ckCodCap = New System.Windows.Forms.CheckBox()
        Me.gpPie = New System.Windows.Forms.GroupBox()
        Me.tbFecha = New System.Windows.Forms.TextBox()
        Me.gbCabecera = New System.Windows.Forms.GroupBox()
        Me.cbCab2 = New System.Windows.Forms.ComboBox()
        Me.cbCab1 = New System.Windows.Forms.ComboBox()
        Me.tcOpcionesPresupuesto = New System.Windows.Forms.TabControl()
        Me.tpCtrlCols = New System.Windows.Forms.TabPage()
        Me.GroupBox33 = New System.Windows.Forms.GroupBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.GroupBox32 = New System.Windows.Forms.GroupBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.tbCC4 = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.tbCC3 = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.tbCC2 = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.tbCC1 = New System.Windows.Forms.TextBox()
        Me.cbCC4 = New System.Windows.Forms.CheckBox()
        Me.cbCC3 = New System.Windows.Forms.CheckBox()
        Me.cbCC2 = New System.Windows.Forms.CheckBox()
        Me.cbCC1 = New System.Windows.Forms.CheckBox()
        Me.tpDecimales = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.tbDI = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.tbDEC = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tbDES = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tbDRS = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbDD = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tbDN = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbDS = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbDUO = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.gbCapitulos = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbDC = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.gbCIxPEM = New System.Windows.Forms.GroupBox()
        Me.rbPEM6 = New System.Windows.Forms.RadioButton()
        Me.rbPEM5 = New System.Windows.Forms.RadioButton()
        Me.rbPEM4 = New System.Windows.Forms.RadioButton()
        Me.rbPEM3 = New System.Windows.Forms.RadioButton()
        Me.rbPEM2 = New System.Windows.Forms.RadioButton()
        Me.rbPEM1 = New System.Windows.Forms.RadioButton()
        Me.tpPresent = New System.Windows.Forms.TabPage()
        Me.btDefecto = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbPresupuesto = New System.Windows.Forms.RadioButton()
        Me.btEditarColumnas = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rbDesviacionTipo = New System.Windows.Forms.RadioButton()
        Me.rbCertificado = New System.Windows.Forms.RadioButton()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.cbFontFamily = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbFontSize = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.btVisual = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.tbAltoFila = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cbRellenarVacios = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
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
        Me.tbColumnasControl = New System.Windows.Forms.TabPage()
        Me.ckLogoAll = New System.Windows.Forms.CheckBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.tpAjuste = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.cbUtilizarMaterialesAuxiliares = New System.Windows.Forms.CheckBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.tbMargenError = New System.Windows.Forms.TextBox()
        Me.tbNumeroVueltas = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.rbElMejor = New System.Windows.Forms.RadioButton()
        Me.rbPorExceso = New System.Windows.Forms.RadioButton()
        Me.rbPorDefecto = New System.Windows.Forms.RadioButton()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.btEliminarDatosControl = New System.Windows.Forms.Button()
        Me.tpVarios.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.gbCertificaciones.SuspendLayout()
        Me.gbOtrasOpciones.SuspendLayout()
        Me.gbUbicacion.SuspendLayout()
        Me.gbEdicion.SuspendLayout()
        Me.tpCI.SuspendLayout()
        Me.gbOtros.SuspendLayout()
        Me.gbHonorarios.SuspendLayout()
        Me.gbImpuestos.SuspendLayout()
        CType(Me.pbAyuda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbCI.SuspendLayout()
        Me.tpOpcionesImpresion.SuspendLayout()
        Me.gpPie.SuspendLayout()
        Me.gbCabecera.SuspendLayout()
        Me.tcOpcionesPresupuesto.SuspendLayout()
        Me.tpCtrlCols.SuspendLayout()
        Me.GroupBox33.SuspendLayout()
        Me.GroupBox32.SuspendLayout()
        Me.tpDecimales.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbCapitulos.SuspendLayout()
        Me.gbCIxPEM.SuspendLayout()
        Me.tpPresent.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpBusqueda.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.tbColumnasControl.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.tpAjuste.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.SuspendLayout()
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(259, 326)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(88, 25)
        Me.btAceptar.TabIndex = 1
        Me.btAceptar.Text = "Aceptar"
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(358, 326)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(88, 25)
        Me.btCancelar.TabIndex = 2
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'tmrProgress
        '
        Me.tmrProgress.Interval = 50
        '
        'btAbrirCarpetaContenedora
        '
        Me.btAbrirCarpetaContenedora.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btAbrirCarpetaContenedora.Location = New System.Drawing.Point(404, 19)
        Me.btAbrirCarpetaContenedora.Name = "btAbrirCarpetaContenedora"
        Me.btAbrirCarpetaContenedora.Size = New System.Drawing.Size(24, 20)
        Me.btAbrirCarpetaContenedora.TabIndex = 18
        Me.btAbrirCarpetaContenedora.Text = "..."
        Me.ToolTip1.SetToolTip(Me.btAbrirCarpetaContenedora, "Abrir carpeta contenedora")
        Me.btAbrirCarpetaContenedora.UseVisualStyleBackColor = True
        '
        'tbLeyendaCC
        '
        Me.tbLeyendaCC.BackColor = System.Drawing.SystemColors.Info
        Me.tbLeyendaCC.Location = New System.Drawing.Point(6, 20)
        Me.tbLeyendaCC.Multiline = True
        Me.tbLeyendaCC.Name = "tbLeyendaCC"
        Me.tbLeyendaCC.Size = New System.Drawing.Size(152, 215)
        Me.tbLeyendaCC.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.tbLeyendaCC, "Este texto aparecerá cuando se situe en los títulos de las columnas de control")
        '
        'tpVarios
        '
        Me.tpVarios.Controls.Add(Me.GroupBox5)
        Me.tpVarios.Controls.Add(Me.GroupBox4)
        Me.tpVarios.Controls.Add(Me.cbEnviarAA)
        Me.tpVarios.Controls.Add(Me.gbCertificaciones)
        Me.tpVarios.Controls.Add(Me.gbOtrasOpciones)
        Me.tpVarios.Controls.Add(Me.gbUbicacion)
        Me.tpVarios.Controls.Add(Me.gbEdicion)
        Me.tpVarios.Location = New System.Drawing.Point(4, 22)
        Me.tpVarios.Name = "tpVarios"
        Me.tpVarios.Size = New System.Drawing.Size(456, 282)
        Me.tpVarios.TabIndex = 2
        Me.tpVarios.Text = "Varios"
        Me.tpVarios.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tbNotaInferior0)
        Me.GroupBox5.Location = New System.Drawing.Point(268, 205)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(182, 51)
        Me.GroupBox5.TabIndex = 50
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Nota final"
        '
        'tbNotaInferior0
        '
        Me.tbNotaInferior0.AcceptsReturn = True
        Me.tbNotaInferior0.BackColor = System.Drawing.SystemColors.Window
        Me.tbNotaInferior0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbNotaInferior0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbNotaInferior0.Location = New System.Drawing.Point(18, 15)
        Me.tbNotaInferior0.MaxLength = 0
        Me.tbNotaInferior0.Multiline = True
        Me.tbNotaInferior0.Name = "tbNotaInferior0"
        Me.tbNotaInferior0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbNotaInferior0.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbNotaInferior0.Size = New System.Drawing.Size(158, 29)
        Me.tbNotaInferior0.TabIndex = 47
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.tbMascaraUnitarios)
        Me.GroupBox4.Controls.Add(Me.Label22)
        Me.GroupBox4.Location = New System.Drawing.Point(268, 162)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(182, 42)
        Me.GroupBox4.TabIndex = 49
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Capítulos unitarios"
        '
        'tbMascaraUnitarios
        '
        Me.tbMascaraUnitarios.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMascaraUnitarios.Location = New System.Drawing.Point(71, 16)
        Me.tbMascaraUnitarios.Name = "tbMascaraUnitarios"
        Me.tbMascaraUnitarios.Size = New System.Drawing.Size(105, 21)
        Me.tbMascaraUnitarios.TabIndex = 1
        Me.tbMascaraUnitarios.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(18, 19)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(47, 13)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Máscara"
        '
        'cbEnviarAA
        '
        Me.cbEnviarAA.AutoSize = True
        Me.cbEnviarAA.Location = New System.Drawing.Point(12, 262)
        Me.cbEnviarAA.Name = "cbEnviarAA"
        Me.cbEnviarAA.Size = New System.Drawing.Size(326, 17)
        Me.cbEnviarAA.TabIndex = 48
        Me.cbEnviarAA.Text = "Enviar archivos adjuntos al insertar partidas en el presupuesto"
        Me.cbEnviarAA.UseVisualStyleBackColor = True
        '
        'gbCertificaciones
        '
        Me.gbCertificaciones.Controls.Add(Me.tbNumCert)
        Me.gbCertificaciones.Controls.Add(Me.Label3)
        Me.gbCertificaciones.Location = New System.Drawing.Point(265, 6)
        Me.gbCertificaciones.Name = "gbCertificaciones"
        Me.gbCertificaciones.Size = New System.Drawing.Size(185, 91)
        Me.gbCertificaciones.TabIndex = 6
        Me.gbCertificaciones.TabStop = False
        Me.gbCertificaciones.Text = "Certificaciones"
        '
        'tbNumCert
        '
        Me.tbNumCert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbNumCert.Location = New System.Drawing.Point(57, 61)
        Me.tbNumCert.Name = "tbNumCert"
        Me.tbNumCert.Size = New System.Drawing.Size(66, 21)
        Me.tbNumCert.TabIndex = 1
        Me.tbNumCert.Text = "0"
        Me.tbNumCert.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(151, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Número de certificación actual"
        '
        'gbOtrasOpciones
        '
        Me.gbOtrasOpciones.Controls.Add(Me.btEliminarTiempos)
        Me.gbOtrasOpciones.Controls.Add(Me.btEliminarObservaciones)
        Me.gbOtrasOpciones.Location = New System.Drawing.Point(6, 162)
        Me.gbOtrasOpciones.Name = "gbOtrasOpciones"
        Me.gbOtrasOpciones.Size = New System.Drawing.Size(256, 94)
        Me.gbOtrasOpciones.TabIndex = 5
        Me.gbOtrasOpciones.TabStop = False
        Me.gbOtrasOpciones.Text = "Otras opciones"
        '
        'btEliminarTiempos
        '
        Me.btEliminarTiempos.Location = New System.Drawing.Point(137, 21)
        Me.btEliminarTiempos.Name = "btEliminarTiempos"
        Me.btEliminarTiempos.Size = New System.Drawing.Size(98, 52)
        Me.btEliminarTiempos.TabIndex = 5
        Me.btEliminarTiempos.Text = "Eliminar datos del plan de tiempos"
        Me.btEliminarTiempos.UseVisualStyleBackColor = True
        '
        'btEliminarObservaciones
        '
        Me.btEliminarObservaciones.Location = New System.Drawing.Point(27, 21)
        Me.btEliminarObservaciones.Name = "btEliminarObservaciones"
        Me.btEliminarObservaciones.Size = New System.Drawing.Size(99, 52)
        Me.btEliminarObservaciones.TabIndex = 2
        Me.btEliminarObservaciones.Text = "Eliminar todas las observaciones"
        Me.btEliminarObservaciones.UseVisualStyleBackColor = True
        '
        'gbUbicacion
        '
        Me.gbUbicacion.Controls.Add(Me.btAbrirCarpetaContenedora)
        Me.gbUbicacion.Controls.Add(Me.tbUbicacion)
        Me.gbUbicacion.Location = New System.Drawing.Point(6, 103)
        Me.gbUbicacion.Name = "gbUbicacion"
        Me.gbUbicacion.Size = New System.Drawing.Size(444, 53)
        Me.gbUbicacion.TabIndex = 1
        Me.gbUbicacion.TabStop = False
        Me.gbUbicacion.Text = "Ubicación del presupuesto"
        '
        'tbUbicacion
        '
        Me.tbUbicacion.AcceptsReturn = True
        Me.tbUbicacion.BackColor = System.Drawing.SystemColors.Highlight
        Me.tbUbicacion.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.tbUbicacion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbUbicacion.ForeColor = System.Drawing.Color.White
        Me.tbUbicacion.Location = New System.Drawing.Point(27, 19)
        Me.tbUbicacion.MaxLength = 0
        Me.tbUbicacion.Name = "tbUbicacion"
        Me.tbUbicacion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbUbicacion.Size = New System.Drawing.Size(371, 21)
        Me.tbUbicacion.TabIndex = 17
        Me.tbUbicacion.Text = "C:\DALRODEX\NORNEDOR\Presupuestos\"
        '
        'gbEdicion
        '
        Me.gbEdicion.Controls.Add(Me.ckPermitirMezclar)
        Me.gbEdicion.Controls.Add(Me.ckBasePrecios)
        Me.gbEdicion.Location = New System.Drawing.Point(6, 6)
        Me.gbEdicion.Name = "gbEdicion"
        Me.gbEdicion.Size = New System.Drawing.Size(253, 91)
        Me.gbEdicion.TabIndex = 0
        Me.gbEdicion.TabStop = False
        Me.gbEdicion.Text = "Edición del presupuesto"
        '
        'ckPermitirMezclar
        '
        Me.ckPermitirMezclar.AutoSize = True
        Me.ckPermitirMezclar.Location = New System.Drawing.Point(27, 42)
        Me.ckPermitirMezclar.Name = "ckPermitirMezclar"
        Me.ckPermitirMezclar.Size = New System.Drawing.Size(208, 17)
        Me.ckPermitirMezclar.TabIndex = 14
        Me.ckPermitirMezclar.Text = "Permitir mezclar capítulos con partidas"
        Me.ckPermitirMezclar.UseVisualStyleBackColor = True
        '
        'ckBasePrecios
        '
        Me.ckBasePrecios.AutoSize = True
        Me.ckBasePrecios.Location = New System.Drawing.Point(27, 19)
        Me.ckBasePrecios.Name = "ckBasePrecios"
        Me.ckBasePrecios.Size = New System.Drawing.Size(162, 17)
        Me.ckBasePrecios.TabIndex = 13
        Me.ckBasePrecios.Text = "Tratar como base de precios"
        Me.ckBasePrecios.UseVisualStyleBackColor = True
        '
        'tpCI
        '
        Me.tpCI.Controls.Add(Me.gbOtros)
        Me.tpCI.Controls.Add(Me.gbHonorarios)
        Me.tpCI.Controls.Add(Me.gbImpuestos)
        Me.tpCI.Controls.Add(Me.gbCI)
        Me.tpCI.Location = New System.Drawing.Point(4, 22)
        Me.tpCI.Name = "tpCI"
        Me.tpCI.Padding = New System.Windows.Forms.Padding(3)
        Me.tpCI.Size = New System.Drawing.Size(456, 282)
        Me.tpCI.TabIndex = 1
        Me.tpCI.Text = "Porcentajes"
        Me.tpCI.UseVisualStyleBackColor = True
        '
        'gbOtros
        '
        Me.gbOtros.Controls.Add(Me.tbRetencion)
        Me.gbOtros.Controls.Add(Me.lbRetencion)
        Me.gbOtros.Controls.Add(Me.tbBaja)
        Me.gbOtros.Controls.Add(Me.lbBAJA)
        Me.gbOtros.Location = New System.Drawing.Point(6, 221)
        Me.gbOtros.Name = "gbOtros"
        Me.gbOtros.Size = New System.Drawing.Size(444, 45)
        Me.gbOtros.TabIndex = 3
        Me.gbOtros.TabStop = False
        Me.gbOtros.Text = "Otros"
        '
        'tbRetencion
        '
        Me.tbRetencion.AcceptsReturn = True
        Me.tbRetencion.BackColor = System.Drawing.SystemColors.Window
        Me.tbRetencion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbRetencion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbRetencion.Location = New System.Drawing.Point(361, 19)
        Me.tbRetencion.MaxLength = 0
        Me.tbRetencion.Name = "tbRetencion"
        Me.tbRetencion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbRetencion.Size = New System.Drawing.Size(77, 21)
        Me.tbRetencion.TabIndex = 37
        Me.tbRetencion.Text = "0"
        Me.tbRetencion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbRetencion
        '
        Me.lbRetencion.AutoSize = True
        Me.lbRetencion.Location = New System.Drawing.Point(225, 22)
        Me.lbRetencion.Name = "lbRetencion"
        Me.lbRetencion.Size = New System.Drawing.Size(131, 13)
        Me.lbRetencion.TabIndex = 36
        Me.lbRetencion.Text = "Retención según contrato"
        '
        'tbBaja
        '
        Me.tbBaja.AcceptsReturn = True
        Me.tbBaja.BackColor = System.Drawing.SystemColors.Window
        Me.tbBaja.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbBaja.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbBaja.Location = New System.Drawing.Point(150, 19)
        Me.tbBaja.MaxLength = 0
        Me.tbBaja.Name = "tbBaja"
        Me.tbBaja.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbBaja.Size = New System.Drawing.Size(41, 21)
        Me.tbBaja.TabIndex = 35
        Me.tbBaja.Text = "0"
        Me.tbBaja.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbBAJA
        '
        Me.lbBAJA.AutoSize = True
        Me.lbBAJA.Location = New System.Drawing.Point(17, 22)
        Me.lbBAJA.Name = "lbBAJA"
        Me.lbBAJA.Size = New System.Drawing.Size(131, 13)
        Me.lbBAJA.TabIndex = 2
        Me.lbBAJA.Text = "Baja por adjudicación (%)"
        '
        'gbHonorarios
        '
        Me.gbHonorarios.Controls.Add(Me.tbIH)
        Me.gbHonorarios.Controls.Add(Me.tbHDEO)
        Me.gbHonorarios.Controls.Add(Me.tbHDO)
        Me.gbHonorarios.Controls.Add(Me.tbHP)
        Me.gbHonorarios.Controls.Add(Me.lbIVAH)
        Me.gbHonorarios.Controls.Add(Me.lbHDEO)
        Me.gbHonorarios.Controls.Add(Me.lbHDO)
        Me.gbHonorarios.Controls.Add(Me.lbHP)
        Me.gbHonorarios.Location = New System.Drawing.Point(210, 76)
        Me.gbHonorarios.Name = "gbHonorarios"
        Me.gbHonorarios.Size = New System.Drawing.Size(240, 139)
        Me.gbHonorarios.TabIndex = 2
        Me.gbHonorarios.TabStop = False
        Me.gbHonorarios.Text = "Honorarios técnicos"
        '
        'tbIH
        '
        Me.tbIH.AcceptsReturn = True
        Me.tbIH.BackColor = System.Drawing.SystemColors.Window
        Me.tbIH.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbIH.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbIH.Location = New System.Drawing.Point(193, 103)
        Me.tbIH.MaxLength = 0
        Me.tbIH.Name = "tbIH"
        Me.tbIH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbIH.Size = New System.Drawing.Size(41, 21)
        Me.tbIH.TabIndex = 33
        Me.tbIH.Text = "0"
        Me.tbIH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbHDEO
        '
        Me.tbHDEO.AcceptsReturn = True
        Me.tbHDEO.BackColor = System.Drawing.SystemColors.Window
        Me.tbHDEO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbHDEO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbHDEO.Location = New System.Drawing.Point(193, 76)
        Me.tbHDEO.MaxLength = 0
        Me.tbHDEO.Name = "tbHDEO"
        Me.tbHDEO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbHDEO.Size = New System.Drawing.Size(41, 21)
        Me.tbHDEO.TabIndex = 29
        Me.tbHDEO.Text = "0"
        Me.tbHDEO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbHDO
        '
        Me.tbHDO.AcceptsReturn = True
        Me.tbHDO.BackColor = System.Drawing.SystemColors.Window
        Me.tbHDO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbHDO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbHDO.Location = New System.Drawing.Point(193, 49)
        Me.tbHDO.MaxLength = 0
        Me.tbHDO.Name = "tbHDO"
        Me.tbHDO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbHDO.Size = New System.Drawing.Size(41, 21)
        Me.tbHDO.TabIndex = 28
        Me.tbHDO.Text = "0"
        Me.tbHDO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbHP
        '
        Me.tbHP.AcceptsReturn = True
        Me.tbHP.BackColor = System.Drawing.SystemColors.Window
        Me.tbHP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbHP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbHP.Location = New System.Drawing.Point(193, 22)
        Me.tbHP.MaxLength = 0
        Me.tbHP.Name = "tbHP"
        Me.tbHP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbHP.Size = New System.Drawing.Size(41, 21)
        Me.tbHP.TabIndex = 27
        Me.tbHP.Text = "0"
        Me.tbHP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbIVAH
        '
        Me.lbIVAH.AutoSize = True
        Me.lbIVAH.Location = New System.Drawing.Point(21, 106)
        Me.lbIVAH.Name = "lbIVAH"
        Me.lbIVAH.Size = New System.Drawing.Size(115, 13)
        Me.lbIVAH.TabIndex = 5
        Me.lbIVAH.Text = "IVA de honorarios (%)"
        '
        'lbHDEO
        '
        Me.lbHDEO.AutoSize = True
        Me.lbHDEO.Location = New System.Drawing.Point(21, 79)
        Me.lbHDEO.Name = "lbHDEO"
        Me.lbHDEO.Size = New System.Drawing.Size(175, 13)
        Me.lbHDEO.TabIndex = 4
        Me.lbHDEO.Text = "Dirección de ejecución de obra (%)"
        '
        'lbHDO
        '
        Me.lbHDO.AutoSize = True
        Me.lbHDO.Location = New System.Drawing.Point(21, 52)
        Me.lbHDO.Name = "lbHDO"
        Me.lbHDO.Size = New System.Drawing.Size(112, 13)
        Me.lbHDO.TabIndex = 3
        Me.lbHDO.Text = "Dirección de obra (%)"
        '
        'lbHP
        '
        Me.lbHP.AutoSize = True
        Me.lbHP.Location = New System.Drawing.Point(21, 25)
        Me.lbHP.Name = "lbHP"
        Me.lbHP.Size = New System.Drawing.Size(72, 13)
        Me.lbHP.TabIndex = 2
        Me.lbHP.Text = "Proyecto (%)"
        '
        'gbImpuestos
        '
        Me.gbImpuestos.Controls.Add(Me.pbAyuda)
        Me.gbImpuestos.Controls.Add(Me.tbIC)
        Me.gbImpuestos.Controls.Add(Me.lbIVA)
        Me.gbImpuestos.Controls.Add(Me.tbBI)
        Me.gbImpuestos.Controls.Add(Me.lbBI)
        Me.gbImpuestos.Controls.Add(Me.tbGG)
        Me.gbImpuestos.Controls.Add(Me.lbGG)
        Me.gbImpuestos.Location = New System.Drawing.Point(6, 76)
        Me.gbImpuestos.Name = "gbImpuestos"
        Me.gbImpuestos.Size = New System.Drawing.Size(198, 139)
        Me.gbImpuestos.TabIndex = 1
        Me.gbImpuestos.TabStop = False
        Me.gbImpuestos.Text = "Impuestos y gastos"
        '
        'pbAyuda
        '
        Me.pbAyuda.Image = CType(resources.GetObject("pbAyuda.Image"), System.Drawing.Image)
        Me.pbAyuda.Location = New System.Drawing.Point(1, 35)
        Me.pbAyuda.Name = "pbAyuda"
        Me.pbAyuda.Size = New System.Drawing.Size(18, 21)
        Me.pbAyuda.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbAyuda.TabIndex = 24
        Me.pbAyuda.TabStop = False
        '
        'tbIC
        '
        Me.tbIC.AcceptsReturn = True
        Me.tbIC.BackColor = System.Drawing.SystemColors.Window
        Me.tbIC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbIC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbIC.Location = New System.Drawing.Point(150, 76)
        Me.tbIC.MaxLength = 0
        Me.tbIC.Name = "tbIC"
        Me.tbIC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbIC.Size = New System.Drawing.Size(41, 21)
        Me.tbIC.TabIndex = 23
        Me.tbIC.Text = "0"
        Me.tbIC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbIVA
        '
        Me.lbIVA.AutoSize = True
        Me.lbIVA.Location = New System.Drawing.Point(17, 79)
        Me.lbIVA.Name = "lbIVA"
        Me.lbIVA.Size = New System.Drawing.Size(105, 13)
        Me.lbIVA.TabIndex = 22
        Me.lbIVA.Text = "IVA de contrata (%)"
        '
        'tbBI
        '
        Me.tbBI.AcceptsReturn = True
        Me.tbBI.BackColor = System.Drawing.SystemColors.Window
        Me.tbBI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbBI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbBI.Location = New System.Drawing.Point(150, 49)
        Me.tbBI.MaxLength = 0
        Me.tbBI.Name = "tbBI"
        Me.tbBI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbBI.Size = New System.Drawing.Size(41, 21)
        Me.tbBI.TabIndex = 21
        Me.tbBI.Text = "0"
        Me.tbBI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbBI
        '
        Me.lbBI.AutoSize = True
        Me.lbBI.Location = New System.Drawing.Point(17, 52)
        Me.lbBI.Name = "lbBI"
        Me.lbBI.Size = New System.Drawing.Size(118, 13)
        Me.lbBI.TabIndex = 20
        Me.lbBI.Text = "Beneficio industrial (%)"
        '
        'tbGG
        '
        Me.tbGG.AcceptsReturn = True
        Me.tbGG.BackColor = System.Drawing.SystemColors.Window
        Me.tbGG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbGG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbGG.Location = New System.Drawing.Point(150, 22)
        Me.tbGG.MaxLength = 0
        Me.tbGG.Name = "tbGG"
        Me.tbGG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbGG.Size = New System.Drawing.Size(41, 21)
        Me.tbGG.TabIndex = 19
        Me.tbGG.Text = "0"
        Me.tbGG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbGG
        '
        Me.lbGG.AutoSize = True
        Me.lbGG.Location = New System.Drawing.Point(17, 25)
        Me.lbGG.Name = "lbGG"
        Me.lbGG.Size = New System.Drawing.Size(112, 13)
        Me.lbGG.TabIndex = 1
        Me.lbGG.Text = "Gastos generales (%)"
        '
        'gbCI
        '
        Me.gbCI.Controls.Add(Me.btSelPEM)
        Me.gbCI.Controls.Add(Me.tbCodigoCI)
        Me.gbCI.Controls.Add(Me.btModificarCI)
        Me.gbCI.Controls.Add(Me.btAplicarCI)
        Me.gbCI.Controls.Add(Me.lbPorcentaje)
        Me.gbCI.Controls.Add(Me.lbValor)
        Me.gbCI.Controls.Add(Me.lbCodigo)
        Me.gbCI.Controls.Add(Me.btEliminarCI)
        Me.gbCI.Controls.Add(Me.btAñadirCI)
        Me.gbCI.Controls.Add(Me.pbCI)
        Me.gbCI.Controls.Add(Me.tbValorCI)
        Me.gbCI.Controls.Add(Me.cbCodigoCI)
        Me.gbCI.Location = New System.Drawing.Point(6, 6)
        Me.gbCI.Name = "gbCI"
        Me.gbCI.Size = New System.Drawing.Size(444, 64)
        Me.gbCI.TabIndex = 0
        Me.gbCI.TabStop = False
        Me.gbCI.Text = "Costes indirectos"
        '
        'btSelPEM
        '
        Me.btSelPEM.Location = New System.Drawing.Point(199, 36)
        Me.btSelPEM.Name = "btSelPEM"
        Me.btSelPEM.Size = New System.Drawing.Size(239, 25)
        Me.btSelPEM.TabIndex = 22
        Me.btSelPEM.Text = "Seleccionar según el tipo de vivienda"
        Me.btSelPEM.UseVisualStyleBackColor = True
        '
        'tbCodigoCI
        '
        Me.tbCodigoCI.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.tbCodigoCI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbCodigoCI.Enabled = False
        Me.tbCodigoCI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbCodigoCI.Location = New System.Drawing.Point(43, 37)
        Me.tbCodigoCI.MaxLength = 0
        Me.tbCodigoCI.Name = "tbCodigoCI"
        Me.tbCodigoCI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbCodigoCI.Size = New System.Drawing.Size(59, 21)
        Me.tbCodigoCI.TabIndex = 5
        Me.tbCodigoCI.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btModificarCI
        '
        Me.btModificarCI.Location = New System.Drawing.Point(283, 10)
        Me.btModificarCI.Name = "btModificarCI"
        Me.btModificarCI.Size = New System.Drawing.Size(72, 25)
        Me.btModificarCI.TabIndex = 21
        Me.btModificarCI.Text = "Modificar"
        Me.btModificarCI.UseVisualStyleBackColor = True
        '
        'btAplicarCI
        '
        Me.btAplicarCI.Location = New System.Drawing.Point(268, 23)
        Me.btAplicarCI.Name = "btAplicarCI"
        Me.btAplicarCI.Size = New System.Drawing.Size(101, 35)
        Me.btAplicarCI.TabIndex = 20
        Me.btAplicarCI.Text = "Aplicar"
        Me.btAplicarCI.UseVisualStyleBackColor = True
        '
        'lbPorcentaje
        '
        Me.lbPorcentaje.AutoSize = True
        Me.lbPorcentaje.Location = New System.Drawing.Point(178, 40)
        Me.lbPorcentaje.Name = "lbPorcentaje"
        Me.lbPorcentaje.Size = New System.Drawing.Size(18, 13)
        Me.lbPorcentaje.TabIndex = 19
        Me.lbPorcentaje.Text = "%"
        '
        'lbValor
        '
        Me.lbValor.AutoSize = True
        Me.lbValor.Location = New System.Drawing.Point(137, 21)
        Me.lbValor.Name = "lbValor"
        Me.lbValor.Size = New System.Drawing.Size(31, 13)
        Me.lbValor.TabIndex = 18
        Me.lbValor.Text = "Valor"
        '
        'lbCodigo
        '
        Me.lbCodigo.AutoSize = True
        Me.lbCodigo.Location = New System.Drawing.Point(52, 21)
        Me.lbCodigo.Name = "lbCodigo"
        Me.lbCodigo.Size = New System.Drawing.Size(40, 13)
        Me.lbCodigo.TabIndex = 17
        Me.lbCodigo.Text = "Código"
        '
        'btEliminarCI
        '
        Me.btEliminarCI.Location = New System.Drawing.Point(366, 10)
        Me.btEliminarCI.Name = "btEliminarCI"
        Me.btEliminarCI.Size = New System.Drawing.Size(72, 24)
        Me.btEliminarCI.TabIndex = 16
        Me.btEliminarCI.Text = "Eliminar"
        Me.btEliminarCI.UseVisualStyleBackColor = True
        '
        'btAñadirCI
        '
        Me.btAñadirCI.Location = New System.Drawing.Point(199, 10)
        Me.btAñadirCI.Name = "btAñadirCI"
        Me.btAñadirCI.Size = New System.Drawing.Size(72, 25)
        Me.btAñadirCI.TabIndex = 14
        Me.btAñadirCI.Text = "Añadir"
        Me.btAñadirCI.UseVisualStyleBackColor = True
        '
        'pbCI
        '
        Me.pbCI.Location = New System.Drawing.Point(204, 21)
        Me.pbCI.Name = "pbCI"
        Me.pbCI.Size = New System.Drawing.Size(229, 32)
        Me.pbCI.TabIndex = 13
        Me.pbCI.Visible = False
        '
        'tbValorCI
        '
        Me.tbValorCI.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.tbValorCI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbValorCI.Enabled = False
        Me.tbValorCI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbValorCI.Location = New System.Drawing.Point(128, 37)
        Me.tbValorCI.MaxLength = 0
        Me.tbValorCI.Name = "tbValorCI"
        Me.tbValorCI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbValorCI.Size = New System.Drawing.Size(49, 21)
        Me.tbValorCI.TabIndex = 12
        Me.tbValorCI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbCodigoCI
        '
        Me.cbCodigoCI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCodigoCI.FormattingEnabled = True
        Me.cbCodigoCI.Location = New System.Drawing.Point(24, 37)
        Me.cbCodigoCI.Name = "cbCodigoCI"
        Me.cbCodigoCI.Size = New System.Drawing.Size(98, 21)
        Me.cbCodigoCI.TabIndex = 0
        '
        'tpOpcionesImpresion
        '
        Me.tpOpcionesImpresion.Controls.Add(Me.btDefinirLogo)
        Me.tpOpcionesImpresion.Controls.Add(Me.ckMostrarNulos)
        Me.tpOpcionesImpresion.Controls.Add(Me.ckCodCap)
        Me.tpOpcionesImpresion.Controls.Add(Me.gpPie)
        Me.tpOpcionesImpresion.Controls.Add(Me.gbCabecera)
        Me.tpOpcionesImpresion.Location = New System.Drawing.Point(4, 22)
        Me.tpOpcionesImpresion.Name = "tpOpcionesImpresion"
        Me.tpOpcionesImpresion.Padding = New System.Windows.Forms.Padding(3)
        Me.tpOpcionesImpresion.Size = New System.Drawing.Size(456, 282)
        Me.tpOpcionesImpresion.TabIndex = 0
        Me.tpOpcionesImpresion.Text = "Opciones de impresión"
        Me.tpOpcionesImpresion.UseVisualStyleBackColor = True
        '
        'btDefinirLogo
        '
        Me.btDefinirLogo.Location = New System.Drawing.Point(6, 150)
        Me.btDefinirLogo.Name = "btDefinirLogo"
        Me.btDefinirLogo.Size = New System.Drawing.Size(119, 25)
        Me.btDefinirLogo.TabIndex = 0
        Me.btDefinirLogo.Text = "Definir logotipo ..."
        Me.btDefinirLogo.UseVisualStyleBackColor = True
        '
        'ckMostrarNulos
        '
        Me.ckMostrarNulos.AutoSize = True
        Me.ckMostrarNulos.Location = New System.Drawing.Point(8, 204)
        Me.ckMostrarNulos.Name = "ckMostrarNulos"
        Me.ckMostrarNulos.Size = New System.Drawing.Size(197, 17)
        Me.ckMostrarNulos.TabIndex = 12
        Me.ckMostrarNulos.Text = "Mostrar conceptos con importe nulo"
        Me.ckMostrarNulos.UseVisualStyleBackColor = True
        '
        'ckCodCap
        '
        Me.ckCodCap.AutoSize = True
        Me.ckCodCap.Location = New System.Drawing.Point(8, 181)
        Me.ckCodCap.Name = "ckCodCap"
        Me.ckCodCap.Size = New System.Drawing.Size(216, 17)
        Me.ckCodCap.TabIndex = 11
        Me.ckCodCap.Text = "Codificación con capítulos (nº de orden)"
        Me.ckCodCap.UseVisualStyleBackColor = True
        '
        'gpPie
        '
        Me.gpPie.Controls.Add(Me.tbFecha)
        Me.gpPie.Location = New System.Drawing.Point(6, 88)
        Me.gpPie.Name = "gpPie"
        Me.gpPie.Size = New System.Drawing.Size(444, 56)
        Me.gpPie.TabIndex = 10
        Me.gpPie.TabStop = False
        Me.gpPie.Text = "Pie de página (lugar y fecha)"
        '
        'tbFecha
        '
        Me.tbFecha.AcceptsReturn = True
        Me.tbFecha.BackColor = System.Drawing.SystemColors.Window
        Me.tbFecha.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbFecha.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbFecha.Location = New System.Drawing.Point(24, 19)
        Me.tbFecha.MaxLength = 0
        Me.tbFecha.Name = "tbFecha"
        Me.tbFecha.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbFecha.Size = New System.Drawing.Size(401, 21)
        Me.tbFecha.TabIndex = 10
        '
        'gbCabecera
        '
        Me.gbCabecera.Controls.Add(Me.cbCab2)
        Me.gbCabecera.Controls.Add(Me.cbCab1)
        Me.gbCabecera.Location = New System.Drawing.Point(6, 6)
        Me.gbCabecera.Name = "gbCabecera"
        Me.gbCabecera.Size = New System.Drawing.Size(444, 76)
        Me.gbCabecera.TabIndex = 8
        Me.gbCabecera.TabStop = False
        Me.gbCabecera.Text = "Cabecera"
        '
        'cbCab2
        '
        Me.cbCab2.BackColor = System.Drawing.SystemColors.Window
        Me.cbCab2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbCab2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cbCab2.Location = New System.Drawing.Point(24, 46)
        Me.cbCab2.Name = "cbCab2"
        Me.cbCab2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbCab2.Size = New System.Drawing.Size(401, 21)
        Me.cbCab2.TabIndex = 7
        '
        'cbCab1
        '
        Me.cbCab1.BackColor = System.Drawing.SystemColors.Window
        Me.cbCab1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbCab1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cbCab1.Location = New System.Drawing.Point(24, 19)
        Me.cbCab1.Name = "cbCab1"
        Me.cbCab1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbCab1.Size = New System.Drawing.Size(401, 21)
        Me.cbCab1.TabIndex = 6
        '
        'tcOpcionesPresupuesto
        '
        Me.tcOpcionesPresupuesto.Controls.Add(Me.tpOpcionesImpresion)
        Me.tcOpcionesPresupuesto.Controls.Add(Me.tpCtrlCols)
        Me.tcOpcionesPresupuesto.Controls.Add(Me.tpCI)
        Me.tcOpcionesPresupuesto.Controls.Add(Me.tpDecimales)
        Me.tcOpcionesPresupuesto.Controls.Add(Me.tpVarios)
        Me.tcOpcionesPresupuesto.Location = New System.Drawing.Point(12, 12)
        Me.tcOpcionesPresupuesto.Name = "tcOpcionesPresupuesto"
        Me.tcOpcionesPresupuesto.SelectedIndex = 0
        Me.tcOpcionesPresupuesto.Size = New System.Drawing.Size(464, 308)
        Me.tcOpcionesPresupuesto.TabIndex = 0
        '
        'tpCtrlCols
        '
        Me.tpCtrlCols.Controls.Add(Me.btEliminarDatosControl)
        Me.tpCtrlCols.Controls.Add(Me.GroupBox33)
        Me.tpCtrlCols.Controls.Add(Me.Label61)
        Me.tpCtrlCols.Controls.Add(Me.GroupBox32)
        Me.tpCtrlCols.Location = New System.Drawing.Point(4, 22)
        Me.tpCtrlCols.Name = "tpCtrlCols"
        Me.tpCtrlCols.Padding = New System.Windows.Forms.Padding(3)
        Me.tpCtrlCols.Size = New System.Drawing.Size(456, 282)
        Me.tpCtrlCols.TabIndex = 4
        Me.tpCtrlCols.Text = "Columnas de control"
        Me.tpCtrlCols.UseVisualStyleBackColor = True
        '
        'GroupBox33
        '
        Me.GroupBox33.Controls.Add(Me.tbLeyendaCC)
        Me.GroupBox33.Location = New System.Drawing.Point(272, 33)
        Me.GroupBox33.Name = "GroupBox33"
        Me.GroupBox33.Size = New System.Drawing.Size(165, 243)
        Me.GroupBox33.TabIndex = 5
        Me.GroupBox33.TabStop = False
        Me.GroupBox33.Text = "Leyenda"
        '
        'Label61
        '
        Me.Label61.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label61.Location = New System.Drawing.Point(13, 10)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(298, 16)
        Me.Label61.TabIndex = 4
        Me.Label61.Text = "Indique que columnas desea mostrar y que título llevarán. "
        '
        'GroupBox32
        '
        Me.GroupBox32.Controls.Add(Me.Label62)
        Me.GroupBox32.Controls.Add(Me.tbCC4)
        Me.GroupBox32.Controls.Add(Me.Label63)
        Me.GroupBox32.Controls.Add(Me.tbCC3)
        Me.GroupBox32.Controls.Add(Me.Label64)
        Me.GroupBox32.Controls.Add(Me.tbCC2)
        Me.GroupBox32.Controls.Add(Me.Label65)
        Me.GroupBox32.Controls.Add(Me.tbCC1)
        Me.GroupBox32.Controls.Add(Me.cbCC4)
        Me.GroupBox32.Controls.Add(Me.cbCC3)
        Me.GroupBox32.Controls.Add(Me.cbCC2)
        Me.GroupBox32.Controls.Add(Me.cbCC1)
        Me.GroupBox32.Location = New System.Drawing.Point(16, 29)
        Me.GroupBox32.Name = "GroupBox32"
        Me.GroupBox32.Size = New System.Drawing.Size(238, 204)
        Me.GroupBox32.TabIndex = 3
        Me.GroupBox32.TabStop = False
        Me.GroupBox32.Text = "Columnas de control del presupuesto"
        '
        'Label62
        '
        Me.Label62.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label62.Location = New System.Drawing.Point(37, 170)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(39, 18)
        Me.Label62.TabIndex = 11
        Me.Label62.Text = "Título"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbCC4
        '
        Me.tbCC4.Location = New System.Drawing.Point(82, 167)
        Me.tbCC4.Name = "tbCC4"
        Me.tbCC4.Size = New System.Drawing.Size(139, 21)
        Me.tbCC4.TabIndex = 10
        '
        'Label63
        '
        Me.Label63.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label63.Location = New System.Drawing.Point(37, 126)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(39, 18)
        Me.Label63.TabIndex = 9
        Me.Label63.Text = "Título"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbCC3
        '
        Me.tbCC3.Location = New System.Drawing.Point(82, 123)
        Me.tbCC3.Name = "tbCC3"
        Me.tbCC3.Size = New System.Drawing.Size(139, 21)
        Me.tbCC3.TabIndex = 8
        '
        'Label64
        '
        Me.Label64.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label64.Location = New System.Drawing.Point(37, 80)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(39, 18)
        Me.Label64.TabIndex = 7
        Me.Label64.Text = "Título"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbCC2
        '
        Me.tbCC2.Location = New System.Drawing.Point(82, 77)
        Me.tbCC2.Name = "tbCC2"
        Me.tbCC2.Size = New System.Drawing.Size(139, 21)
        Me.tbCC2.TabIndex = 6
        '
        'Label65
        '
        Me.Label65.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label65.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label65.Location = New System.Drawing.Point(37, 39)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(39, 18)
        Me.Label65.TabIndex = 5
        Me.Label65.Text = "Título"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbCC1
        '
        Me.tbCC1.Location = New System.Drawing.Point(82, 36)
        Me.tbCC1.Name = "tbCC1"
        Me.tbCC1.Size = New System.Drawing.Size(139, 21)
        Me.tbCC1.TabIndex = 4
        '
        'cbCC4
        '
        Me.cbCC4.AutoSize = True
        Me.cbCC4.Location = New System.Drawing.Point(19, 150)
        Me.cbCC4.Name = "cbCC4"
        Me.cbCC4.Size = New System.Drawing.Size(76, 17)
        Me.cbCC4.TabIndex = 3
        Me.cbCC4.Text = "Columna 4"
        Me.cbCC4.UseVisualStyleBackColor = True
        '
        'cbCC3
        '
        Me.cbCC3.AutoSize = True
        Me.cbCC3.Location = New System.Drawing.Point(19, 104)
        Me.cbCC3.Name = "cbCC3"
        Me.cbCC3.Size = New System.Drawing.Size(76, 17)
        Me.cbCC3.TabIndex = 2
        Me.cbCC3.Text = "Columna 3"
        Me.cbCC3.UseVisualStyleBackColor = True
        '
        'cbCC2
        '
        Me.cbCC2.AutoSize = True
        Me.cbCC2.Location = New System.Drawing.Point(19, 63)
        Me.cbCC2.Name = "cbCC2"
        Me.cbCC2.Size = New System.Drawing.Size(76, 17)
        Me.cbCC2.TabIndex = 1
        Me.cbCC2.Text = "Columna 2"
        Me.cbCC2.UseVisualStyleBackColor = True
        '
        'cbCC1
        '
        Me.cbCC1.AutoSize = True
        Me.cbCC1.Location = New System.Drawing.Point(19, 22)
        Me.cbCC1.Name = "cbCC1"
        Me.cbCC1.Size = New System.Drawing.Size(76, 17)
        Me.cbCC1.TabIndex = 0
        Me.cbCC1.Text = "Columna 1"
        Me.cbCC1.UseVisualStyleBackColor = True
        '
        'tpDecimales
        '
        Me.tpDecimales.Controls.Add(Me.GroupBox3)
        Me.tpDecimales.Controls.Add(Me.GroupBox2)
        Me.tpDecimales.Controls.Add(Me.GroupBox1)
        Me.tpDecimales.Controls.Add(Me.gbCapitulos)
        Me.tpDecimales.Location = New System.Drawing.Point(4, 22)
        Me.tpDecimales.Name = "tpDecimales"
        Me.tpDecimales.Size = New System.Drawing.Size(456, 282)
        Me.tpDecimales.TabIndex = 3
        Me.tpDecimales.Text = "Decimales"
        Me.tpDecimales.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.tbDI)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.tbDEC)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.tbDES)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.tbDRS)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 172)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(447, 109)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "DESCOMPOSICIÓN DE PRECIOS"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ForeColor = System.Drawing.Color.Gray
        Me.Label20.Location = New System.Drawing.Point(408, 86)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(18, 13)
        Me.Label20.TabIndex = 11
        Me.Label20.Text = "DI"
        '
        'tbDI
        '
        Me.tbDI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDI.Location = New System.Drawing.Point(336, 83)
        Me.tbDI.Name = "tbDI"
        Me.tbDI.Size = New System.Drawing.Size(66, 21)
        Me.tbDI.TabIndex = 10
        Me.tbDI.Text = "2"
        Me.tbDI.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(19, 86)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(50, 13)
        Me.Label21.TabIndex = 9
        Me.Label21.Text = "Importes"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.Gray
        Me.Label18.Location = New System.Drawing.Point(408, 63)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(27, 13)
        Me.Label18.TabIndex = 8
        Me.Label18.Text = "DEC"
        '
        'tbDEC
        '
        Me.tbDEC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDEC.Location = New System.Drawing.Point(336, 60)
        Me.tbDEC.Name = "tbDEC"
        Me.tbDEC.Size = New System.Drawing.Size(66, 21)
        Me.tbDEC.TabIndex = 7
        Me.tbDEC.Text = "2"
        Me.tbDEC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(19, 64)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(187, 13)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "Precio unitario elementos compuestos"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Gray
        Me.Label14.Location = New System.Drawing.Point(408, 40)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(26, 13)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "DES"
        '
        'tbDES
        '
        Me.tbDES.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDES.Location = New System.Drawing.Point(336, 37)
        Me.tbDES.Name = "tbDES"
        Me.tbDES.Size = New System.Drawing.Size(66, 21)
        Me.tbDES.TabIndex = 4
        Me.tbDES.Text = "2"
        Me.tbDES.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(19, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(164, 13)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Precio unitario elementos simples"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Gray
        Me.Label16.Location = New System.Drawing.Point(408, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(27, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "DRS"
        '
        'tbDRS
        '
        Me.tbDRS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDRS.Location = New System.Drawing.Point(336, 14)
        Me.tbDRS.Name = "tbDRS"
        Me.tbDRS.Size = New System.Drawing.Size(66, 21)
        Me.tbDRS.TabIndex = 1
        Me.tbDRS.Text = "3"
        Me.tbDRS.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(19, 19)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(117, 13)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Cantidad (rendimiento)"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.tbDD)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.tbDN)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 109)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(447, 63)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "LÍNEAS DE MEDICIÓN / CERTIFICACIÓN"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Gray
        Me.Label10.Location = New System.Drawing.Point(408, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(21, 13)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "DD"
        '
        'tbDD
        '
        Me.tbDD.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDD.Location = New System.Drawing.Point(336, 37)
        Me.tbDD.Name = "tbDD"
        Me.tbDD.Size = New System.Drawing.Size(66, 21)
        Me.tbDD.TabIndex = 4
        Me.tbDD.Text = "2"
        Me.tbDD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(19, 40)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(137, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "Longitud / Anchura / Altura"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Gray
        Me.Label12.Location = New System.Drawing.Point(408, 17)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(21, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "DN"
        '
        'tbDN
        '
        Me.tbDN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDN.Location = New System.Drawing.Point(336, 14)
        Me.tbDN.Name = "tbDN"
        Me.tbDN.Size = New System.Drawing.Size(66, 21)
        Me.tbDN.TabIndex = 1
        Me.tbDN.Text = "2"
        Me.tbDN.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(19, 19)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(51, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Unidades"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.tbDS)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.tbDUO)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(447, 63)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "PARTIDAS"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Gray
        Me.Label8.Location = New System.Drawing.Point(408, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(20, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "DS"
        '
        'tbDS
        '
        Me.tbDS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDS.Location = New System.Drawing.Point(336, 37)
        Me.tbDS.Name = "tbDS"
        Me.tbDS.Size = New System.Drawing.Size(66, 21)
        Me.tbDS.TabIndex = 4
        Me.tbDS.Text = "2"
        Me.tbDS.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(19, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(172, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Cantidades (real, certificado, tipo)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Gray
        Me.Label6.Location = New System.Drawing.Point(408, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "DUO"
        '
        'tbDUO
        '
        Me.tbDUO.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDUO.Location = New System.Drawing.Point(336, 14)
        Me.tbDUO.Name = "tbDUO"
        Me.tbDUO.Size = New System.Drawing.Size(66, 21)
        Me.tbDUO.TabIndex = 1
        Me.tbDUO.Text = "2"
        Me.tbDUO.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(19, 19)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Precio final"
        '
        'gbCapitulos
        '
        Me.gbCapitulos.Controls.Add(Me.Label5)
        Me.gbCapitulos.Controls.Add(Me.tbDC)
        Me.gbCapitulos.Controls.Add(Me.Label4)
        Me.gbCapitulos.Location = New System.Drawing.Point(6, 6)
        Me.gbCapitulos.Name = "gbCapitulos"
        Me.gbCapitulos.Size = New System.Drawing.Size(447, 40)
        Me.gbCapitulos.TabIndex = 7
        Me.gbCapitulos.TabStop = False
        Me.gbCapitulos.Text = "OBRA"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Gray
        Me.Label5.Location = New System.Drawing.Point(408, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "DC"
        '
        'tbDC
        '
        Me.tbDC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDC.Location = New System.Drawing.Point(336, 14)
        Me.tbDC.Name = "tbDC"
        Me.tbDC.Size = New System.Drawing.Size(66, 21)
        Me.tbDC.TabIndex = 1
        Me.tbDC.Text = "2"
        Me.tbDC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(190, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Importe total, capítulos y subcapítulos"
        '
        'gbCIxPEM
        '
        Me.gbCIxPEM.BackColor = System.Drawing.Color.LightGray
        Me.gbCIxPEM.Controls.Add(Me.rbPEM6)
        Me.gbCIxPEM.Controls.Add(Me.rbPEM5)
        Me.gbCIxPEM.Controls.Add(Me.rbPEM4)
        Me.gbCIxPEM.Controls.Add(Me.rbPEM3)
        Me.gbCIxPEM.Controls.Add(Me.rbPEM2)
        Me.gbCIxPEM.Controls.Add(Me.rbPEM1)
        Me.gbCIxPEM.Location = New System.Drawing.Point(12, 326)
        Me.gbCIxPEM.Name = "gbCIxPEM"
        Me.gbCIxPEM.Size = New System.Drawing.Size(267, 154)
        Me.gbCIxPEM.TabIndex = 38
        Me.gbCIxPEM.TabStop = False
        Me.gbCIxPEM.Text = "Estimación en función del P.E.M. de la obra"
        Me.gbCIxPEM.Visible = False
        '
        'rbPEM6
        '
        Me.rbPEM6.AutoSize = True
        Me.rbPEM6.Location = New System.Drawing.Point(12, 130)
        Me.rbPEM6.Name = "rbPEM6"
        Me.rbPEM6.Size = New System.Drawing.Size(201, 17)
        Me.rbPEM6.TabIndex = 5
        Me.rbPEM6.Text = "P.E.M. > 10.000.000 €  ( CI = 4 % )"
        Me.rbPEM6.UseVisualStyleBackColor = True
        '
        'rbPEM5
        '
        Me.rbPEM5.AutoSize = True
        Me.rbPEM5.Location = New System.Drawing.Point(12, 108)
        Me.rbPEM5.Name = "rbPEM5"
        Me.rbPEM5.Size = New System.Drawing.Size(246, 17)
        Me.rbPEM5.TabIndex = 4
        Me.rbPEM5.Text = "Entre 8.000.000 y 10.000.000 €  ( CI = 5 % )"
        Me.rbPEM5.UseVisualStyleBackColor = True
        '
        'rbPEM4
        '
        Me.rbPEM4.AutoSize = True
        Me.rbPEM4.Location = New System.Drawing.Point(12, 85)
        Me.rbPEM4.Name = "rbPEM4"
        Me.rbPEM4.Size = New System.Drawing.Size(240, 17)
        Me.rbPEM4.TabIndex = 3
        Me.rbPEM4.Text = "Entre 3.000.000 y 8.000.000 €  ( CI = 6 % )"
        Me.rbPEM4.UseVisualStyleBackColor = True
        '
        'rbPEM3
        '
        Me.rbPEM3.AutoSize = True
        Me.rbPEM3.Location = New System.Drawing.Point(12, 62)
        Me.rbPEM3.Name = "rbPEM3"
        Me.rbPEM3.Size = New System.Drawing.Size(240, 17)
        Me.rbPEM3.TabIndex = 2
        Me.rbPEM3.Text = "Entre 1.000.000 y 3.000.000 €  ( CI = 7 % )"
        Me.rbPEM3.UseVisualStyleBackColor = True
        '
        'rbPEM2
        '
        Me.rbPEM2.AutoSize = True
        Me.rbPEM2.Location = New System.Drawing.Point(12, 39)
        Me.rbPEM2.Name = "rbPEM2"
        Me.rbPEM2.Size = New System.Drawing.Size(230, 17)
        Me.rbPEM2.TabIndex = 1
        Me.rbPEM2.Text = "Entre 200.000 y 1.000.000 €  ( CI = 8 % )"
        Me.rbPEM2.UseVisualStyleBackColor = True
        '
        'rbPEM1
        '
        Me.rbPEM1.AutoSize = True
        Me.rbPEM1.Checked = True
        Me.rbPEM1.Location = New System.Drawing.Point(12, 18)
        Me.rbPEM1.Name = "rbPEM1"
        Me.rbPEM1.Size = New System.Drawing.Size(194, 17)
        Me.rbPEM1.TabIndex = 0
        Me.rbPEM1.TabStop = True
        Me.rbPEM1.Text = "P.E.M. <  200.000 €  ( CI = 10 % )"
        Me.rbPEM1.UseVisualStyleBackColor = True
        '
        'tpPresent
        '
        Me.tpPresent.Controls.Add(Me.btDefecto)
        Me.tpPresent.Controls.Add(Me.GroupBox6)
        Me.tpPresent.Controls.Add(Me.GroupBox11)
        Me.tpPresent.Controls.Add(Me.GroupBox10)
        Me.tpPresent.Controls.Add(Me.GroupBox7)
        Me.tpPresent.Location = New System.Drawing.Point(4, 22)
        Me.tpPresent.Name = "tpPresent"
        Me.tpPresent.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPresent.Size = New System.Drawing.Size(402, 336)
        Me.tpPresent.TabIndex = 0
        Me.tpPresent.Text = "Presentación"
        Me.tpPresent.UseVisualStyleBackColor = True
        '
        'btDefecto
        '
        Me.btDefecto.Location = New System.Drawing.Point(278, 199)
        Me.btDefecto.Name = "btDefecto"
        Me.btDefecto.Size = New System.Drawing.Size(102, 41)
        Me.btDefecto.TabIndex = 7
        Me.btDefecto.Text = "Restaurar valores por defecto"
        Me.btDefecto.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbPresupuesto)
        Me.GroupBox6.Controls.Add(Me.btEditarColumnas)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Controls.Add(Me.rbDesviacionTipo)
        Me.GroupBox6.Controls.Add(Me.rbCertificado)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 173)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(264, 91)
        Me.GroupBox6.TabIndex = 6
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Columnas"
        '
        'rbPresupuesto
        '
        Me.rbPresupuesto.AutoSize = True
        Me.rbPresupuesto.Location = New System.Drawing.Point(162, 68)
        Me.rbPresupuesto.Name = "rbPresupuesto"
        Me.rbPresupuesto.Size = New System.Drawing.Size(94, 17)
        Me.rbPresupuesto.TabIndex = 9
        Me.rbPresupuesto.Text = "% presupuesto"
        Me.rbPresupuesto.UseVisualStyleBackColor = True
        '
        'btEditarColumnas
        '
        Me.btEditarColumnas.Location = New System.Drawing.Point(12, 33)
        Me.btEditarColumnas.Name = "btEditarColumnas"
        Me.btEditarColumnas.Size = New System.Drawing.Size(108, 34)
        Me.btEditarColumnas.TabIndex = 4
        Me.btEditarColumnas.Text = "Establecer ancho columnas ..."
        Me.btEditarColumnas.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(145, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Columna %"
        '
        'rbDesviacionTipo
        '
        Me.rbDesviacionTipo.AutoSize = True
        Me.rbDesviacionTipo.Location = New System.Drawing.Point(162, 50)
        Me.rbDesviacionTipo.Name = "rbDesviacionTipo"
        Me.rbDesviacionTipo.Size = New System.Drawing.Size(98, 17)
        Me.rbDesviacionTipo.TabIndex = 1
        Me.rbDesviacionTipo.Text = "Desviación tipo"
        Me.rbDesviacionTipo.UseVisualStyleBackColor = True
        '
        'rbCertificado
        '
        Me.rbCertificado.AutoSize = True
        Me.rbCertificado.Checked = True
        Me.rbCertificado.Location = New System.Drawing.Point(162, 33)
        Me.rbCertificado.Name = "rbCertificado"
        Me.rbCertificado.Size = New System.Drawing.Size(85, 17)
        Me.rbCertificado.TabIndex = 0
        Me.rbCertificado.TabStop = True
        Me.rbCertificado.Text = "% certificado"
        Me.rbCertificado.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.cbFontFamily)
        Me.GroupBox11.Controls.Add(Me.Label2)
        Me.GroupBox11.Controls.Add(Me.tbFontSize)
        Me.GroupBox11.Controls.Add(Me.Label23)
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
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(100, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Fuente"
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
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(258, 28)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(84, 13)
        Me.Label23.TabIndex = 10
        Me.Label23.Text = "Tamaño de letra"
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
        Me.GroupBox10.Controls.Add(Me.tbAltoFila)
        Me.GroupBox10.Controls.Add(Me.Label24)
        Me.GroupBox10.Controls.Add(Me.cbRellenarVacios)
        Me.GroupBox10.Location = New System.Drawing.Point(6, 111)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(390, 56)
        Me.GroupBox10.TabIndex = 2
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Filas"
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
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(285, 23)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(56, 13)
        Me.Label24.TabIndex = 8
        Me.Label24.Text = "Alto de fila"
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
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label25)
        Me.GroupBox7.Controls.Add(Me.PictureBox6)
        Me.GroupBox7.Controls.Add(Me.PictureBox5)
        Me.GroupBox7.Controls.Add(Me.PictureBox4)
        Me.GroupBox7.Controls.Add(Me.Label26)
        Me.GroupBox7.Controls.Add(Me.Label27)
        Me.GroupBox7.Controls.Add(Me.Label28)
        Me.GroupBox7.Controls.Add(Me.Label29)
        Me.GroupBox7.Controls.Add(Me.Label30)
        Me.GroupBox7.Controls.Add(Me.PictureBox3)
        Me.GroupBox7.Controls.Add(Me.PictureBox2)
        Me.GroupBox7.Controls.Add(Me.PictureBox1)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(390, 99)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Formato de celda de las partidas"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(247, 54)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(137, 31)
        Me.Label25.TabIndex = 13
        Me.Label25.Text = "Tiene observaciones y archivos adjuntos"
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
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(247, 20)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(106, 13)
        Me.Label26.TabIndex = 9
        Me.Label26.Text = "Tiene observaciones"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(247, 37)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(120, 13)
        Me.Label27.TabIndex = 8
        Me.Label27.Text = "Tiene archivos adjuntos"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(91, 72)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(40, 13)
        Me.Label28.TabIndex = 7
        Me.Label28.Text = "Partida"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(91, 47)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(132, 13)
        Me.Label29.TabIndex = 6
        Me.Label29.Text = "Capítulo con subcapítulos"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(91, 21)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(47, 13)
        Me.Label30.TabIndex = 5
        Me.Label30.Text = "Capítulo"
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
        Me.cbOcultarRepeticionesElementos.Size = New System.Drawing.Size(291, 17)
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
        Me.cbIncluirPartidas.Size = New System.Drawing.Size(94, 17)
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
        Me.cbIncluirCapitulos.Size = New System.Drawing.Size(101, 17)
        Me.cbIncluirCapitulos.TabIndex = 0
        Me.cbIncluirCapitulos.Text = "Incluir capítulos"
        Me.cbIncluirCapitulos.UseVisualStyleBackColor = True
        '
        'tbColumnasControl
        '
        Me.tbColumnasControl.Controls.Add(Me.ckLogoAll)
        Me.tbColumnasControl.Controls.Add(Me.Label31)
        Me.tbColumnasControl.Controls.Add(Me.GroupBox13)
        Me.tbColumnasControl.Location = New System.Drawing.Point(4, 22)
        Me.tbColumnasControl.Name = "tbColumnasControl"
        Me.tbColumnasControl.Size = New System.Drawing.Size(402, 336)
        Me.tbColumnasControl.TabIndex = 4
        Me.tbColumnasControl.Text = "Columnas control"
        Me.tbColumnasControl.UseVisualStyleBackColor = True
        '
        'ckLogoAll
        '
        Me.ckLogoAll.AutoSize = True
        Me.ckLogoAll.Location = New System.Drawing.Point(35, 294)
        Me.ckLogoAll.Name = "ckLogoAll"
        Me.ckLogoAll.Size = New System.Drawing.Size(191, 17)
        Me.ckLogoAll.TabIndex = 13
        Me.ckLogoAll.Text = "Definir para todos los presupuestos"
        Me.ckLogoAll.UseVisualStyleBackColor = True
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label31.Location = New System.Drawing.Point(16, 22)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(298, 16)
        Me.Label31.TabIndex = 2
        Me.Label31.Text = "Indique que columnas desea mostrar y que título llevarán. "
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label32)
        Me.GroupBox13.Controls.Add(Me.Label33)
        Me.GroupBox13.Controls.Add(Me.Label34)
        Me.GroupBox13.Controls.Add(Me.Label35)
        Me.GroupBox13.Location = New System.Drawing.Point(19, 41)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(360, 247)
        Me.GroupBox13.TabIndex = 1
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Columnas de control del presupuesto"
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label32.Location = New System.Drawing.Point(37, 217)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(39, 18)
        Me.Label32.TabIndex = 11
        Me.Label32.Text = "Título"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label33
        '
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label33.Location = New System.Drawing.Point(37, 163)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(39, 18)
        Me.Label33.TabIndex = 9
        Me.Label33.Text = "Título"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label34
        '
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label34.Location = New System.Drawing.Point(37, 109)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(39, 18)
        Me.Label34.TabIndex = 7
        Me.Label34.Text = "Título"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label35.Location = New System.Drawing.Point(37, 55)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(39, 18)
        Me.Label35.TabIndex = 5
        Me.Label35.Text = "Título"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tpAjuste
        '
        Me.tpAjuste.Controls.Add(Me.GroupBox12)
        Me.tpAjuste.Controls.Add(Me.GroupBox14)
        Me.tpAjuste.Location = New System.Drawing.Point(4, 22)
        Me.tpAjuste.Name = "tpAjuste"
        Me.tpAjuste.Size = New System.Drawing.Size(402, 336)
        Me.tpAjuste.TabIndex = 2
        Me.tpAjuste.Text = "Ajuste del presupuesto"
        Me.tpAjuste.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.cbUtilizarMaterialesAuxiliares)
        Me.GroupBox12.Location = New System.Drawing.Point(3, 158)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(369, 45)
        Me.GroupBox12.TabIndex = 1
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Ajuste exacto"
        '
        'cbUtilizarMaterialesAuxiliares
        '
        Me.cbUtilizarMaterialesAuxiliares.AutoSize = True
        Me.cbUtilizarMaterialesAuxiliares.Checked = True
        Me.cbUtilizarMaterialesAuxiliares.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbUtilizarMaterialesAuxiliares.Location = New System.Drawing.Point(22, 20)
        Me.cbUtilizarMaterialesAuxiliares.Name = "cbUtilizarMaterialesAuxiliares"
        Me.cbUtilizarMaterialesAuxiliares.Size = New System.Drawing.Size(261, 17)
        Me.cbUtilizarMaterialesAuxiliares.TabIndex = 0
        Me.cbUtilizarMaterialesAuxiliares.Text = "Utilizar materiales auxiliares cuando sea necesario"
        Me.cbUtilizarMaterialesAuxiliares.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.tbMargenError)
        Me.GroupBox14.Controls.Add(Me.tbNumeroVueltas)
        Me.GroupBox14.Controls.Add(Me.Label36)
        Me.GroupBox14.Controls.Add(Me.Label37)
        Me.GroupBox14.Controls.Add(Me.Label38)
        Me.GroupBox14.Controls.Add(Me.Label39)
        Me.GroupBox14.Controls.Add(Me.rbElMejor)
        Me.GroupBox14.Controls.Add(Me.rbPorExceso)
        Me.GroupBox14.Controls.Add(Me.rbPorDefecto)
        Me.GroupBox14.Controls.Add(Me.Label40)
        Me.GroupBox14.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(369, 149)
        Me.GroupBox14.TabIndex = 0
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Ajuste proporcional"
        '
        'tbMargenError
        '
        Me.tbMargenError.Location = New System.Drawing.Point(160, 121)
        Me.tbMargenError.Name = "tbMargenError"
        Me.tbMargenError.Size = New System.Drawing.Size(44, 20)
        Me.tbMargenError.TabIndex = 9
        Me.tbMargenError.Text = "0.01"
        Me.tbMargenError.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbNumeroVueltas
        '
        Me.tbNumeroVueltas.Location = New System.Drawing.Point(160, 99)
        Me.tbNumeroVueltas.Name = "tbNumeroVueltas"
        Me.tbNumeroVueltas.Size = New System.Drawing.Size(44, 20)
        Me.tbNumeroVueltas.TabIndex = 8
        Me.tbNumeroVueltas.Text = "3"
        Me.tbNumeroVueltas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(210, 124)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(15, 13)
        Me.Label36.TabIndex = 7
        Me.Label36.Text = "%"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(43, 124)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(82, 13)
        Me.Label37.TabIndex = 6
        Me.Label37.Text = "Margen de error"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(43, 102)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(96, 13)
        Me.Label38.TabIndex = 5
        Me.Label38.Text = "Número de vueltas"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(19, 79)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(62, 13)
        Me.Label39.TabIndex = 4
        Me.Label39.Text = "Parámetros"
        '
        'rbElMejor
        '
        Me.rbElMejor.AutoSize = True
        Me.rbElMejor.Checked = True
        Me.rbElMejor.Location = New System.Drawing.Point(235, 42)
        Me.rbElMejor.Name = "rbElMejor"
        Me.rbElMejor.Size = New System.Drawing.Size(98, 17)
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
        Me.rbPorDefecto.Size = New System.Drawing.Size(80, 17)
        Me.rbPorDefecto.TabIndex = 1
        Me.rbPorDefecto.Text = "Por defecto"
        Me.rbPorDefecto.UseVisualStyleBackColor = True
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(19, 26)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(75, 13)
        Me.Label40.TabIndex = 0
        Me.Label40.Text = "Tipo de ajuste"
        '
        'btEliminarDatosControl
        '
        Me.btEliminarDatosControl.Location = New System.Drawing.Point(22, 239)
        Me.btEliminarDatosControl.Name = "btEliminarDatosControl"
        Me.btEliminarDatosControl.Size = New System.Drawing.Size(215, 33)
        Me.btEliminarDatosControl.TabIndex = 6
        Me.btEliminarDatosControl.Text = "Eliminar datos de las columnas de control"
        Me.btEliminarDatosControl.UseVisualStyleBackColor = True
        '
        'frmConfigPMT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(488, 363)
        Me.Controls.Add(Me.gbCIxPEM)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btAceptar)
        Me.Controls.Add(Me.tcOpcionesPresupuesto)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigPMT"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones del presupuesto"
        Me.TopMost = True
        Me.tpVarios.ResumeLayout(False)
        Me.tpVarios.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.gbCertificaciones.ResumeLayout(False)
        Me.gbCertificaciones.PerformLayout()
        Me.gbOtrasOpciones.ResumeLayout(False)
        Me.gbUbicacion.ResumeLayout(False)
        Me.gbUbicacion.PerformLayout()
        Me.gbEdicion.ResumeLayout(False)
        Me.gbEdicion.PerformLayout()
        Me.tpCI.ResumeLayout(False)
        Me.gbOtros.ResumeLayout(False)
        Me.gbOtros.PerformLayout()
        Me.gbHonorarios.ResumeLayout(False)
        Me.gbHonorarios.PerformLayout()
        Me.gbImpuestos.ResumeLayout(False)
        Me.gbImpuestos.PerformLayout()
        CType(Me.pbAyuda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbCI.ResumeLayout(False)
        Me.gbCI.PerformLayout()
        Me.tpOpcionesImpresion.ResumeLayout(False)
        Me.tpOpcionesImpresion.PerformLayout()
        Me.gpPie.ResumeLayout(False)
        Me.gpPie.PerformLayout()
        Me.gbCabecera.ResumeLayout(False)
        Me.tcOpcionesPresupuesto.ResumeLayout(False)
        Me.tpCtrlCols.ResumeLayout(False)
        Me.GroupBox33.ResumeLayout(False)
        Me.GroupBox33.PerformLayout()
        Me.GroupBox32.ResumeLayout(False)
        Me.GroupBox32.PerformLayout()
        Me.tpDecimales.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbCapitulos.ResumeLayout(False)
        Me.gbCapitulos.PerformLayout()
        Me.gbCIxPEM.ResumeLayout(False)
        Me.gbCIxPEM.PerformLayout()
        Me.tpPresent.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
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
        Me.tbColumnasControl.ResumeLayout(False)
        Me.tbColumnasControl.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.tpAjuste.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
