<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeleteCant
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

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbTipo = New System.Windows.Forms.CheckBox()
        Me.cbReal = New System.Windows.Forms.CheckBox()
        Me.cbCertificado = New System.Windows.Forms.CheckBox()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.btContinuar = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbTipo)
        Me.GroupBox1.Controls.Add(Me.cbReal)
        Me.GroupBox1.Controls.Add(Me.cbCertificado)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(281, 96)
        Me.GroupBox1.Text = "Cantidades a eliminar"
        '
        'cbTipo
        '
        Me.cbTipo.Location = New System.Drawing.Point(25, 19)
        Me.cbTipo.Name = "cbTipo"
        Me.cbTipo.Size = New System.Drawing.Size(200, 17)
        Me.cbTipo.Text = "Presupuesto tipo"
        Me.cbTipo.UseVisualStyleBackColor = True
        Me.cbTipo.AutoSize = True
        '
        'cbReal
        '
        Me.cbReal.Location = New System.Drawing.Point(25, 42)
        Me.cbReal.Name = "cbReal"
        Me.cbReal.Size = New System.Drawing.Size(200, 17)
        Me.cbReal.Text = "Presupuesto real (mediciones)"
        Me.cbReal.UseVisualStyleBackColor = True
        Me.cbReal.AutoSize = True
        '
        'cbCertificado
        '
        Me.cbCertificado.Location = New System.Drawing.Point(25, 65)
        Me.cbCertificado.Name = "cbCertificado"
        Me.cbCertificado.Size = New System.Drawing.Size(200, 17)
        Me.cbCertificado.Text = "Certificación"
        Me.cbCertificado.UseVisualStyleBackColor = True
        Me.cbCertificado.AutoSize = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(62, 123)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(65, 30)
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Location = New System.Drawing.Point(171, 123)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(84, 30)
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'frmDeleteCant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(309, 168)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btContinuar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.CancelButton = Me.btCancelar
        Me.TopMost = True
        Me.Name = "frmDeleteCant"
        Me.Text = "Eliminar cantidades"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbTipo As System.Windows.Forms.CheckBox
    Friend WithEvents cbReal As System.Windows.Forms.CheckBox
    Friend WithEvents cbCertificado As System.Windows.Forms.CheckBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
End Class
