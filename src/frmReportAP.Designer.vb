<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportAP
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbOpciones = New System.Windows.Forms.GroupBox
        Me.cbOrden = New System.Windows.Forms.CheckBox
        Me.cbCodigo = New System.Windows.Forms.CheckBox
        Me.cbTextoCorto = New System.Windows.Forms.CheckBox
        Me.cbTextoLargo = New System.Windows.Forms.CheckBox
        Me.cbLineasD = New System.Windows.Forms.CheckBox
        Me.cbLineasM = New System.Windows.Forms.CheckBox
        Me.cbIncidencias = New System.Windows.Forms.CheckBox
        Me.cbPrecios = New System.Windows.Forms.CheckBox
        Me.cbIndicesCap = New System.Windows.Forms.CheckBox
        Me.btIncidencias = New System.Windows.Forms.Button
        Me.gbFirmas = New System.Windows.Forms.GroupBox
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.cbPieIzquierdo = New System.Windows.Forms.ComboBox
        Me.LabelF2 = New System.Windows.Forms.Label
        Me.cbPieCentral = New System.Windows.Forms.ComboBox
        Me.LabelF3 = New System.Windows.Forms.Label
        Me.cbPieDerecho = New System.Windows.Forms.ComboBox
        Me.gbActa = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbNumeroActa = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbCodigoPC = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbPrecioEnLetra = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbMemoria = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbNotaInferior = New System.Windows.Forms.TextBox
        Me.gbCabecera = New System.Windows.Forms.GroupBox
        Me.cbCab1 = New System.Windows.Forms.ComboBox
        Me.cbCab2 = New System.Windows.Forms.ComboBox
        Me.cbCab3 = New System.Windows.Forms.ComboBox
        Me.gbPie = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbPag = New System.Windows.Forms.TextBox
        Me.cbLogotipo = New System.Windows.Forms.CheckBox
        Me.btConfigurarLogo = New System.Windows.Forms.Button
        Me.btMargenes = New System.Windows.Forms.Button
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btVolver = New System.Windows.Forms.Button
        Me.gbOpciones.SuspendLayout()
        Me.gbFirmas.SuspendLayout()
        Me.gbActa.SuspendLayout()
        Me.gbCabecera.SuspendLayout()
        Me.gbPie.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbOpciones
        '
        Me.gbOpciones.Controls.Add(Me.cbOrden)
        Me.gbOpciones.Controls.Add(Me.cbCodigo)
        Me.gbOpciones.Controls.Add(Me.cbTextoCorto)
        Me.gbOpciones.Controls.Add(Me.cbTextoLargo)
        Me.gbOpciones.Controls.Add(Me.cbLineasD)
        Me.gbOpciones.Controls.Add(Me.cbLineasM)
        Me.gbOpciones.Controls.Add(Me.cbIncidencias)
        Me.gbOpciones.Controls.Add(Me.cbPrecios)
        Me.gbOpciones.Controls.Add(Me.cbIndicesCap)
        Me.gbOpciones.Location = New System.Drawing.Point(12, 8)
        Me.gbOpciones.Name = "gbOpciones"
        Me.gbOpciones.Size = New System.Drawing.Size(268, 218)
        Me.gbOpciones.TabIndex = 0
        Me.gbOpciones.Text = "Opciones"
        Me.gbOpciones.TabStop = False
        '
        'cbOrden
        '
        Me.cbOrden.AutoSize = True
        Me.cbOrden.Location = New System.Drawing.Point(12, 18)
        Me.cbOrden.Name = "cbOrden"
        Me.cbOrden.Size = New System.Drawing.Size(244, 17)
        Me.cbOrden.TabIndex = 1
        Me.cbOrden.Text = "Incluir número de orden"
        Me.cbOrden.UseVisualStyleBackColor = True
        '
        'cbCodigo
        '
        Me.cbCodigo.AutoSize = True
        Me.cbCodigo.Location = New System.Drawing.Point(12, 40)
        Me.cbCodigo.Name = "cbCodigo"
        Me.cbCodigo.Size = New System.Drawing.Size(244, 17)
        Me.cbCodigo.TabIndex = 2
        Me.cbCodigo.Text = "Incluir código"
        Me.cbCodigo.UseVisualStyleBackColor = True
        '
        'cbTextoCorto
        '
        Me.cbTextoCorto.AutoSize = True
        Me.cbTextoCorto.Location = New System.Drawing.Point(12, 62)
        Me.cbTextoCorto.Name = "cbTextoCorto"
        Me.cbTextoCorto.Size = New System.Drawing.Size(244, 17)
        Me.cbTextoCorto.TabIndex = 3
        Me.cbTextoCorto.Text = "Incluir texto corto"
        Me.cbTextoCorto.UseVisualStyleBackColor = True
        '
        'cbTextoLargo
        '
        Me.cbTextoLargo.AutoSize = True
        Me.cbTextoLargo.Location = New System.Drawing.Point(12, 84)
        Me.cbTextoLargo.Name = "cbTextoLargo"
        Me.cbTextoLargo.Size = New System.Drawing.Size(244, 17)
        Me.cbTextoLargo.TabIndex = 4
        Me.cbTextoLargo.Text = "Incluir texto largo"
        Me.cbTextoLargo.UseVisualStyleBackColor = True
        '
        'cbLineasD
        '
        Me.cbLineasD.AutoSize = True
        Me.cbLineasD.Location = New System.Drawing.Point(12, 106)
        Me.cbLineasD.Name = "cbLineasD"
        Me.cbLineasD.Size = New System.Drawing.Size(244, 17)
        Me.cbLineasD.TabIndex = 5
        Me.cbLineasD.Text = "Incluir descomposición"
        Me.cbLineasD.UseVisualStyleBackColor = True
        '
        'cbLineasM
        '
        Me.cbLineasM.AutoSize = True
        Me.cbLineasM.Location = New System.Drawing.Point(12, 128)
        Me.cbLineasM.Name = "cbLineasM"
        Me.cbLineasM.Size = New System.Drawing.Size(244, 17)
        Me.cbLineasM.TabIndex = 6
        Me.cbLineasM.Text = "Incluir mediciones"
        Me.cbLineasM.UseVisualStyleBackColor = True
        '
        'cbIncidencias
        '
        Me.cbIncidencias.AutoSize = True
        Me.cbIncidencias.Location = New System.Drawing.Point(12, 150)
        Me.cbIncidencias.Name = "cbIncidencias"
        Me.cbIncidencias.Size = New System.Drawing.Size(244, 17)
        Me.cbIncidencias.TabIndex = 7
        Me.cbIncidencias.Text = "Incluir incidencias"
        Me.cbIncidencias.UseVisualStyleBackColor = True
        '
        'cbPrecios
        '
        Me.cbPrecios.AutoSize = True
        Me.cbPrecios.Location = New System.Drawing.Point(12, 172)
        Me.cbPrecios.Name = "cbPrecios"
        Me.cbPrecios.Size = New System.Drawing.Size(244, 17)
        Me.cbPrecios.TabIndex = 8
        Me.cbPrecios.Text = "Incluir precios"
        Me.cbPrecios.UseVisualStyleBackColor = True
        '
        'cbIndicesCap
        '
        Me.cbIndicesCap.AutoSize = True
        Me.cbIndicesCap.Location = New System.Drawing.Point(12, 194)
        Me.cbIndicesCap.Name = "cbIndicesCap"
        Me.cbIndicesCap.Size = New System.Drawing.Size(244, 17)
        Me.cbIndicesCap.TabIndex = 9
        Me.cbIndicesCap.Text = "Índices por código de capítulo"
        Me.cbIndicesCap.UseVisualStyleBackColor = True
        '
        'btIncidencias
        '
        Me.btIncidencias.Location = New System.Drawing.Point(12, 232)
        Me.btIncidencias.Name = "btIncidencias"
        Me.btIncidencias.Size = New System.Drawing.Size(140, 25)
        Me.btIncidencias.TabIndex = 10
        Me.btIncidencias.Text = "Incidencias ..."
        Me.btIncidencias.UseVisualStyleBackColor = True
        '
        'gbFirmas
        '
        Me.gbFirmas.Controls.Add(Me.LabelF1)
        Me.gbFirmas.Controls.Add(Me.cbPieIzquierdo)
        Me.gbFirmas.Controls.Add(Me.LabelF2)
        Me.gbFirmas.Controls.Add(Me.cbPieCentral)
        Me.gbFirmas.Controls.Add(Me.LabelF3)
        Me.gbFirmas.Controls.Add(Me.cbPieDerecho)
        Me.gbFirmas.Location = New System.Drawing.Point(12, 263)
        Me.gbFirmas.Name = "gbFirmas"
        Me.gbFirmas.Size = New System.Drawing.Size(268, 90)
        Me.gbFirmas.TabIndex = 11
        Me.gbFirmas.Text = "Firmas"
        Me.gbFirmas.TabStop = False
        '
        'LabelF1
        '
        Me.LabelF1.AutoSize = True
        Me.LabelF1.Location = New System.Drawing.Point(10, 21)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(55, 13)
        Me.LabelF1.TabIndex = 12
        Me.LabelF1.Text = "Izquierda"
        '
        'cbPieIzquierdo
        '
        Me.cbPieIzquierdo.Location = New System.Drawing.Point(70, 18)
        Me.cbPieIzquierdo.Name = "cbPieIzquierdo"
        Me.cbPieIzquierdo.Size = New System.Drawing.Size(186, 21)
        Me.cbPieIzquierdo.TabIndex = 13
        '
        'LabelF2
        '
        Me.LabelF2.AutoSize = True
        Me.LabelF2.Location = New System.Drawing.Point(10, 44)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(55, 13)
        Me.LabelF2.TabIndex = 14
        Me.LabelF2.Text = "Centro"
        '
        'cbPieCentral
        '
        Me.cbPieCentral.Location = New System.Drawing.Point(70, 41)
        Me.cbPieCentral.Name = "cbPieCentral"
        Me.cbPieCentral.Size = New System.Drawing.Size(186, 21)
        Me.cbPieCentral.TabIndex = 15
        '
        'LabelF3
        '
        Me.LabelF3.AutoSize = True
        Me.LabelF3.Location = New System.Drawing.Point(10, 67)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(55, 13)
        Me.LabelF3.TabIndex = 16
        Me.LabelF3.Text = "Derecha"
        '
        'cbPieDerecho
        '
        Me.cbPieDerecho.Location = New System.Drawing.Point(70, 64)
        Me.cbPieDerecho.Name = "cbPieDerecho"
        Me.cbPieDerecho.Size = New System.Drawing.Size(186, 21)
        Me.cbPieDerecho.TabIndex = 17
        '
        'gbActa
        '
        Me.gbActa.Controls.Add(Me.Label5)
        Me.gbActa.Controls.Add(Me.tbNumeroActa)
        Me.gbActa.Controls.Add(Me.Label6)
        Me.gbActa.Controls.Add(Me.tbCodigoPC)
        Me.gbActa.Controls.Add(Me.Label7)
        Me.gbActa.Controls.Add(Me.tbPrecioEnLetra)
        Me.gbActa.Controls.Add(Me.Label8)
        Me.gbActa.Controls.Add(Me.tbMemoria)
        Me.gbActa.Controls.Add(Me.Label9)
        Me.gbActa.Controls.Add(Me.tbNotaInferior)
        Me.gbActa.Location = New System.Drawing.Point(290, 8)
        Me.gbActa.Name = "gbActa"
        Me.gbActa.Size = New System.Drawing.Size(268, 250)
        Me.gbActa.TabIndex = 18
        Me.gbActa.Text = "Acta"
        Me.gbActa.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Acta nº"
        '
        'tbNumeroActa
        '
        Me.tbNumeroActa.Location = New System.Drawing.Point(90, 18)
        Me.tbNumeroActa.Name = "tbNumeroActa"
        Me.tbNumeroActa.Size = New System.Drawing.Size(60, 20)
        Me.tbNumeroActa.TabIndex = 20
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Precio"
        '
        'tbCodigoPC
        '
        Me.tbCodigoPC.Location = New System.Drawing.Point(90, 41)
        Me.tbCodigoPC.Name = "tbCodigoPC"
        Me.tbCodigoPC.Size = New System.Drawing.Size(166, 20)
        Me.tbCodigoPC.TabIndex = 22
        Me.tbCodigoPC.ReadOnly = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Precio en letra"
        '
        'tbPrecioEnLetra
        '
        Me.tbPrecioEnLetra.Location = New System.Drawing.Point(90, 64)
        Me.tbPrecioEnLetra.Name = "tbPrecioEnLetra"
        Me.tbPrecioEnLetra.Size = New System.Drawing.Size(166, 20)
        Me.tbPrecioEnLetra.TabIndex = 24
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 88)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(150, 13)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "Memoria explicativa"
        '
        'tbMemoria
        '
        Me.tbMemoria.Location = New System.Drawing.Point(12, 104)
        Me.tbMemoria.Name = "tbMemoria"
        Me.tbMemoria.Size = New System.Drawing.Size(244, 60)
        Me.tbMemoria.TabIndex = 26
        Me.tbMemoria.Multiline = True
        Me.tbMemoria.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 168)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(150, 13)
        Me.Label9.TabIndex = 27
        Me.Label9.Text = "Nota inferior"
        '
        'tbNotaInferior
        '
        Me.tbNotaInferior.Location = New System.Drawing.Point(12, 184)
        Me.tbNotaInferior.Name = "tbNotaInferior"
        Me.tbNotaInferior.Size = New System.Drawing.Size(244, 56)
        Me.tbNotaInferior.TabIndex = 28
        Me.tbNotaInferior.Multiline = True
        Me.tbNotaInferior.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'gbCabecera
        '
        Me.gbCabecera.Controls.Add(Me.cbCab1)
        Me.gbCabecera.Controls.Add(Me.cbCab2)
        Me.gbCabecera.Controls.Add(Me.cbCab3)
        Me.gbCabecera.Location = New System.Drawing.Point(290, 264)
        Me.gbCabecera.Name = "gbCabecera"
        Me.gbCabecera.Size = New System.Drawing.Size(268, 90)
        Me.gbCabecera.TabIndex = 29
        Me.gbCabecera.Text = "Cabecera"
        Me.gbCabecera.TabStop = False
        '
        'cbCab1
        '
        Me.cbCab1.Location = New System.Drawing.Point(12, 18)
        Me.cbCab1.Name = "cbCab1"
        Me.cbCab1.Size = New System.Drawing.Size(244, 21)
        Me.cbCab1.TabIndex = 30
        '
        'cbCab2
        '
        Me.cbCab2.Location = New System.Drawing.Point(12, 41)
        Me.cbCab2.Name = "cbCab2"
        Me.cbCab2.Size = New System.Drawing.Size(244, 21)
        Me.cbCab2.TabIndex = 31
        '
        'cbCab3
        '
        Me.cbCab3.Location = New System.Drawing.Point(12, 64)
        Me.cbCab3.Name = "cbCab3"
        Me.cbCab3.Size = New System.Drawing.Size(244, 21)
        Me.cbCab3.TabIndex = 32
        '
        'gbPie
        '
        Me.gbPie.Controls.Add(Me.Label3)
        Me.gbPie.Controls.Add(Me.tbFecha)
        Me.gbPie.Controls.Add(Me.Label4)
        Me.gbPie.Controls.Add(Me.tbPag)
        Me.gbPie.Location = New System.Drawing.Point(290, 360)
        Me.gbPie.Name = "gbPie"
        Me.gbPie.Size = New System.Drawing.Size(268, 62)
        Me.gbPie.TabIndex = 33
        Me.gbPie.Text = "Pie de página"
        Me.gbPie.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Lugar y fecha"
        '
        'tbFecha
        '
        Me.tbFecha.Location = New System.Drawing.Point(12, 32)
        Me.tbFecha.Name = "tbFecha"
        Me.tbFecha.Size = New System.Drawing.Size(178, 20)
        Me.tbFecha.TabIndex = 35
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(196, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Página inicial"
        '
        'tbPag
        '
        Me.tbPag.Location = New System.Drawing.Point(208, 32)
        Me.tbPag.Name = "tbPag"
        Me.tbPag.Size = New System.Drawing.Size(45, 20)
        Me.tbPag.TabIndex = 37
        Me.tbPag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(12, 436)
        Me.cbLogotipo.Name = "cbLogotipo"
        Me.cbLogotipo.Size = New System.Drawing.Size(100, 17)
        Me.cbLogotipo.TabIndex = 38
        Me.cbLogotipo.Text = "Incluir logotipo"
        Me.cbLogotipo.UseVisualStyleBackColor = True
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Location = New System.Drawing.Point(116, 432)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(80, 25)
        Me.btConfigurarLogo.TabIndex = 39
        Me.btConfigurarLogo.Text = "Logotipo ..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'btMargenes
        '
        Me.btMargenes.Location = New System.Drawing.Point(202, 432)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(80, 25)
        Me.btMargenes.TabIndex = 40
        Me.btMargenes.Text = "Márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Location = New System.Drawing.Point(468, 432)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 25)
        Me.btContinuar.TabIndex = 41
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(372, 432)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(90, 25)
        Me.btCancelar.TabIndex = 42
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.Location = New System.Drawing.Point(276, 432)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(90, 25)
        Me.btVolver.TabIndex = 43
        Me.btVolver.Text = "<< Volver"
        Me.btVolver.UseVisualStyleBackColor = True
        '
        'frmReportAP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 469)
        Me.Controls.Add(Me.gbOpciones)
        Me.Controls.Add(Me.btIncidencias)
        Me.Controls.Add(Me.gbFirmas)
        Me.Controls.Add(Me.gbActa)
        Me.Controls.Add(Me.gbCabecera)
        Me.Controls.Add(Me.gbPie)
        Me.Controls.Add(Me.cbLogotipo)
        Me.Controls.Add(Me.btConfigurarLogo)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btVolver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportAP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Acta de precio contradictorio"
        Me.gbOpciones.ResumeLayout(False)
        Me.gbOpciones.PerformLayout()
        Me.gbFirmas.ResumeLayout(False)
        Me.gbFirmas.PerformLayout()
        Me.gbActa.ResumeLayout(False)
        Me.gbActa.PerformLayout()
        Me.gbCabecera.ResumeLayout(False)
        Me.gbCabecera.PerformLayout()
        Me.gbPie.ResumeLayout(False)
        Me.gbPie.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbOpciones As System.Windows.Forms.GroupBox
    Friend WithEvents cbOrden As System.Windows.Forms.CheckBox
    Friend WithEvents cbCodigo As System.Windows.Forms.CheckBox
    Friend WithEvents cbTextoCorto As System.Windows.Forms.CheckBox
    Friend WithEvents cbTextoLargo As System.Windows.Forms.CheckBox
    Friend WithEvents cbLineasD As System.Windows.Forms.CheckBox
    Friend WithEvents cbLineasM As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncidencias As System.Windows.Forms.CheckBox
    Friend WithEvents cbPrecios As System.Windows.Forms.CheckBox
    Friend WithEvents cbIndicesCap As System.Windows.Forms.CheckBox
    Friend WithEvents btIncidencias As System.Windows.Forms.Button
    Friend WithEvents gbFirmas As System.Windows.Forms.GroupBox
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents cbPieIzquierdo As System.Windows.Forms.ComboBox
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents cbPieCentral As System.Windows.Forms.ComboBox
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents cbPieDerecho As System.Windows.Forms.ComboBox
    Friend WithEvents gbActa As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbNumeroActa As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbCodigoPC As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbPrecioEnLetra As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbMemoria As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbNotaInferior As System.Windows.Forms.TextBox
    Friend WithEvents gbCabecera As System.Windows.Forms.GroupBox
    Friend WithEvents cbCab1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCab2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCab3 As System.Windows.Forms.ComboBox
    Friend WithEvents gbPie As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbFecha As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbPag As System.Windows.Forms.TextBox
    Friend WithEvents cbLogotipo As System.Windows.Forms.CheckBox
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button
    Friend WithEvents btMargenes As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btVolver As System.Windows.Forms.Button
End Class
