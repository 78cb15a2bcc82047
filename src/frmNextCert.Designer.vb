<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNextCert
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNextCert))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btAceptar = New System.Windows.Forms.Button
        Me.cbCopiaAnterior = New System.Windows.Forms.CheckBox
        Me.cbResumir = New System.Windows.Forms.CheckBox
        Me.cbAñadirNumero = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(410, 47)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(398, 46)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'btAceptar
        '
        Me.btAceptar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btAceptar.Image = CType(resources.GetObject("btAceptar.Image"), System.Drawing.Image)
        Me.btAceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAceptar.Location = New System.Drawing.Point(324, 168)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(86, 30)
        Me.btAceptar.TabIndex = 2
        Me.btAceptar.Text = "Continuar"
        Me.btAceptar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'cbCopiaAnterior
        '
        Me.cbCopiaAnterior.AutoSize = True
        Me.cbCopiaAnterior.Checked = True
        Me.cbCopiaAnterior.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCopiaAnterior.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCopiaAnterior.Location = New System.Drawing.Point(12, 181)
        Me.cbCopiaAnterior.Name = "cbCopiaAnterior"
        Me.cbCopiaAnterior.Size = New System.Drawing.Size(244, 17)
        Me.cbCopiaAnterior.TabIndex = 4
        Me.cbCopiaAnterior.Text = "Guardar copia seguridad certificación anterior"
        Me.cbCopiaAnterior.UseVisualStyleBackColor = True
        '
        'cbResumir
        '
        Me.cbResumir.AutoSize = True
        Me.cbResumir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbResumir.Location = New System.Drawing.Point(12, 135)
        Me.cbResumir.Name = "cbResumir"
        Me.cbResumir.Size = New System.Drawing.Size(261, 17)
        Me.cbResumir.TabIndex = 37
        Me.cbResumir.Text = "Resumir (juntar líneas de certificación anteriores)"
        Me.cbResumir.UseVisualStyleBackColor = True
        '
        'cbAñadirNumero
        '
        Me.cbAñadirNumero.AutoSize = True
        Me.cbAñadirNumero.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbAñadirNumero.Location = New System.Drawing.Point(12, 158)
        Me.cbAñadirNumero.Name = "cbAñadirNumero"
        Me.cbAñadirNumero.Size = New System.Drawing.Size(289, 17)
        Me.cbAñadirNumero.TabIndex = 38
        Me.cbAñadirNumero.Text = "Añadir indicación número de certificación anterior (c00)"
        Me.cbAñadirNumero.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Firebrick
        Me.Label3.Location = New System.Drawing.Point(12, 226)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(395, 46)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "ADVERTENCIA:  Hemos detectado que no generó la hoja resumen de la certificación ant" & _
            "erior, compruebe que se tramitó dicha certificación antes de continuar."
        '
        'frmNextCert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(426, 276)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbAñadirNumero)
        Me.Controls.Add(Me.cbResumir)
        Me.Controls.Add(Me.cbCopiaAnterior)
        Me.Controls.Add(Me.btAceptar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNextCert"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Siguiente certificación"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btAceptar As System.Windows.Forms.Button
    Friend WithEvents cbCopiaAnterior As System.Windows.Forms.CheckBox
    Friend WithEvents cbResumir As System.Windows.Forms.CheckBox
    Friend WithEvents cbAñadirNumero As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
