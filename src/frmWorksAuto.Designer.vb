<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWorksAuto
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
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.dgTrabajos = New System.Windows.Forms.DataGridView
        Me.tbAyuda = New System.Windows.Forms.TextBox
        Me.btAnterior = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btSiguiente = New System.Windows.Forms.Button
        CType(Me.dgTrabajos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(600, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(600, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Marque las dependencias en las que se realiza cada trabajo"
        '
        'dgTrabajos
        '
        Me.dgTrabajos.Location = New System.Drawing.Point(12, 47)
        Me.dgTrabajos.Name = "dgTrabajos"
        Me.dgTrabajos.Size = New System.Drawing.Size(600, 300)
        Me.dgTrabajos.TabIndex = 2
        Me.dgTrabajos.AllowUserToAddRows = False
        Me.dgTrabajos.AllowUserToDeleteRows = False
        Me.dgTrabajos.RowHeadersVisible = False
        Me.dgTrabajos.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        '
        'tbAyuda
        '
        Me.tbAyuda.Location = New System.Drawing.Point(12, 353)
        Me.tbAyuda.Name = "tbAyuda"
        Me.tbAyuda.Size = New System.Drawing.Size(600, 48)
        Me.tbAyuda.TabIndex = 3
        Me.tbAyuda.Multiline = True
        Me.tbAyuda.ReadOnly = True
        Me.tbAyuda.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'btAnterior
        '
        Me.btAnterior.Location = New System.Drawing.Point(330, 410)
        Me.btAnterior.Name = "btAnterior"
        Me.btAnterior.Size = New System.Drawing.Size(90, 25)
        Me.btAnterior.TabIndex = 4
        Me.btAnterior.Text = "<< Atrás"
        Me.btAnterior.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(426, 410)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(90, 25)
        Me.btCancelar.TabIndex = 5
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btSiguiente
        '
        Me.btSiguiente.Location = New System.Drawing.Point(522, 410)
        Me.btSiguiente.Name = "btSiguiente"
        Me.btSiguiente.Size = New System.Drawing.Size(90, 25)
        Me.btSiguiente.TabIndex = 6
        Me.btSiguiente.Text = "Siguiente >>"
        Me.btSiguiente.UseVisualStyleBackColor = True
        '
        'frmWorksAuto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 447)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgTrabajos)
        Me.Controls.Add(Me.tbAyuda)
        Me.Controls.Add(Me.btAnterior)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btSiguiente)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWorksAuto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trabajos a realizar"
        CType(Me.dgTrabajos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgTrabajos As System.Windows.Forms.DataGridView
    Friend WithEvents tbAyuda As System.Windows.Forms.TextBox
    Friend WithEvents btAnterior As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btSiguiente As System.Windows.Forms.Button
End Class
