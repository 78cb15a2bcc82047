<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportCT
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
        Me.gbRutaB = New System.Windows.Forms.GroupBox
        Me.tbRutaB = New System.Windows.Forms.TextBox
        Me.btRutaB = New System.Windows.Forms.Button
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btVolver = New System.Windows.Forms.Button
        Me.gbAlcance.SuspendLayout()
        Me.gbRutaB.SuspendLayout()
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
        'gbRutaB
        '
        Me.gbRutaB.Controls.Add(Me.tbRutaB)
        Me.gbRutaB.Controls.Add(Me.btRutaB)
        Me.gbRutaB.Location = New System.Drawing.Point(290, 8)
        Me.gbRutaB.Name = "gbRutaB"
        Me.gbRutaB.Size = New System.Drawing.Size(268, 50)
        Me.gbRutaB.TabIndex = 7
        Me.gbRutaB.Text = "Presupuesto B"
        Me.gbRutaB.TabStop = False
        '
        'tbRutaB
        '
        Me.tbRutaB.Location = New System.Drawing.Point(12, 18)
        Me.tbRutaB.Name = "tbRutaB"
        Me.tbRutaB.Size = New System.Drawing.Size(212, 20)
        Me.tbRutaB.TabIndex = 8
        '
        'btRutaB
        '
        Me.btRutaB.Location = New System.Drawing.Point(228, 17)
        Me.btRutaB.Name = "btRutaB"
        Me.btRutaB.Size = New System.Drawing.Size(28, 22)
        Me.btRutaB.TabIndex = 9
        Me.btRutaB.Text = "..."
        Me.btRutaB.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Location = New System.Drawing.Point(468, 106)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 25)
        Me.btContinuar.TabIndex = 10
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(372, 106)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(90, 25)
        Me.btCancelar.TabIndex = 11
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.Location = New System.Drawing.Point(276, 106)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(90, 25)
        Me.btVolver.TabIndex = 12
        Me.btVolver.Text = "<< Volver"
        Me.btVolver.UseVisualStyleBackColor = True
        '
        'frmReportCT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 143)
        Me.Controls.Add(Me.gbAlcance)
        Me.Controls.Add(Me.gbRutaB)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btVolver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportCT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Comparación de textos"
        Me.gbAlcance.ResumeLayout(False)
        Me.gbAlcance.PerformLayout()
        Me.gbRutaB.ResumeLayout(False)
        Me.gbRutaB.PerformLayout()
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
    Friend WithEvents gbRutaB As System.Windows.Forms.GroupBox
    Friend WithEvents tbRutaB As System.Windows.Forms.TextBox
    Friend WithEvents btRutaB As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btVolver As System.Windows.Forms.Button
End Class
