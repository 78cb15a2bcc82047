<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportLO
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
        Me.gbAlcance = New System.Windows.Forms.GroupBox
        Me.rbTodos = New System.Windows.Forms.RadioButton
        Me.rbCapitulos = New System.Windows.Forms.RadioButton
        Me.cbDesde = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbHasta = New System.Windows.Forms.ComboBox
        Me.rbSeleccion = New System.Windows.Forms.RadioButton
        Me.gbPresupuesto = New System.Windows.Forms.GroupBox
        Me.rbReal = New System.Windows.Forms.RadioButton
        Me.rbTipo = New System.Windows.Forms.RadioButton
        Me.gbOpciones = New System.Windows.Forms.GroupBox
        Me.cbObservaciones = New System.Windows.Forms.CheckBox
        Me.cbAdjuntos = New System.Windows.Forms.CheckBox
        Me.cbTextoLargo = New System.Windows.Forms.CheckBox
        Me.cbPrecios = New System.Windows.Forms.CheckBox
        Me.cbLineas = New System.Windows.Forms.CheckBox
        Me.cbIndicesCap = New System.Windows.Forms.CheckBox
        Me.cbTodasPartidas = New System.Windows.Forms.CheckBox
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
        Me.gbAlcance.SuspendLayout()
        Me.gbPresupuesto.SuspendLayout()
        Me.gbOpciones.SuspendLayout()
        Me.gbCabecera.SuspendLayout()
        Me.gbPie.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbAlcance
        '
        Me.gbAlcance.Controls.Add(Me.rbTodos)
        Me.gbAlcance.Controls.Add(Me.rbCapitulos)
        Me.gbAlcance.Controls.Add(Me.cbDesde)
        Me.gbAlcance.Controls.Add(Me.Label1)
        Me.gbAlcance.Controls.Add(Me.cbHasta)
        Me.gbAlcance.Controls.Add(Me.rbSeleccion)
        Me.gbAlcance.Location = New System.Drawing.Point(12, 8)
        Me.gbAlcance.Name = "gbAlcance"
        Me.gbAlcance.Size = New System.Drawing.Size(268, 88)
        Me.gbAlcance.TabIndex = 0
        Me.gbAlcance.Text = "Alcance"
        Me.gbAlcance.TabStop = False
        '
        'rbTodos
        '
        Me.rbTodos.AutoSize = True
        Me.rbTodos.Location = New System.Drawing.Point(12, 18)
        Me.rbTodos.Name = "rbTodos"
        Me.rbTodos.Size = New System.Drawing.Size(150, 17)
        Me.rbTodos.TabIndex = 1
        Me.rbTodos.Checked = True
        Me.rbTodos.Text = "Todo el presupuesto"
        Me.rbTodos.UseVisualStyleBackColor = True
        '
        'rbCapitulos
        '
        Me.rbCapitulos.AutoSize = True
        Me.rbCapitulos.Location = New System.Drawing.Point(12, 41)
        Me.rbCapitulos.Name = "rbCapitulos"
        Me.rbCapitulos.Size = New System.Drawing.Size(75, 17)
        Me.rbCapitulos.TabIndex = 2
        Me.rbCapitulos.Text = "Capítulos"
        Me.rbCapitulos.UseVisualStyleBackColor = True
        '
        'cbDesde
        '
        Me.cbDesde.Location = New System.Drawing.Point(92, 39)
        Me.cbDesde.Name = "cbDesde"
        Me.cbDesde.Size = New System.Drawing.Size(70, 21)
        Me.cbDesde.TabIndex = 3
        Me.cbDesde.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(166, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(13, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "a"
        '
        'cbHasta
        '
        Me.cbHasta.Location = New System.Drawing.Point(182, 39)
        Me.cbHasta.Name = "cbHasta"
        Me.cbHasta.Size = New System.Drawing.Size(70, 21)
        Me.cbHasta.TabIndex = 5
        Me.cbHasta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'rbSeleccion
        '
        Me.rbSeleccion.AutoSize = True
        Me.rbSeleccion.Location = New System.Drawing.Point(12, 64)
        Me.rbSeleccion.Name = "rbSeleccion"
        Me.rbSeleccion.Size = New System.Drawing.Size(150, 17)
        Me.rbSeleccion.TabIndex = 6
        Me.rbSeleccion.Text = "Selección de la rejilla"
        Me.rbSeleccion.UseVisualStyleBackColor = True
        '
        'gbPresupuesto
        '
        Me.gbPresupuesto.Controls.Add(Me.rbReal)
        Me.gbPresupuesto.Controls.Add(Me.rbTipo)
        Me.gbPresupuesto.Location = New System.Drawing.Point(12, 102)
        Me.gbPresupuesto.Name = "gbPresupuesto"
        Me.gbPresupuesto.Size = New System.Drawing.Size(268, 44)
        Me.gbPresupuesto.TabIndex = 7
        Me.gbPresupuesto.Text = "Presupuesto"
        Me.gbPresupuesto.TabStop = False
        '
        'rbReal
        '
        Me.rbReal.AutoSize = True
        Me.rbReal.Location = New System.Drawing.Point(12, 18)
        Me.rbReal.Name = "rbReal"
        Me.rbReal.Size = New System.Drawing.Size(60, 17)
        Me.rbReal.TabIndex = 8
        Me.rbReal.Checked = True
        Me.rbReal.Text = "Real"
        Me.rbReal.UseVisualStyleBackColor = True
        '
        'rbTipo
        '
        Me.rbTipo.AutoSize = True
        Me.rbTipo.Location = New System.Drawing.Point(100, 18)
        Me.rbTipo.Name = "rbTipo"
        Me.rbTipo.Size = New System.Drawing.Size(60, 17)
        Me.rbTipo.TabIndex = 9
        Me.rbTipo.Text = "Tipo"
        Me.rbTipo.UseVisualStyleBackColor = True
        '
        'gbOpciones
        '
        Me.gbOpciones.Controls.Add(Me.cbObservaciones)
        Me.gbOpciones.Controls.Add(Me.cbAdjuntos)
        Me.gbOpciones.Controls.Add(Me.cbTextoLargo)
        Me.gbOpciones.Controls.Add(Me.cbPrecios)
        Me.gbOpciones.Controls.Add(Me.cbLineas)
        Me.gbOpciones.Controls.Add(Me.cbIndicesCap)
        Me.gbOpciones.Controls.Add(Me.cbTodasPartidas)
        Me.gbOpciones.Location = New System.Drawing.Point(12, 152)
        Me.gbOpciones.Name = "gbOpciones"
        Me.gbOpciones.Size = New System.Drawing.Size(268, 174)
        Me.gbOpciones.TabIndex = 10
        Me.gbOpciones.Text = "Opciones"
        Me.gbOpciones.TabStop = False
        '
        'cbObservaciones
        '
        Me.cbObservaciones.AutoSize = True
        Me.cbObservaciones.Location = New System.Drawing.Point(12, 18)
        Me.cbObservaciones.Name = "cbObservaciones"
        Me.cbObservaciones.Size = New System.Drawing.Size(244, 17)
        Me.cbObservaciones.TabIndex = 11
        Me.cbObservaciones.Text = "Incluir observaciones"
        Me.cbObservaciones.UseVisualStyleBackColor = True
        '
        'cbAdjuntos
        '
        Me.cbAdjuntos.AutoSize = True
        Me.cbAdjuntos.Location = New System.Drawing.Point(12, 40)
        Me.cbAdjuntos.Name = "cbAdjuntos"
        Me.cbAdjuntos.Size = New System.Drawing.Size(244, 17)
        Me.cbAdjuntos.TabIndex = 12
        Me.cbAdjuntos.Text = "Incluir archivos adjuntos"
        Me.cbAdjuntos.UseVisualStyleBackColor = True
        '
        'cbTextoLargo
        '
        Me.cbTextoLargo.AutoSize = True
        Me.cbTextoLargo.Location = New System.Drawing.Point(12, 62)
        Me.cbTextoLargo.Name = "cbTextoLargo"
        Me.cbTextoLargo.Size = New System.Drawing.Size(244, 17)
        Me.cbTextoLargo.TabIndex = 13
        Me.cbTextoLargo.Text = "Incluir textos largos"
        Me.cbTextoLargo.UseVisualStyleBackColor = True
        '
        'cbPrecios
        '
        Me.cbPrecios.AutoSize = True
        Me.cbPrecios.Location = New System.Drawing.Point(12, 84)
        Me.cbPrecios.Name = "cbPrecios"
        Me.cbPrecios.Size = New System.Drawing.Size(244, 17)
        Me.cbPrecios.TabIndex = 14
        Me.cbPrecios.Text = "Incluir precios"
        Me.cbPrecios.UseVisualStyleBackColor = True
        '
        'cbLineas
        '
        Me.cbLineas.AutoSize = True
        Me.cbLineas.Location = New System.Drawing.Point(12, 106)
        Me.cbLineas.Name = "cbLineas"
        Me.cbLineas.Size = New System.Drawing.Size(244, 17)
        Me.cbLineas.TabIndex = 15
        Me.cbLineas.Text = "Incluir líneas de medición"
        Me.cbLineas.UseVisualStyleBackColor = True
        '
        'cbIndicesCap
        '
        Me.cbIndicesCap.AutoSize = True
        Me.cbIndicesCap.Location = New System.Drawing.Point(12, 128)
        Me.cbIndicesCap.Name = "cbIndicesCap"
        Me.cbIndicesCap.Size = New System.Drawing.Size(244, 17)
        Me.cbIndicesCap.TabIndex = 16
        Me.cbIndicesCap.Text = "Índices por código de capítulo"
        Me.cbIndicesCap.UseVisualStyleBackColor = True
        '
        'cbTodasPartidas
        '
        Me.cbTodasPartidas.AutoSize = True
        Me.cbTodasPartidas.Location = New System.Drawing.Point(12, 150)
        Me.cbTodasPartidas.Name = "cbTodasPartidas"
        Me.cbTodasPartidas.Size = New System.Drawing.Size(244, 17)
        Me.cbTodasPartidas.TabIndex = 17
        Me.cbTodasPartidas.Text = "Incluir todas las partidas"
        Me.cbTodasPartidas.UseVisualStyleBackColor = True
        '
        'gbCabecera
        '
        Me.gbCabecera.Controls.Add(Me.cbCab1)
        Me.gbCabecera.Controls.Add(Me.cbCab2)
        Me.gbCabecera.Controls.Add(Me.cbCab3)
        Me.gbCabecera.Location = New System.Drawing.Point(290, 8)
        Me.gbCabecera.Name = "gbCabecera"
        Me.gbCabecera.Size = New System.Drawing.Size(268, 90)
        Me.gbCabecera.TabIndex = 18
        Me.gbCabecera.Text = "Cabecera"
        Me.gbCabecera.TabStop = False
        '
        'cbCab1
        '
        Me.cbCab1.Location = New System.Drawing.Point(12, 18)
        Me.cbCab1.Name = "cbCab1"
        Me.cbCab1.Size = New System.Drawing.Size(244, 21)
        Me.cbCab1.TabIndex = 19
        '
        'cbCab2
        '
        Me.cbCab2.Location = New System.Drawing.Point(12, 41)
        Me.cbCab2.Name = "cbCab2"
        Me.cbCab2.Size = New System.Drawing.Size(244, 21)
        Me.cbCab2.TabIndex = 20
        '
        'cbCab3
        '
        Me.cbCab3.Location = New System.Drawing.Point(12, 64)
        Me.cbCab3.Name = "cbCab3"
        Me.cbCab3.Size = New System.Drawing.Size(244, 21)
        Me.cbCab3.TabIndex = 21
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
        Me.gbPie.TabIndex = 22
        Me.gbPie.Text = "Pie de página"
        Me.gbPie.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Lugar y fecha"
        '
        'tbFecha
        '
        Me.tbFecha.Location = New System.Drawing.Point(12, 32)
        Me.tbFecha.Name = "tbFecha"
        Me.tbFecha.Size = New System.Drawing.Size(178, 20)
        Me.tbFecha.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(196, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Página inicial"
        '
        'tbPag
        '
        Me.tbPag.Location = New System.Drawing.Point(208, 32)
        Me.tbPag.Name = "tbPag"
        Me.tbPag.Size = New System.Drawing.Size(45, 20)
        Me.tbPag.TabIndex = 26
        Me.tbPag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(12, 340)
        Me.cbLogotipo.Name = "cbLogotipo"
        Me.cbLogotipo.Size = New System.Drawing.Size(100, 17)
        Me.cbLogotipo.TabIndex = 27
        Me.cbLogotipo.Text = "Incluir logotipo"
        Me.cbLogotipo.UseVisualStyleBackColor = True
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Location = New System.Drawing.Point(116, 336)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(80, 25)
        Me.btConfigurarLogo.TabIndex = 28
        Me.btConfigurarLogo.Text = "Logotipo ..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'btMargenes
        '
        Me.btMargenes.Location = New System.Drawing.Point(202, 336)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(80, 25)
        Me.btMargenes.TabIndex = 29
        Me.btMargenes.Text = "Márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Location = New System.Drawing.Point(468, 336)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 25)
        Me.btContinuar.TabIndex = 30
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(372, 336)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(90, 25)
        Me.btCancelar.TabIndex = 31
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.Location = New System.Drawing.Point(276, 336)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(90, 25)
        Me.btVolver.TabIndex = 32
        Me.btVolver.Text = "<< Volver"
        Me.btVolver.UseVisualStyleBackColor = True
        '
        'frmReportLO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 373)
        Me.Controls.Add(Me.gbAlcance)
        Me.Controls.Add(Me.gbPresupuesto)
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
        Me.Name = "frmReportLO"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Observaciones y archivos adjuntos"
        Me.gbAlcance.ResumeLayout(False)
        Me.gbAlcance.PerformLayout()
        Me.gbPresupuesto.ResumeLayout(False)
        Me.gbPresupuesto.PerformLayout()
        Me.gbOpciones.ResumeLayout(False)
        Me.gbOpciones.PerformLayout()
        Me.gbCabecera.ResumeLayout(False)
        Me.gbCabecera.PerformLayout()
        Me.gbPie.ResumeLayout(False)
        Me.gbPie.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbAlcance As System.Windows.Forms.GroupBox
    Friend WithEvents rbTodos As System.Windows.Forms.RadioButton
    Friend WithEvents rbCapitulos As System.Windows.Forms.RadioButton
    Friend WithEvents cbDesde As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbHasta As System.Windows.Forms.ComboBox
    Friend WithEvents rbSeleccion As System.Windows.Forms.RadioButton
    Friend WithEvents gbPresupuesto As System.Windows.Forms.GroupBox
    Friend WithEvents rbReal As System.Windows.Forms.RadioButton
    Friend WithEvents rbTipo As System.Windows.Forms.RadioButton
    Friend WithEvents gbOpciones As System.Windows.Forms.GroupBox
    Friend WithEvents cbObservaciones As System.Windows.Forms.CheckBox
    Friend WithEvents cbAdjuntos As System.Windows.Forms.CheckBox
    Friend WithEvents cbTextoLargo As System.Windows.Forms.CheckBox
    Friend WithEvents cbPrecios As System.Windows.Forms.CheckBox
    Friend WithEvents cbLineas As System.Windows.Forms.CheckBox
    Friend WithEvents cbIndicesCap As System.Windows.Forms.CheckBox
    Friend WithEvents cbTodasPartidas As System.Windows.Forms.CheckBox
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
