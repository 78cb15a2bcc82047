<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSupsAuto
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.dgSuperficies = New System.Windows.Forms.DataGridView
        Me.btAnterior = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btSiguiente = New System.Windows.Forms.Button
        CType(Me.dgSuperficies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(480, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Indique la superficie útil de cada dependencia (m²)"
        '
        'dgSuperficies
        '
        Me.dgSuperficies.Location = New System.Drawing.Point(12, 27)
        Me.dgSuperficies.Name = "dgSuperficies"
        Me.dgSuperficies.Size = New System.Drawing.Size(480, 300)
        Me.dgSuperficies.TabIndex = 1
        Me.dgSuperficies.AllowUserToAddRows = False
        Me.dgSuperficies.AllowUserToDeleteRows = False
        Me.dgSuperficies.RowHeadersVisible = False
        Me.dgSuperficies.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        '
        'btAnterior
        '
        Me.btAnterior.Location = New System.Drawing.Point(210, 336)
        Me.btAnterior.Name = "btAnterior"
        Me.btAnterior.Size = New System.Drawing.Size(90, 25)
        Me.btAnterior.TabIndex = 2
        Me.btAnterior.Text = "<< Atrás"
        Me.btAnterior.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(306, 336)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(90, 25)
        Me.btCancelar.TabIndex = 3
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btSiguiente
        '
        Me.btSiguiente.Location = New System.Drawing.Point(402, 336)
        Me.btSiguiente.Name = "btSiguiente"
        Me.btSiguiente.Size = New System.Drawing.Size(90, 25)
        Me.btSiguiente.TabIndex = 4
        Me.btSiguiente.Text = "Siguiente >>"
        Me.btSiguiente.UseVisualStyleBackColor = True
        '
        'frmSupsAuto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(504, 373)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgSuperficies)
        Me.Controls.Add(Me.btAnterior)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btSiguiente)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSupsAuto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Superficies de la obra"
        CType(Me.dgSuperficies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgSuperficies As System.Windows.Forms.DataGridView
    Friend WithEvents btAnterior As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btSiguiente As System.Windows.Forms.Button
End Class
