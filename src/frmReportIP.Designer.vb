<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportIP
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
        Me.cbTituloCapitulo = New System.Windows.Forms.CheckBox
        Me.cbOrden = New System.Windows.Forms.CheckBox
        Me.cbCodigo = New System.Windows.Forms.CheckBox
        Me.cbTextoCorto = New System.Windows.Forms.CheckBox
        Me.cbTextoLargo = New System.Windows.Forms.CheckBox
        Me.cbLineasD = New System.Windows.Forms.CheckBox
        Me.cbLineasM = New System.Windows.Forms.CheckBox
        Me.cbLineasC = New System.Windows.Forms.CheckBox
        Me.cbPrecios = New System.Windows.Forms.CheckBox
        Me.cbIndicesCap = New System.Windows.Forms.CheckBox
        Me.gbImagen = New System.Windows.Forms.GroupBox
        Me.cbImagen = New System.Windows.Forms.CheckBox
        Me.tbImagen = New System.Windows.Forms.TextBox
        Me.btImagen = New System.Windows.Forms.Button
        Me.gbCabecera = New System.Windows.Forms.GroupBox
        Me.cbCab1 = New System.Windows.Forms.ComboBox
        Me.cbCab2 = New System.Windows.Forms.ComboBox
        Me.cbCab3 = New System.Windows.Forms.ComboBox
        Me.gbPie = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbPag = New System.Windows.Forms.TextBox
        Me.gbFirmas = New System.Windows.Forms.GroupBox
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.cbPieIzquierdo = New System.Windows.Forms.ComboBox
        Me.LabelF2 = New System.Windows.Forms.Label
        Me.cbPieCentral = New System.Windows.Forms.ComboBox
        Me.LabelF3 = New System.Windows.Forms.Label
        Me.cbPieDerecho = New System.Windows.Forms.ComboBox
        Me.cbLogotipo = New System.Windows.Forms.CheckBox
        Me.btConfigurarLogo = New System.Windows.Forms.Button
        Me.btMargenes = New System.Windows.Forms.Button
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btVolver = New System.Windows.Forms.Button
        Me.gbOpciones.SuspendLayout()
        Me.gbImagen.SuspendLayout()
        Me.gbCabecera.SuspendLayout()
        Me.gbPie.SuspendLayout()
        Me.gbFirmas.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbOpciones
        '
        Me.gbOpciones.Controls.Add(Me.cbTituloCapitulo)
        Me.gbOpciones.Controls.Add(Me.cbOrden)
        Me.gbOpciones.Controls.Add(Me.cbCodigo)
        Me.gbOpciones.Controls.Add(Me.cbTextoCorto)
        Me.gbOpciones.Controls.Add(Me.cbTextoLargo)
        Me.gbOpciones.Controls.Add(Me.cbLineasD)
        Me.gbOpciones.Controls.Add(Me.cbLineasM)
        Me.gbOpciones.Controls.Add(Me.cbLineasC)
        Me.gbOpciones.Controls.Add(Me.cbPrecios)
        Me.gbOpciones.Controls.Add(Me.cbIndicesCap)
        Me.gbOpciones.Location = New System.Drawing.Point(12, 8)
        Me.gbOpciones.Name = "gbOpciones"
        Me.gbOpciones.Size = New System.Drawing.Size(268, 240)
        Me.gbOpciones.TabIndex = 0
        Me.gbOpciones.Text = "Opciones"
        Me.gbOpciones.TabStop = False
        '
        'cbTituloCapitulo
        '
        Me.cbTituloCapitulo.AutoSize = True
        Me.cbTituloCapitulo.Location = New System.Drawing.Point(12, 18)
        Me.cbTituloCapitulo.Name = "cbTituloCapitulo"
        Me.cbTituloCapitulo.Size = New System.Drawing.Size(244, 17)
        Me.cbTituloCapitulo.TabIndex = 1
        Me.cbTituloCapitulo.Text = "Incluir título del capítulo"
        Me.cbTituloCapitulo.UseVisualStyleBackColor = True
        '
        'cbOrden
        '
        Me.cbOrden.AutoSize = True
        Me.cbOrden.Location = New System.Drawing.Point(12, 40)
        Me.cbOrden.Name = "cbOrden"
        Me.cbOrden.Size = New System.Drawing.Size(244, 17)
        Me.cbOrden.TabIndex = 2
        Me.cbOrden.Text = "Incluir número de orden"
        Me.cbOrden.UseVisualStyleBackColor = True
        '
        'cbCodigo
        '
        Me.cbCodigo.AutoSize = True
        Me.cbCodigo.Location = New System.Drawing.Point(12, 62)
        Me.cbCodigo.Name = "cbCodigo"
        Me.cbCodigo.Size = New System.Drawing.Size(244, 17)
        Me.cbCodigo.TabIndex = 3
        Me.cbCodigo.Text = "Incluir código"
        Me.cbCodigo.UseVisualStyleBackColor = True
        '
        'cbTextoCorto
        '
        Me.cbTextoCorto.AutoSize = True
        Me.cbTextoCorto.Location = New System.Drawing.Point(12, 84)
        Me.cbTextoCorto.Name = "cbTextoCorto"
        Me.cbTextoCorto.Size = New System.Drawing.Size(244, 17)
        Me.cbTextoCorto.TabIndex = 4
        Me.cbTextoCorto.Text = "Incluir texto corto"
        Me.cbTextoCorto.UseVisualStyleBackColor = True
        '
        'cbTextoLargo
        '
        Me.cbTextoLargo.AutoSize = True
        Me.cbTextoLargo.Location = New System.Drawing.Point(12, 106)
        Me.cbTextoLargo.Name = "cbTextoLargo"
        Me.cbTextoLargo.Size = New System.Drawing.Size(244, 17)
        Me.cbTextoLargo.TabIndex = 5
        Me.cbTextoLargo.Text = "Incluir texto largo"
        Me.cbTextoLargo.UseVisualStyleBackColor = True
        '
        'cbLineasD
        '
        Me.cbLineasD.AutoSize = True
        Me.cbLineasD.Location = New System.Drawing.Point(12, 128)
        Me.cbLineasD.Name = "cbLineasD"
        Me.cbLineasD.Size = New System.Drawing.Size(244, 17)
        Me.cbLineasD.TabIndex = 6
        Me.cbLineasD.Text = "Incluir descomposición"
        Me.cbLineasD.UseVisualStyleBackColor = True
        '
        'cbLineasM
        '
        Me.cbLineasM.AutoSize = True
        Me.cbLineasM.Location = New System.Drawing.Point(12, 150)
        Me.cbLineasM.Name = "cbLineasM"
        Me.cbLineasM.Size = New System.Drawing.Size(244, 17)
        Me.cbLineasM.TabIndex = 7
        Me.cbLineasM.Text = "Incluir mediciones"
        Me.cbLineasM.UseVisualStyleBackColor = True
        '
        'cbLineasC
        '
        Me.cbLineasC.AutoSize = True
        Me.cbLineasC.Location = New System.Drawing.Point(12, 172)
        Me.cbLineasC.Name = "cbLineasC"
        Me.cbLineasC.Size = New System.Drawing.Size(244, 17)
        Me.cbLineasC.TabIndex = 8
        Me.cbLineasC.Text = "Incluir certificaciones"
        Me.cbLineasC.UseVisualStyleBackColor = True
        '
        'cbPrecios
        '
        Me.cbPrecios.AutoSize = True
        Me.cbPrecios.Location = New System.Drawing.Point(12, 194)
        Me.cbPrecios.Name = "cbPrecios"
        Me.cbPrecios.Size = New System.Drawing.Size(244, 17)
        Me.cbPrecios.TabIndex = 9
        Me.cbPrecios.Text = "Incluir precios"
        Me.cbPrecios.UseVisualStyleBackColor = True
        '
        'cbIndicesCap
        '
        Me.cbIndicesCap.AutoSize = True
        Me.cbIndicesCap.Location = New System.Drawing.Point(12, 216)
        Me.cbIndicesCap.Name = "cbIndicesCap"
        Me.cbIndicesCap.Size = New System.Drawing.Size(244, 17)
        Me.cbIndicesCap.TabIndex = 10
        Me.cbIndicesCap.Text = "Índices por código de capítulo"
        Me.cbIndicesCap.UseVisualStyleBackColor = True
        '
        'gbImagen
        '
        Me.gbImagen.Controls.Add(Me.cbImagen)
        Me.gbImagen.Controls.Add(Me.tbImagen)
        Me.gbImagen.Controls.Add(Me.btImagen)
        Me.gbImagen.Location = New System.Drawing.Point(12, 254)
        Me.gbImagen.Name = "gbImagen"
        Me.gbImagen.Size = New System.Drawing.Size(268, 50)
        Me.gbImagen.TabIndex = 11
        Me.gbImagen.Text = "Imagen"
        Me.gbImagen.TabStop = False
        '
        'cbImagen
        '
        Me.cbImagen.AutoSize = True
        Me.cbImagen.Location = New System.Drawing.Point(12, 20)
        Me.cbImagen.Name = "cbImagen"
        Me.cbImagen.Size = New System.Drawing.Size(60, 17)
        Me.cbImagen.TabIndex = 12
        Me.cbImagen.Text = "Incluir"
        Me.cbImagen.UseVisualStyleBackColor = True
        '
        'tbImagen
        '
        Me.tbImagen.Location = New System.Drawing.Point(80, 18)
        Me.tbImagen.Name = "tbImagen"
        Me.tbImagen.Size = New System.Drawing.Size(142, 20)
        Me.tbImagen.TabIndex = 13
        '
        'btImagen
        '
        Me.btImagen.Location = New System.Drawing.Point(228, 17)
        Me.btImagen.Name = "btImagen"
        Me.btImagen.Size = New System.Drawing.Size(28, 22)
        Me.btImagen.TabIndex = 14
        Me.btImagen.Text = "..."
        Me.btImagen.UseVisualStyleBackColor = True
        '
        'gbCabecera
        '
        Me.gbCabecera.Controls.Add(Me.cbCab1)
        Me.gbCabecera.Controls.Add(Me.cbCab2)
        Me.gbCabecera.Controls.Add(Me.cbCab3)
        Me.gbCabecera.Location = New System.Drawing.Point(290, 8)
        Me.gbCabecera.Name = "gbCabecera"
        Me.gbCabecera.Size = New System.Drawing.Size(268, 90)
        Me.gbCabecera.TabIndex = 15
        Me.gbCabecera.Text = "Cabecera"
        Me.gbCabecera.TabStop = False
        '
        'cbCab1
        '
        Me.cbCab1.Location = New System.Drawing.Point(12, 18)
        Me.cbCab1.Name = "cbCab1"
        Me.cbCab1.Size = New System.Drawing.Size(244, 21)
        Me.cbCab1.TabIndex = 16
        '
        'cbCab2
        '
        Me.cbCab2.Location = New System.Drawing.Point(12, 41)
        Me.cbCab2.Name = "cbCab2"
        Me.cbCab2.Size = New System.Drawing.Size(244, 21)
        Me.cbCab2.TabIndex = 17
        '
        'cbCab3
        '
        Me.cbCab3.Location = New System.Drawing.Point(12, 64)
        Me.cbCab3.Name = "cbCab3"
        Me.cbCab3.Size = New System.Drawing.Size(244, 21)
        Me.cbCab3.TabIndex = 18
        '
        'gbPie
        '
        Me.gbPie.Controls.Add(Me.Label3)
        Me.gbPie.Controls.Add(Me.tbFecha)
        Me.gbPie.Controls.Add(Me.Label4)
        Me.gbPie.Controls.Add(Me.tbPag)
        Me.gbPie.Location = New System.Drawing.Point(290, 104)
        Me.gbPie.Name = "gbPie"
        Me.gbPie.Size = New System.Drawing.Size(268, 62)
        Me.gbPie.TabIndex = 19
        Me.gbPie.Text = "Pie de página"
        Me.gbPie.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Lugar y fecha"
        '
        'tbFecha
        '
        Me.tbFecha.Location = New System.Drawing.Point(12, 32)
        Me.tbFecha.Name = "tbFecha"
        Me.tbFecha.Size = New System.Drawing.Size(178, 20)
        Me.tbFecha.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(196, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Página inicial"
        '
        'tbPag
        '
        Me.tbPag.Location = New System.Drawing.Point(208, 32)
        Me.tbPag.Name = "tbPag"
        Me.tbPag.Size = New System.Drawing.Size(45, 20)
        Me.tbPag.TabIndex = 23
        Me.tbPag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'gbFirmas
        '
        Me.gbFirmas.Controls.Add(Me.LabelF1)
        Me.gbFirmas.Controls.Add(Me.cbPieIzquierdo)
        Me.gbFirmas.Controls.Add(Me.LabelF2)
        Me.gbFirmas.Controls.Add(Me.cbPieCentral)
        Me.gbFirmas.Controls.Add(Me.LabelF3)
        Me.gbFirmas.Controls.Add(Me.cbPieDerecho)
        Me.gbFirmas.Location = New System.Drawing.Point(290, 172)
        Me.gbFirmas.Name = "gbFirmas"
        Me.gbFirmas.Size = New System.Drawing.Size(268, 90)
        Me.gbFirmas.TabIndex = 24
        Me.gbFirmas.Text = "Firmas"
        Me.gbFirmas.TabStop = False
        '
        'LabelF1
        '
        Me.LabelF1.AutoSize = True
        Me.LabelF1.Location = New System.Drawing.Point(10, 21)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(55, 13)
        Me.LabelF1.TabIndex = 25
        Me.LabelF1.Text = "Izquierda"
        '
        'cbPieIzquierdo
        '
        Me.cbPieIzquierdo.Location = New System.Drawing.Point(70, 18)
        Me.cbPieIzquierdo.Name = "cbPieIzquierdo"
        Me.cbPieIzquierdo.Size = New System.Drawing.Size(186, 21)
        Me.cbPieIzquierdo.TabIndex = 26
        '
        'LabelF2
        '
        Me.LabelF2.AutoSize = True
        Me.LabelF2.Location = New System.Drawing.Point(10, 44)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(55, 13)
        Me.LabelF2.TabIndex = 27
        Me.LabelF2.Text = "Centro"
        '
        'cbPieCentral
        '
        Me.cbPieCentral.Location = New System.Drawing.Point(70, 41)
        Me.cbPieCentral.Name = "cbPieCentral"
        Me.cbPieCentral.Size = New System.Drawing.Size(186, 21)
        Me.cbPieCentral.TabIndex = 28
        '
        'LabelF3
        '
        Me.LabelF3.AutoSize = True
        Me.LabelF3.Location = New System.Drawing.Point(10, 67)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(55, 13)
        Me.LabelF3.TabIndex = 29
        Me.LabelF3.Text = "Derecha"
        '
        'cbPieDerecho
        '
        Me.cbPieDerecho.Location = New System.Drawing.Point(70, 64)
        Me.cbPieDerecho.Name = "cbPieDerecho"
        Me.cbPieDerecho.Size = New System.Drawing.Size(186, 21)
        Me.cbPieDerecho.TabIndex = 30
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(12, 318)
        Me.cbLogotipo.Name = "cbLogotipo"
        Me.cbLogotipo.Size = New System.Drawing.Size(100, 17)
        Me.cbLogotipo.TabIndex = 31
        Me.cbLogotipo.Text = "Incluir logotipo"
        Me.cbLogotipo.UseVisualStyleBackColor = True
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Location = New System.Drawing.Point(116, 314)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(80, 25)
        Me.btConfigurarLogo.TabIndex = 32
        Me.btConfigurarLogo.Text = "Logotipo ..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'btMargenes
        '
        Me.btMargenes.Location = New System.Drawing.Point(202, 314)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(80, 25)
        Me.btMargenes.TabIndex = 33
        Me.btMargenes.Text = "Márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Location = New System.Drawing.Point(468, 314)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 25)
        Me.btContinuar.TabIndex = 34
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(372, 314)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(90, 25)
        Me.btCancelar.TabIndex = 35
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.Location = New System.Drawing.Point(276, 314)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(90, 25)
        Me.btVolver.TabIndex = 36
        Me.btVolver.Text = "<< Volver"
        Me.btVolver.UseVisualStyleBackColor = True
        '
        'frmReportIP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 351)
        Me.Controls.Add(Me.gbOpciones)
        Me.Controls.Add(Me.gbImagen)
        Me.Controls.Add(Me.gbCabecera)
        Me.Controls.Add(Me.gbPie)
        Me.Controls.Add(Me.gbFirmas)
        Me.Controls.Add(Me.cbLogotipo)
        Me.Controls.Add(Me.btConfigurarLogo)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btVolver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportIP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Detalles de la partida actual"
        Me.gbOpciones.ResumeLayout(False)
        Me.gbOpciones.PerformLayout()
        Me.gbImagen.ResumeLayout(False)
        Me.gbImagen.PerformLayout()
        Me.gbCabecera.ResumeLayout(False)
        Me.gbCabecera.PerformLayout()
        Me.gbPie.ResumeLayout(False)
        Me.gbPie.PerformLayout()
        Me.gbFirmas.ResumeLayout(False)
        Me.gbFirmas.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbOpciones As System.Windows.Forms.GroupBox
    Friend WithEvents cbTituloCapitulo As System.Windows.Forms.CheckBox
    Friend WithEvents cbOrden As System.Windows.Forms.CheckBox
    Friend WithEvents cbCodigo As System.Windows.Forms.CheckBox
    Friend WithEvents cbTextoCorto As System.Windows.Forms.CheckBox
    Friend WithEvents cbTextoLargo As System.Windows.Forms.CheckBox
    Friend WithEvents cbLineasD As System.Windows.Forms.CheckBox
    Friend WithEvents cbLineasM As System.Windows.Forms.CheckBox
    Friend WithEvents cbLineasC As System.Windows.Forms.CheckBox
    Friend WithEvents cbPrecios As System.Windows.Forms.CheckBox
    Friend WithEvents cbIndicesCap As System.Windows.Forms.CheckBox
    Friend WithEvents gbImagen As System.Windows.Forms.GroupBox
    Friend WithEvents cbImagen As System.Windows.Forms.CheckBox
    Friend WithEvents tbImagen As System.Windows.Forms.TextBox
    Friend WithEvents btImagen As System.Windows.Forms.Button
    Friend WithEvents gbCabecera As System.Windows.Forms.GroupBox
    Friend WithEvents cbCab1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCab2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCab3 As System.Windows.Forms.ComboBox
    Friend WithEvents gbPie As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbFecha As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbPag As System.Windows.Forms.TextBox
    Friend WithEvents gbFirmas As System.Windows.Forms.GroupBox
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents cbPieIzquierdo As System.Windows.Forms.ComboBox
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents cbPieCentral As System.Windows.Forms.ComboBox
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents cbPieDerecho As System.Windows.Forms.ComboBox
    Friend WithEvents cbLogotipo As System.Windows.Forms.CheckBox
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button
    Friend WithEvents btMargenes As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btVolver As System.Windows.Forms.Button
End Class
