<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionsAuto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptionsAuto))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lbOpciones = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btAnterior = New System.Windows.Forms.Button
        Me.gbOpciones = New System.Windows.Forms.GroupBox
        Me.tsOpciones2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.tsOpciones1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.GroupBox2.SuspendLayout()
        Me.gbOpciones.SuspendLayout()
        Me.tsOpciones2.SuspendLayout()
        Me.tsOpciones1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lbOpciones)
        Me.GroupBox2.Location = New System.Drawing.Point(133, 249)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(442, 117)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Especificaciones seleccionadas"
        '
        'lbOpciones
        '
        Me.lbOpciones.FormattingEnabled = True
        Me.lbOpciones.Location = New System.Drawing.Point(6, 15)
        Me.lbOpciones.Name = "lbOpciones"
        Me.lbOpciones.Size = New System.Drawing.Size(430, 95)
        Me.lbOpciones.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(556, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Seleccione una de las opciones pulsando click sobre su nombre (las opciones desact" & _
            "ivadas no están desarrolladas)."
        '
        'btAnterior
        '
        Me.btAnterior.Image = CType(resources.GetObject("btAnterior.Image"), System.Drawing.Image)
        Me.btAnterior.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAnterior.Location = New System.Drawing.Point(22, 288)
        Me.btAnterior.Name = "btAnterior"
        Me.btAnterior.Size = New System.Drawing.Size(65, 30)
        Me.btAnterior.TabIndex = 11
        Me.btAnterior.Text = "Atrás  "
        Me.btAnterior.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAnterior.UseVisualStyleBackColor = True
        '
        'gbOpciones
        '
        Me.gbOpciones.Controls.Add(Me.tsOpciones2)
        Me.gbOpciones.Controls.Add(Me.tsOpciones1)
        Me.gbOpciones.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbOpciones.Location = New System.Drawing.Point(12, 37)
        Me.gbOpciones.Name = "gbOpciones"
        Me.gbOpciones.Size = New System.Drawing.Size(665, 206)
        Me.gbOpciones.TabIndex = 10
        Me.gbOpciones.TabStop = False
        Me.gbOpciones.Text = "GroupBox1"
        '
        'tsOpciones2
        '
        Me.tsOpciones2.AutoSize = False
        Me.tsOpciones2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.tsOpciones2.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsOpciones2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsOpciones2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton2})
        Me.tsOpciones2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tsOpciones2.Location = New System.Drawing.Point(333, 18)
        Me.tsOpciones2.Name = "tsOpciones2"
        Me.tsOpciones2.ShowItemToolTips = False
        Me.tsOpciones2.Size = New System.Drawing.Size(330, 185)
        Me.tsOpciones2.TabIndex = 4
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.AutoSize = False
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(320, 20)
        Me.ToolStripButton2.Text = "Opciones 9-16"
        '
        'tsOpciones1
        '
        Me.tsOpciones1.AutoSize = False
        Me.tsOpciones1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.tsOpciones1.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsOpciones1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsOpciones1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1})
        Me.tsOpciones1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tsOpciones1.Location = New System.Drawing.Point(3, 18)
        Me.tsOpciones1.Name = "tsOpciones1"
        Me.tsOpciones1.ShowItemToolTips = False
        Me.tsOpciones1.Size = New System.Drawing.Size(330, 185)
        Me.tsOpciones1.TabIndex = 3
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.AutoSize = False
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(320, 20)
        Me.ToolStripButton1.Text = "Opciones 1-8"
        '
        'frmOptionsAuto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(689, 378)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btAnterior)
        Me.Controls.Add(Me.gbOpciones)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptionsAuto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Presupuestos automáticos NORNEDOR"
        Me.GroupBox2.ResumeLayout(False)
        Me.gbOpciones.ResumeLayout(False)
        Me.tsOpciones2.ResumeLayout(False)
        Me.tsOpciones2.PerformLayout()
        Me.tsOpciones1.ResumeLayout(False)
        Me.tsOpciones1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btAnterior As System.Windows.Forms.Button
    Friend WithEvents gbOpciones As System.Windows.Forms.GroupBox
    Friend WithEvents tsOpciones2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsOpciones1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbOpciones As System.Windows.Forms.ListBox
End Class
