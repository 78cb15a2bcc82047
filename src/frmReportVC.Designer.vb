<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportVC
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
        Me.cbTextoLargo = New System.Windows.Forms.CheckBox
        Me.cbPrecios = New System.Windows.Forms.CheckBox
        Me.cbLineas = New System.Windows.Forms.CheckBox
        Me.cbNulos = New System.Windows.Forms.CheckBox
        Me.cbTotalEnLetra = New System.Windows.Forms.CheckBox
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
        Me.gbCabecera.SuspendLayout()
        Me.gbPie.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbOpciones
        '
        Me.gbOpciones.Controls.Add(Me.cbTextoLargo)
        Me.gbOpciones.Controls.Add(Me.cbPrecios)
        Me.gbOpciones.Controls.Add(Me.cbLineas)
        Me.gbOpciones.Controls.Add(Me.cbNulos)
        Me.gbOpciones.Controls.Add(Me.cbTotalEnLetra)
        Me.gbOpciones.Location = New System.Drawing.Point(12, 8)
        Me.gbOpciones.Name = "gbOpciones"
        Me.gbOpciones.Size = New System.Drawing.Size(268, 130)
        Me.gbOpciones.TabIndex = 0
        Me.gbOpciones.Text = "Opciones"
        Me.gbOpciones.TabStop = False
        '
        'cbTextoLargo
        '
        Me.cbTextoLargo.AutoSize = True
        Me.cbTextoLargo.Location = New System.Drawing.Point(12, 18)
        Me.cbTextoLargo.Name = "cbTextoLargo"
        Me.cbTextoLargo.Size = New System.Drawing.Size(244, 17)
        Me.cbTextoLargo.TabIndex = 1
        Me.cbTextoLargo.Text = "Incluir textos largos"
        Me.cbTextoLargo.UseVisualStyleBackColor = True
        '
        'cbPrecios
        '
        Me.cbPrecios.AutoSize = True
        Me.cbPrecios.Location = New System.Drawing.Point(12, 40)
        Me.cbPrecios.Name = "cbPrecios"
        Me.cbPrecios.Size = New System.Drawing.Size(244, 17)
        Me.cbPrecios.TabIndex = 2
        Me.cbPrecios.Text = "Incluir precios"
        Me.cbPrecios.UseVisualStyleBackColor = True
        '
        'cbLineas
        '
        Me.cbLineas.AutoSize = True
        Me.cbLineas.Location = New System.Drawing.Point(12, 62)
        Me.cbLineas.Name = "cbLineas"
        Me.cbLineas.Size = New System.Drawing.Size(244, 17)
        Me.cbLineas.TabIndex = 3
        Me.cbLineas.Text = "Incluir líneas de descomposición"
        Me.cbLineas.UseVisualStyleBackColor = True
        '
        'cbNulos
        '
        Me.cbNulos.AutoSize = True
        Me.cbNulos.Location = New System.Drawing.Point(12, 84)
        Me.cbNulos.Name = "cbNulos"
        Me.cbNulos.Size = New System.Drawing.Size(244, 17)
        Me.cbNulos.TabIndex = 4
        Me.cbNulos.Text = "Incluir conceptos nulos"
        Me.cbNulos.UseVisualStyleBackColor = True
        '
        'cbTotalEnLetra
        '
        Me.cbTotalEnLetra.AutoSize = True
        Me.cbTotalEnLetra.Location = New System.Drawing.Point(12, 106)
        Me.cbTotalEnLetra.Name = "cbTotalEnLetra"
        Me.cbTotalEnLetra.Size = New System.Drawing.Size(244, 17)
        Me.cbTotalEnLetra.TabIndex = 5
        Me.cbTotalEnLetra.Text = "Incluir total en letra"
        Me.cbTotalEnLetra.UseVisualStyleBackColor = True
        '
        'gbCabecera
        '
        Me.gbCabecera.Controls.Add(Me.cbCab1)
        Me.gbCabecera.Controls.Add(Me.cbCab2)
        Me.gbCabecera.Controls.Add(Me.cbCab3)
        Me.gbCabecera.Location = New System.Drawing.Point(290, 8)
        Me.gbCabecera.Name = "gbCabecera"
        Me.gbCabecera.Size = New System.Drawing.Size(268, 90)
        Me.gbCabecera.TabIndex = 6
        Me.gbCabecera.Text = "Cabecera"
        Me.gbCabecera.TabStop = False
        '
        'cbCab1
        '
        Me.cbCab1.Location = New System.Drawing.Point(12, 18)
        Me.cbCab1.Name = "cbCab1"
        Me.cbCab1.Size = New System.Drawing.Size(244, 21)
        Me.cbCab1.TabIndex = 7
        '
        'cbCab2
        '
        Me.cbCab2.Location = New System.Drawing.Point(12, 41)
        Me.cbCab2.Name = "cbCab2"
        Me.cbCab2.Size = New System.Drawing.Size(244, 21)
        Me.cbCab2.TabIndex = 8
        '
        'cbCab3
        '
        Me.cbCab3.Location = New System.Drawing.Point(12, 64)
        Me.cbCab3.Name = "cbCab3"
        Me.cbCab3.Size = New System.Drawing.Size(244, 21)
        Me.cbCab3.TabIndex = 9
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
        Me.gbPie.TabIndex = 10
        Me.gbPie.Text = "Pie de página"
        Me.gbPie.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Lugar y fecha"
        '
        'tbFecha
        '
        Me.tbFecha.Location = New System.Drawing.Point(12, 32)
        Me.tbFecha.Name = "tbFecha"
        Me.tbFecha.Size = New System.Drawing.Size(178, 20)
        Me.tbFecha.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(196, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Página inicial"
        '
        'tbPag
        '
        Me.tbPag.Location = New System.Drawing.Point(208, 32)
        Me.tbPag.Name = "tbPag"
        Me.tbPag.Size = New System.Drawing.Size(45, 20)
        Me.tbPag.TabIndex = 14
        Me.tbPag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(12, 180)
        Me.cbLogotipo.Name = "cbLogotipo"
        Me.cbLogotipo.Size = New System.Drawing.Size(100, 17)
        Me.cbLogotipo.TabIndex = 15
        Me.cbLogotipo.Text = "Incluir logotipo"
        Me.cbLogotipo.UseVisualStyleBackColor = True
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Location = New System.Drawing.Point(116, 176)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(80, 25)
        Me.btConfigurarLogo.TabIndex = 16
        Me.btConfigurarLogo.Text = "Logotipo ..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'btMargenes
        '
        Me.btMargenes.Location = New System.Drawing.Point(202, 176)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(80, 25)
        Me.btMargenes.TabIndex = 17
        Me.btMargenes.Text = "Márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Location = New System.Drawing.Point(468, 176)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 25)
        Me.btContinuar.TabIndex = 18
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(372, 176)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(90, 25)
        Me.btCancelar.TabIndex = 19
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.Location = New System.Drawing.Point(276, 176)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(90, 25)
        Me.btVolver.TabIndex = 20
        Me.btVolver.Text = "<< Volver"
        Me.btVolver.UseVisualStyleBackColor = True
        '
        'frmReportVC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 213)
        Me.Controls.Add(Me.gbOpciones)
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
        Me.Name = "frmReportVC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Listado de conceptos"
        Me.gbOpciones.ResumeLayout(False)
        Me.gbOpciones.PerformLayout()
        Me.gbCabecera.ResumeLayout(False)
        Me.gbCabecera.PerformLayout()
        Me.gbPie.ResumeLayout(False)
        Me.gbPie.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbOpciones As System.Windows.Forms.GroupBox
    Friend WithEvents cbTextoLargo As System.Windows.Forms.CheckBox
    Friend WithEvents cbPrecios As System.Windows.Forms.CheckBox
    Friend WithEvents cbLineas As System.Windows.Forms.CheckBox
    Friend WithEvents cbNulos As System.Windows.Forms.CheckBox
    Friend WithEvents cbTotalEnLetra As System.Windows.Forms.CheckBox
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
