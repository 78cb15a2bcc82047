<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExcel_Config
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExcel_Config))
        Me.cbFuente = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbEstilo = New System.Windows.Forms.CheckBox
        Me.cbColor = New System.Windows.Forms.CheckBox
        Me.cbTamaño = New System.Windows.Forms.CheckBox
        Me.cbSubrayado = New System.Windows.Forms.CheckBox
        Me.cbAlineación = New System.Windows.Forms.CheckBox
        Me.cbFondo = New System.Windows.Forms.CheckBox
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btAplicar = New System.Windows.Forms.Button
        Me.btDefecto = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbFuente
        '
        Me.cbFuente.AutoSize = True
        Me.cbFuente.Location = New System.Drawing.Point(48, 51)
        Me.cbFuente.Name = "cbFuente"
        Me.cbFuente.Size = New System.Drawing.Size(60, 17)
        Me.cbFuente.TabIndex = 0
        Me.cbFuente.Text = "Fuente"
        Me.cbFuente.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(488, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "   Seleccione los parámetros que desea que se comparen para diferenciar unos elem" & _
            "entos de otros."
        '
        'cbEstilo
        '
        Me.cbEstilo.AutoSize = True
        Me.cbEstilo.Location = New System.Drawing.Point(48, 74)
        Me.cbEstilo.Name = "cbEstilo"
        Me.cbEstilo.Size = New System.Drawing.Size(130, 17)
        Me.cbEstilo.TabIndex = 2
        Me.cbEstilo.Text = "Estilo (negrita, itálica)"
        Me.cbEstilo.UseVisualStyleBackColor = True
        '
        'cbColor
        '
        Me.cbColor.AutoSize = True
        Me.cbColor.Location = New System.Drawing.Point(198, 51)
        Me.cbColor.Name = "cbColor"
        Me.cbColor.Size = New System.Drawing.Size(51, 17)
        Me.cbColor.TabIndex = 3
        Me.cbColor.Text = "Color"
        Me.cbColor.UseVisualStyleBackColor = True
        '
        'cbTamaño
        '
        Me.cbTamaño.AutoSize = True
        Me.cbTamaño.Location = New System.Drawing.Point(198, 74)
        Me.cbTamaño.Name = "cbTamaño"
        Me.cbTamaño.Size = New System.Drawing.Size(64, 17)
        Me.cbTamaño.TabIndex = 4
        Me.cbTamaño.Text = "Tamaño"
        Me.cbTamaño.UseVisualStyleBackColor = True
        '
        'cbSubrayado
        '
        Me.cbSubrayado.AutoSize = True
        Me.cbSubrayado.Location = New System.Drawing.Point(313, 51)
        Me.cbSubrayado.Name = "cbSubrayado"
        Me.cbSubrayado.Size = New System.Drawing.Size(78, 17)
        Me.cbSubrayado.TabIndex = 5
        Me.cbSubrayado.Text = "Subrayado"
        Me.cbSubrayado.UseVisualStyleBackColor = True
        '
        'cbAlineación
        '
        Me.cbAlineación.AutoSize = True
        Me.cbAlineación.Location = New System.Drawing.Point(313, 74)
        Me.cbAlineación.Name = "cbAlineación"
        Me.cbAlineación.Size = New System.Drawing.Size(74, 17)
        Me.cbAlineación.TabIndex = 6
        Me.cbAlineación.Text = "Alineación"
        Me.cbAlineación.UseVisualStyleBackColor = True
        '
        'cbFondo
        '
        Me.cbFondo.AutoSize = True
        Me.cbFondo.Location = New System.Drawing.Point(48, 97)
        Me.cbFondo.Name = "cbFondo"
        Me.cbFondo.Size = New System.Drawing.Size(56, 17)
        Me.cbFondo.TabIndex = 7
        Me.cbFondo.Text = "Fondo"
        Me.cbFondo.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(445, 91)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(88, 26)
        Me.btCancelar.TabIndex = 22
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAplicar
        '
        Me.btAplicar.Location = New System.Drawing.Point(445, 53)
        Me.btAplicar.Name = "btAplicar"
        Me.btAplicar.Size = New System.Drawing.Size(88, 26)
        Me.btAplicar.TabIndex = 21
        Me.btAplicar.Text = "Aplicar"
        Me.btAplicar.UseVisualStyleBackColor = True
        '
        'btDefecto
        '
        Me.btDefecto.Font = New System.Drawing.Font("Tahoma", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btDefecto.Location = New System.Drawing.Point(225, 97)
        Me.btDefecto.Name = "btDefecto"
        Me.btDefecto.Size = New System.Drawing.Size(104, 29)
        Me.btDefecto.TabIndex = 23
        Me.btDefecto.Text = "Reestablecer configuración por defecto"
        Me.btDefecto.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btDefecto)
        Me.GroupBox1.Controls.Add(Me.cbFuente)
        Me.GroupBox1.Controls.Add(Me.btCancelar)
        Me.GroupBox1.Controls.Add(Me.cbEstilo)
        Me.GroupBox1.Controls.Add(Me.btAplicar)
        Me.GroupBox1.Controls.Add(Me.cbColor)
        Me.GroupBox1.Controls.Add(Me.cbFondo)
        Me.GroupBox1.Controls.Add(Me.cbTamaño)
        Me.GroupBox1.Controls.Add(Me.cbAlineación)
        Me.GroupBox1.Controls.Add(Me.cbSubrayado)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 307)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(561, 134)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Configuración avanzada"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(561, 79)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Resultados no esperados"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(549, 58)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 97)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(561, 204)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Soluciones"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 150)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(549, 49)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(549, 60)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(549, 73)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'frmExcel_Config
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(609, 452)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExcel_Config"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importar presupuesto en Excel"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbFuente As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbEstilo As System.Windows.Forms.CheckBox
    Friend WithEvents cbColor As System.Windows.Forms.CheckBox
    Friend WithEvents cbTamaño As System.Windows.Forms.CheckBox
    Friend WithEvents cbSubrayado As System.Windows.Forms.CheckBox
    Friend WithEvents cbAlineación As System.Windows.Forms.CheckBox
    Friend WithEvents cbFondo As System.Windows.Forms.CheckBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAplicar As System.Windows.Forms.Button
    Friend WithEvents btDefecto As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
