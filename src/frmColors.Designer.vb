<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColors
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.btColor1 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btColor2 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.btColor3 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.btColor4 = New System.Windows.Forms.Button
        Me.btRestaurar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btAceptar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Color 1"
        '
        'btColor1
        '
        Me.btColor1.Location = New System.Drawing.Point(80, 12)
        Me.btColor1.Name = "btColor1"
        Me.btColor1.Size = New System.Drawing.Size(90, 25)
        Me.btColor1.TabIndex = 1
        Me.btColor1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Color 2"
        '
        'btColor2
        '
        Me.btColor2.Location = New System.Drawing.Point(80, 42)
        Me.btColor2.Name = "btColor2"
        Me.btColor2.Size = New System.Drawing.Size(90, 25)
        Me.btColor2.TabIndex = 3
        Me.btColor2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 77)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Color 3"
        '
        'btColor3
        '
        Me.btColor3.Location = New System.Drawing.Point(80, 72)
        Me.btColor3.Name = "btColor3"
        Me.btColor3.Size = New System.Drawing.Size(90, 25)
        Me.btColor3.TabIndex = 5
        Me.btColor3.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Color 4"
        '
        'btColor4
        '
        Me.btColor4.Location = New System.Drawing.Point(80, 102)
        Me.btColor4.Name = "btColor4"
        Me.btColor4.Size = New System.Drawing.Size(90, 25)
        Me.btColor4.TabIndex = 7
        Me.btColor4.UseVisualStyleBackColor = True
        '
        'btRestaurar
        '
        Me.btRestaurar.Location = New System.Drawing.Point(12, 134)
        Me.btRestaurar.Name = "btRestaurar"
        Me.btRestaurar.Size = New System.Drawing.Size(80, 25)
        Me.btRestaurar.TabIndex = 8
        Me.btRestaurar.Text = "Restaurar"
        Me.btRestaurar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(98, 134)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(80, 25)
        Me.btCancelar.TabIndex = 9
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(184, 134)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(80, 25)
        Me.btAceptar.TabIndex = 10
        Me.btAceptar.Text = "Aceptar"
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'frmColors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(276, 171)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btColor1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btColor2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btColor3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btColor4)
        Me.Controls.Add(Me.btRestaurar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btAceptar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColors"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Colores del listado"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btColor1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btColor2 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btColor3 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btColor4 As System.Windows.Forms.Button
    Friend WithEvents btRestaurar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAceptar As System.Windows.Forms.Button
End Class
