<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMargins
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
        Me.tbSuperior = New System.Windows.Forms.TextBox
        Me.LabelCm1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbInferior = New System.Windows.Forms.TextBox
        Me.LabelCm2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbIzquierdo = New System.Windows.Forms.TextBox
        Me.LabelCm3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbDerecho = New System.Windows.Forms.TextBox
        Me.LabelCm4 = New System.Windows.Forms.Label
        Me.btRestaurar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btAceptar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Superior"
        '
        'tbSuperior
        '
        Me.tbSuperior.Location = New System.Drawing.Point(90, 12)
        Me.tbSuperior.Name = "tbSuperior"
        Me.tbSuperior.Size = New System.Drawing.Size(60, 20)
        Me.tbSuperior.TabIndex = 1
        Me.tbSuperior.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelCm1
        '
        Me.LabelCm1.AutoSize = True
        Me.LabelCm1.Location = New System.Drawing.Point(156, 15)
        Me.LabelCm1.Name = "LabelCm1"
        Me.LabelCm1.Size = New System.Drawing.Size(21, 13)
        Me.LabelCm1.TabIndex = 2
        Me.LabelCm1.Text = "cm"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Inferior"
        '
        'tbInferior
        '
        Me.tbInferior.Location = New System.Drawing.Point(90, 38)
        Me.tbInferior.Name = "tbInferior"
        Me.tbInferior.Size = New System.Drawing.Size(60, 20)
        Me.tbInferior.TabIndex = 4
        Me.tbInferior.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelCm2
        '
        Me.LabelCm2.AutoSize = True
        Me.LabelCm2.Location = New System.Drawing.Point(156, 41)
        Me.LabelCm2.Name = "LabelCm2"
        Me.LabelCm2.Size = New System.Drawing.Size(21, 13)
        Me.LabelCm2.TabIndex = 5
        Me.LabelCm2.Text = "cm"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Izquierdo"
        '
        'tbIzquierdo
        '
        Me.tbIzquierdo.Location = New System.Drawing.Point(90, 64)
        Me.tbIzquierdo.Name = "tbIzquierdo"
        Me.tbIzquierdo.Size = New System.Drawing.Size(60, 20)
        Me.tbIzquierdo.TabIndex = 7
        Me.tbIzquierdo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelCm3
        '
        Me.LabelCm3.AutoSize = True
        Me.LabelCm3.Location = New System.Drawing.Point(156, 67)
        Me.LabelCm3.Name = "LabelCm3"
        Me.LabelCm3.Size = New System.Drawing.Size(21, 13)
        Me.LabelCm3.TabIndex = 8
        Me.LabelCm3.Text = "cm"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Derecho"
        '
        'tbDerecho
        '
        Me.tbDerecho.Location = New System.Drawing.Point(90, 90)
        Me.tbDerecho.Name = "tbDerecho"
        Me.tbDerecho.Size = New System.Drawing.Size(60, 20)
        Me.tbDerecho.TabIndex = 10
        Me.tbDerecho.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelCm4
        '
        Me.LabelCm4.AutoSize = True
        Me.LabelCm4.Location = New System.Drawing.Point(156, 93)
        Me.LabelCm4.Name = "LabelCm4"
        Me.LabelCm4.Size = New System.Drawing.Size(21, 13)
        Me.LabelCm4.TabIndex = 11
        Me.LabelCm4.Text = "cm"
        '
        'btRestaurar
        '
        Me.btRestaurar.Location = New System.Drawing.Point(12, 120)
        Me.btRestaurar.Name = "btRestaurar"
        Me.btRestaurar.Size = New System.Drawing.Size(80, 25)
        Me.btRestaurar.TabIndex = 12
        Me.btRestaurar.Text = "Restaurar"
        Me.btRestaurar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(98, 120)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(80, 25)
        Me.btCancelar.TabIndex = 13
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(184, 120)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(80, 25)
        Me.btAceptar.TabIndex = 14
        Me.btAceptar.Text = "Aceptar"
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'frmMargins
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(276, 157)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbSuperior)
        Me.Controls.Add(Me.LabelCm1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbInferior)
        Me.Controls.Add(Me.LabelCm2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbIzquierdo)
        Me.Controls.Add(Me.LabelCm3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbDerecho)
        Me.Controls.Add(Me.LabelCm4)
        Me.Controls.Add(Me.btRestaurar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btAceptar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMargins"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Márgenes del listado"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbSuperior As System.Windows.Forms.TextBox
    Friend WithEvents LabelCm1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbInferior As System.Windows.Forms.TextBox
    Friend WithEvents LabelCm2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbIzquierdo As System.Windows.Forms.TextBox
    Friend WithEvents LabelCm3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbDerecho As System.Windows.Forms.TextBox
    Friend WithEvents LabelCm4 As System.Windows.Forms.Label
    Friend WithEvents btRestaurar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAceptar As System.Windows.Forms.Button
End Class
