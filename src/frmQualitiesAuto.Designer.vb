<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQualitiesAuto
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQualitiesAuto))
        Me.Label1 = New System.Windows.Forms.Label
        Me.gbCalidades = New System.Windows.Forms.GroupBox
        Me.tsCalidades2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripComboBox2 = New System.Windows.Forms.ToolStripComboBox
        Me.tsCalidades1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox
        Me.btSiguiente = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btAnterior = New System.Windows.Forms.Button
        Me.gbCalidades.SuspendLayout()
        Me.tsCalidades2.SuspendLayout()
        Me.tsCalidades1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(386, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Seleccione las calidades que más se ajusten al presupuesto que quiere realizar."
        '
        'gbCalidades
        '
        Me.gbCalidades.Controls.Add(Me.tsCalidades2)
        Me.gbCalidades.Controls.Add(Me.tsCalidades1)
        Me.gbCalidades.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbCalidades.Location = New System.Drawing.Point(12, 28)
        Me.gbCalidades.Name = "gbCalidades"
        Me.gbCalidades.Size = New System.Drawing.Size(872, 317)
        Me.gbCalidades.TabIndex = 13
        Me.gbCalidades.TabStop = False
        Me.gbCalidades.Text = "CALIDADES DE LA CONSTRUCCIÓN"
        '
        'tsCalidades2
        '
        Me.tsCalidades2.AutoSize = False
        Me.tsCalidades2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.tsCalidades2.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsCalidades2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsCalidades2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton2, Me.ToolStripComboBox2})
        Me.tsCalidades2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tsCalidades2.Location = New System.Drawing.Point(433, 18)
        Me.tsCalidades2.Name = "tsCalidades2"
        Me.tsCalidades2.ShowItemToolTips = False
        Me.tsCalidades2.Size = New System.Drawing.Size(430, 296)
        Me.tsCalidades2.TabIndex = 4
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.AutoSize = False
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButton2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(420, 20)
        Me.ToolStripButton2.Text = "Calidad (N/2)+1"
        Me.ToolStripButton2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripComboBox2
        '
        Me.ToolStripComboBox2.AutoSize = False
        Me.ToolStripComboBox2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolStripComboBox2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripComboBox2.Name = "ToolStripComboBox2"
        Me.ToolStripComboBox2.Size = New System.Drawing.Size(400, 22)
        Me.ToolStripComboBox2.Text = "Opciones de la calidad (N/2) + 1"
        '
        'tsCalidades1
        '
        Me.tsCalidades1.AutoSize = False
        Me.tsCalidades1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.tsCalidades1.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsCalidades1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsCalidades1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripComboBox1})
        Me.tsCalidades1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tsCalidades1.Location = New System.Drawing.Point(3, 18)
        Me.tsCalidades1.Name = "tsCalidades1"
        Me.tsCalidades1.ShowItemToolTips = False
        Me.tsCalidades1.Size = New System.Drawing.Size(430, 296)
        Me.tsCalidades1.TabIndex = 3
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.AutoSize = False
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButton1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(420, 20)
        Me.ToolStripButton1.Text = "Calidad 1"
        Me.ToolStripButton1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.AutoSize = False
        Me.ToolStripComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolStripComboBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(400, 22)
        Me.ToolStripComboBox1.Text = "Opciones de la calidad 1"
        '
        'btSiguiente
        '
        Me.btSiguiente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btSiguiente.Image = CType(resources.GetObject("btSiguiente.Image"), System.Drawing.Image)
        Me.btSiguiente.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btSiguiente.Location = New System.Drawing.Point(781, 351)
        Me.btSiguiente.Name = "btSiguiente"
        Me.btSiguiente.Size = New System.Drawing.Size(87, 30)
        Me.btSiguiente.TabIndex = 22
        Me.btSiguiente.Text = "Continuar"
        Me.btSiguiente.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btSiguiente.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(693, 351)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(82, 30)
        Me.btCancelar.TabIndex = 21
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAnterior
        '
        Me.btAnterior.Image = CType(resources.GetObject("btAnterior.Image"), System.Drawing.Image)
        Me.btAnterior.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAnterior.Location = New System.Drawing.Point(622, 351)
        Me.btAnterior.Name = "btAnterior"
        Me.btAnterior.Size = New System.Drawing.Size(65, 30)
        Me.btAnterior.TabIndex = 20
        Me.btAnterior.Text = "Atrás  "
        Me.btAnterior.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAnterior.UseVisualStyleBackColor = True
        '
        'frmQualitiesAuto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(889, 395)
        Me.Controls.Add(Me.btSiguiente)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btAnterior)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gbCalidades)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmQualitiesAuto"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Presupuestos automáticos NORNEDOR"
        Me.gbCalidades.ResumeLayout(False)
        Me.tsCalidades2.ResumeLayout(False)
        Me.tsCalidades2.PerformLayout()
        Me.tsCalidades1.ResumeLayout(False)
        Me.tsCalidades1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbCalidades As System.Windows.Forms.GroupBox
    Friend WithEvents tsCalidades2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCalidades1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btSiguiente As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAnterior As System.Windows.Forms.Button
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripComboBox2 As System.Windows.Forms.ToolStripComboBox
End Class
