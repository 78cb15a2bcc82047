<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmApplyBase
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
        Me.cbPrecios = New System.Windows.Forms.CheckBox()
        Me.cbTextos = New System.Windows.Forms.CheckBox()
        Me.cbUnidades = New System.Windows.Forms.CheckBox()
        Me.cbSeleccion = New System.Windows.Forms.CheckBox()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.btContinuar = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbPrecios)
        Me.GroupBox1.Controls.Add(Me.cbTextos)
        Me.GroupBox1.Controls.Add(Me.cbUnidades)
        Me.GroupBox1.Controls.Add(Me.cbSeleccion)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(281, 118)
        Me.GroupBox1.Text = "Datos que se tomarán de la base fuente"
        '
        'cbPrecios
        '
        Me.cbPrecios.Location = New System.Drawing.Point(25, 19)
        Me.cbPrecios.Name = "cbPrecios"
        Me.cbPrecios.Size = New System.Drawing.Size(230, 17)
        Me.cbPrecios.Text = "Precios"
        Me.cbPrecios.UseVisualStyleBackColor = True
        Me.cbPrecios.AutoSize = True
        Me.cbPrecios.Checked = True
        '
        'cbTextos
        '
        Me.cbTextos.Location = New System.Drawing.Point(25, 42)
        Me.cbTextos.Name = "cbTextos"
        Me.cbTextos.Size = New System.Drawing.Size(230, 17)
        Me.cbTextos.Text = "Resumen y texto largo"
        Me.cbTextos.UseVisualStyleBackColor = True
        Me.cbTextos.AutoSize = True
        '
        'cbUnidades
        '
        Me.cbUnidades.Location = New System.Drawing.Point(25, 65)
        Me.cbUnidades.Name = "cbUnidades"
        Me.cbUnidades.Size = New System.Drawing.Size(230, 17)
        Me.cbUnidades.Text = "Unidades"
        Me.cbUnidades.UseVisualStyleBackColor = True
        Me.cbUnidades.AutoSize = True
        '
        'cbSeleccion
        '
        Me.cbSeleccion.Location = New System.Drawing.Point(25, 88)
        Me.cbSeleccion.Name = "cbSeleccion"
        Me.cbSeleccion.Size = New System.Drawing.Size(230, 17)
        Me.cbSeleccion.Text = "Sólo las partidas seleccionadas"
        Me.cbSeleccion.UseVisualStyleBackColor = True
        Me.cbSeleccion.AutoSize = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(62, 145)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(65, 30)
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Location = New System.Drawing.Point(171, 145)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(84, 30)
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'frmApplyBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(309, 190)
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
        Me.Name = "frmApplyBase"
        Me.Text = "Aplicar datos de base fuente"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPrecios As System.Windows.Forms.CheckBox
    Friend WithEvents cbTextos As System.Windows.Forms.CheckBox
    Friend WithEvents cbUnidades As System.Windows.Forms.CheckBox
    Friend WithEvents cbSeleccion As System.Windows.Forms.CheckBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
End Class
