<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportLI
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
        Me.gbOpciones = New System.Windows.Forms.GroupBox
        Me.cbCodigos = New System.Windows.Forms.CheckBox
        Me.cbTextoCorto = New System.Windows.Forms.CheckBox
        Me.cbTextoLargo = New System.Windows.Forms.CheckBox
        Me.cbPrecios = New System.Windows.Forms.CheckBox
        Me.cbTituloImagen = New System.Windows.Forms.CheckBox
        Me.gbFormato = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbbFormato = New System.Windows.Forms.ComboBox
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btVolver = New System.Windows.Forms.Button
        Me.gbAlcance.SuspendLayout()
        Me.gbOpciones.SuspendLayout()
        Me.gbFormato.SuspendLayout()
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
        'gbOpciones
        '
        Me.gbOpciones.Controls.Add(Me.cbCodigos)
        Me.gbOpciones.Controls.Add(Me.cbTextoCorto)
        Me.gbOpciones.Controls.Add(Me.cbTextoLargo)
        Me.gbOpciones.Controls.Add(Me.cbPrecios)
        Me.gbOpciones.Controls.Add(Me.cbTituloImagen)
        Me.gbOpciones.Location = New System.Drawing.Point(290, 8)
        Me.gbOpciones.Name = "gbOpciones"
        Me.gbOpciones.Size = New System.Drawing.Size(268, 130)
        Me.gbOpciones.TabIndex = 7
        Me.gbOpciones.Text = "Opciones"
        Me.gbOpciones.TabStop = False
        '
        'cbCodigos
        '
        Me.cbCodigos.AutoSize = True
        Me.cbCodigos.Location = New System.Drawing.Point(12, 18)
        Me.cbCodigos.Name = "cbCodigos"
        Me.cbCodigos.Size = New System.Drawing.Size(244, 17)
        Me.cbCodigos.TabIndex = 8
        Me.cbCodigos.Text = "Incluir códigos"
        Me.cbCodigos.UseVisualStyleBackColor = True
        '
        'cbTextoCorto
        '
        Me.cbTextoCorto.AutoSize = True
        Me.cbTextoCorto.Location = New System.Drawing.Point(12, 40)
        Me.cbTextoCorto.Name = "cbTextoCorto"
        Me.cbTextoCorto.Size = New System.Drawing.Size(244, 17)
        Me.cbTextoCorto.TabIndex = 9
        Me.cbTextoCorto.Text = "Incluir textos cortos"
        Me.cbTextoCorto.UseVisualStyleBackColor = True
        '
        'cbTextoLargo
        '
        Me.cbTextoLargo.AutoSize = True
        Me.cbTextoLargo.Location = New System.Drawing.Point(12, 62)
        Me.cbTextoLargo.Name = "cbTextoLargo"
        Me.cbTextoLargo.Size = New System.Drawing.Size(244, 17)
        Me.cbTextoLargo.TabIndex = 10
        Me.cbTextoLargo.Text = "Incluir textos largos"
        Me.cbTextoLargo.UseVisualStyleBackColor = True
        '
        'cbPrecios
        '
        Me.cbPrecios.AutoSize = True
        Me.cbPrecios.Location = New System.Drawing.Point(12, 84)
        Me.cbPrecios.Name = "cbPrecios"
        Me.cbPrecios.Size = New System.Drawing.Size(244, 17)
        Me.cbPrecios.TabIndex = 11
        Me.cbPrecios.Text = "Incluir precios"
        Me.cbPrecios.UseVisualStyleBackColor = True
        '
        'cbTituloImagen
        '
        Me.cbTituloImagen.AutoSize = True
        Me.cbTituloImagen.Location = New System.Drawing.Point(12, 106)
        Me.cbTituloImagen.Name = "cbTituloImagen"
        Me.cbTituloImagen.Size = New System.Drawing.Size(244, 17)
        Me.cbTituloImagen.TabIndex = 12
        Me.cbTituloImagen.Text = "Incluir título de la imagen"
        Me.cbTituloImagen.UseVisualStyleBackColor = True
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.Label5)
        Me.gbFormato.Controls.Add(Me.cbbFormato)
        Me.gbFormato.Location = New System.Drawing.Point(290, 144)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(268, 48)
        Me.gbFormato.TabIndex = 13
        Me.gbFormato.Text = "Formato"
        Me.gbFormato.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 13)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Imágenes por fila"
        '
        'cbbFormato
        '
        Me.cbbFormato.Location = New System.Drawing.Point(120, 18)
        Me.cbbFormato.Name = "cbbFormato"
        Me.cbbFormato.Size = New System.Drawing.Size(60, 21)
        Me.cbbFormato.TabIndex = 15
        Me.cbbFormato.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'btContinuar
        '
        Me.btContinuar.Location = New System.Drawing.Point(468, 202)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 25)
        Me.btContinuar.TabIndex = 16
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(372, 202)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(90, 25)
        Me.btCancelar.TabIndex = 17
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.Location = New System.Drawing.Point(276, 202)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(90, 25)
        Me.btVolver.TabIndex = 18
        Me.btVolver.Text = "<< Volver"
        Me.btVolver.UseVisualStyleBackColor = True
        '
        'frmReportLI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 239)
        Me.Controls.Add(Me.gbAlcance)
        Me.Controls.Add(Me.gbOpciones)
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btVolver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportLI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Listado de imágenes"
        Me.gbAlcance.ResumeLayout(False)
        Me.gbAlcance.PerformLayout()
        Me.gbOpciones.ResumeLayout(False)
        Me.gbOpciones.PerformLayout()
        Me.gbFormato.ResumeLayout(False)
        Me.gbFormato.PerformLayout()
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
    Friend WithEvents gbOpciones As System.Windows.Forms.GroupBox
    Friend WithEvents cbCodigos As System.Windows.Forms.CheckBox
    Friend WithEvents cbTextoCorto As System.Windows.Forms.CheckBox
    Friend WithEvents cbTextoLargo As System.Windows.Forms.CheckBox
    Friend WithEvents cbPrecios As System.Windows.Forms.CheckBox
    Friend WithEvents cbTituloImagen As System.Windows.Forms.CheckBox
    Friend WithEvents gbFormato As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbbFormato As System.Windows.Forms.ComboBox
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btVolver As System.Windows.Forms.Button
End Class
