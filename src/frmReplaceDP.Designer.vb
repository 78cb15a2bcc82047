<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReplaceDP
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbOrigen = New System.Windows.Forms.ListBox()
        Me.lbDestino = New System.Windows.Forms.ListBox()
        Me.btMantener = New System.Windows.Forms.Button()
        Me.btReemplazar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(530, 30)
        Me.Label1.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(260, 13)
        Me.Label2.Text = "Descomposición pegada"
        Me.Label2.AutoSize = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(285, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(260, 13)
        Me.Label3.Text = "Descomposición actual"
        Me.Label3.AutoSize = True
        '
        'lbOrigen
        '
        Me.lbOrigen.Location = New System.Drawing.Point(12, 62)
        Me.lbOrigen.Name = "lbOrigen"
        Me.lbOrigen.Size = New System.Drawing.Size(260, 200)
        '
        'lbDestino
        '
        Me.lbDestino.Location = New System.Drawing.Point(285, 62)
        Me.lbDestino.Name = "lbDestino"
        Me.lbDestino.Size = New System.Drawing.Size(260, 200)
        '
        'btMantener
        '
        Me.btMantener.Location = New System.Drawing.Point(150, 280)
        Me.btMantener.Name = "btMantener"
        Me.btMantener.Size = New System.Drawing.Size(120, 30)
        Me.btMantener.Text = "Mantener la actual"
        Me.btMantener.UseVisualStyleBackColor = True
        '
        'btReemplazar
        '
        Me.btReemplazar.Location = New System.Drawing.Point(290, 280)
        Me.btReemplazar.Name = "btReemplazar"
        Me.btReemplazar.Size = New System.Drawing.Size(120, 30)
        Me.btReemplazar.Text = "Reemplazar"
        Me.btReemplazar.UseVisualStyleBackColor = True
        '
        'frmReplaceDP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 330)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lbOrigen)
        Me.Controls.Add(Me.lbDestino)
        Me.Controls.Add(Me.btMantener)
        Me.Controls.Add(Me.btReemplazar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ControlBox = False
        Me.TopMost = True
        Me.Name = "frmReplaceDP"
        Me.Text = "Descomposición existente"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbOrigen As System.Windows.Forms.ListBox
    Friend WithEvents lbDestino As System.Windows.Forms.ListBox
    Friend WithEvents btMantener As System.Windows.Forms.Button
    Friend WithEvents btReemplazar As System.Windows.Forms.Button
End Class
