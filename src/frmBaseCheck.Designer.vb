<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseCheck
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
        Me.tbResultado = New System.Windows.Forms.TextBox()
        Me.btComprobar = New System.Windows.Forms.Button()
        Me.btPerdidos = New System.Windows.Forms.Button()
        Me.btCondiciones = New System.Windows.Forms.Button()
        Me.btRestaurar = New System.Windows.Forms.Button()
        Me.btCerrar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tbResultado
        '
        Me.tbResultado.Location = New System.Drawing.Point(12, 12)
        Me.tbResultado.Name = "tbResultado"
        Me.tbResultado.Size = New System.Drawing.Size(396, 180)
        Me.tbResultado.Text = ""
        Me.tbResultado.Multiline = True
        Me.tbResultado.ReadOnly = True
        Me.tbResultado.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'btComprobar
        '
        Me.btComprobar.Location = New System.Drawing.Point(12, 205)
        Me.btComprobar.Name = "btComprobar"
        Me.btComprobar.Size = New System.Drawing.Size(190, 28)
        Me.btComprobar.Text = "Comprobar integridad"
        Me.btComprobar.UseVisualStyleBackColor = True
        '
        'btPerdidos
        '
        Me.btPerdidos.Location = New System.Drawing.Point(218, 205)
        Me.btPerdidos.Name = "btPerdidos"
        Me.btPerdidos.Size = New System.Drawing.Size(190, 28)
        Me.btPerdidos.Text = "Eliminar elementos perdidos"
        Me.btPerdidos.UseVisualStyleBackColor = True
        '
        'btCondiciones
        '
        Me.btCondiciones.Location = New System.Drawing.Point(12, 240)
        Me.btCondiciones.Name = "btCondiciones"
        Me.btCondiciones.Size = New System.Drawing.Size(190, 28)
        Me.btCondiciones.Text = "Revisar condiciones y fórmulas"
        Me.btCondiciones.UseVisualStyleBackColor = True
        '
        'btRestaurar
        '
        Me.btRestaurar.Location = New System.Drawing.Point(218, 240)
        Me.btRestaurar.Name = "btRestaurar"
        Me.btRestaurar.Size = New System.Drawing.Size(190, 28)
        Me.btRestaurar.Text = "Restaurar integridad"
        Me.btRestaurar.UseVisualStyleBackColor = True
        '
        'btCerrar
        '
        Me.btCerrar.Location = New System.Drawing.Point(324, 272)
        Me.btCerrar.Name = "btCerrar"
        Me.btCerrar.Size = New System.Drawing.Size(84, 24)
        Me.btCerrar.Text = "Cerrar"
        Me.btCerrar.UseVisualStyleBackColor = True
        '
        'frmBaseCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.Controls.Add(Me.tbResultado)
        Me.Controls.Add(Me.btComprobar)
        Me.Controls.Add(Me.btPerdidos)
        Me.Controls.Add(Me.btCondiciones)
        Me.Controls.Add(Me.btRestaurar)
        Me.Controls.Add(Me.btCerrar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmBaseCheck"
        Me.Text = "Comprobación de la base"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbResultado As System.Windows.Forms.TextBox
    Friend WithEvents btComprobar As System.Windows.Forms.Button
    Friend WithEvents btPerdidos As System.Windows.Forms.Button
    Friend WithEvents btCondiciones As System.Windows.Forms.Button
    Friend WithEvents btRestaurar As System.Windows.Forms.Button
    Friend WithEvents btCerrar As System.Windows.Forms.Button
End Class
