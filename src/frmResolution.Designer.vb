<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResolution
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
        Me.chkResolution = New System.Windows.Forms.CheckBox()
        Me.btAceptar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(336, 60)
        Me.Label1.Text = "La resolución de su pantalla es inferior a 1024 píxeles de ancho. Algunas ventanas del programa no se verán completas. Se recomienda una resolución de 1024 x 768 o superior."
        '
        'chkResolution
        '
        Me.chkResolution.Location = New System.Drawing.Point(12, 80)
        Me.chkResolution.Name = "chkResolution"
        Me.chkResolution.Size = New System.Drawing.Size(250, 17)
        Me.chkResolution.Text = "No volver a mostrar este aviso"
        Me.chkResolution.UseVisualStyleBackColor = True
        Me.chkResolution.AutoSize = True
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(264, 102)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(84, 30)
        Me.btAceptar.Text = "Aceptar"
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'frmResolution
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 140)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkResolution)
        Me.Controls.Add(Me.btAceptar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.AcceptButton = Me.btAceptar
        Me.TopMost = True
        Me.Name = "frmResolution"
        Me.Text = "Resolución de pantalla"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkResolution As System.Windows.Forms.CheckBox
    Friend WithEvents btAceptar As System.Windows.Forms.Button
End Class
