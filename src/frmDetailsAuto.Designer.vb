<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetailsAuto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailsAuto))
        Me.gbOtrosDatos = New System.Windows.Forms.GroupBox
        Me.tbRespuesta9 = New System.Windows.Forms.TextBox
        Me.tbRespuesta8 = New System.Windows.Forms.TextBox
        Me.tbRespuesta7 = New System.Windows.Forms.TextBox
        Me.tbRespuesta6 = New System.Windows.Forms.TextBox
        Me.tbRespuesta5 = New System.Windows.Forms.TextBox
        Me.tbRespuesta4 = New System.Windows.Forms.TextBox
        Me.tbRespuesta3 = New System.Windows.Forms.TextBox
        Me.tbRespuesta2 = New System.Windows.Forms.TextBox
        Me.tbRespuesta1 = New System.Windows.Forms.TextBox
        Me.tbRespuesta0 = New System.Windows.Forms.TextBox
        Me.tsRespuestas = New System.Windows.Forms.ToolStrip
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox
        Me.tsPreguntas = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.gbSuperfice = New System.Windows.Forms.GroupBox
        Me.txtResumenSuperficie = New System.Windows.Forms.Label
        Me.txtUnidadesSuperficie = New System.Windows.Forms.Label
        Me.tbSuperficie = New System.Windows.Forms.TextBox
        Me.txtPreguntaSuperficie = New System.Windows.Forms.Label
        Me.tbTextoSuperficie = New System.Windows.Forms.TextBox
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btAnterior = New System.Windows.Forms.Button
        Me.btSiguiente = New System.Windows.Forms.Button
        Me.cbCapitulos = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btProbar = New System.Windows.Forms.Button
        Me.gbOtrosDatos.SuspendLayout()
        Me.tsRespuestas.SuspendLayout()
        Me.tsPreguntas.SuspendLayout()
        Me.gbSuperfice.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbOtrosDatos
        '
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta9)
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta8)
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta7)
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta6)
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta5)
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta4)
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta3)
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta2)
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta1)
        Me.gbOtrosDatos.Controls.Add(Me.tbRespuesta0)
        Me.gbOtrosDatos.Controls.Add(Me.tsRespuestas)
        Me.gbOtrosDatos.Controls.Add(Me.tsPreguntas)
        Me.gbOtrosDatos.Location = New System.Drawing.Point(418, 12)
        Me.gbOtrosDatos.Name = "gbOtrosDatos"
        Me.gbOtrosDatos.Size = New System.Drawing.Size(370, 264)
        Me.gbOtrosDatos.TabIndex = 0
        Me.gbOtrosDatos.TabStop = False
        Me.gbOtrosDatos.Text = "OTROS DATOS"
        '
        'tbRespuesta9
        '
        Me.tbRespuesta9.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta9.Location = New System.Drawing.Point(299, 153)
        Me.tbRespuesta9.Multiline = True
        Me.tbRespuesta9.Name = "tbRespuesta9"
        Me.tbRespuesta9.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta9.TabIndex = 15
        Me.tbRespuesta9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta9.Visible = False
        '
        'tbRespuesta8
        '
        Me.tbRespuesta8.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta8.Location = New System.Drawing.Point(299, 144)
        Me.tbRespuesta8.Multiline = True
        Me.tbRespuesta8.Name = "tbRespuesta8"
        Me.tbRespuesta8.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta8.TabIndex = 14
        Me.tbRespuesta8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta8.Visible = False
        '
        'tbRespuesta7
        '
        Me.tbRespuesta7.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta7.Location = New System.Drawing.Point(299, 134)
        Me.tbRespuesta7.Multiline = True
        Me.tbRespuesta7.Name = "tbRespuesta7"
        Me.tbRespuesta7.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta7.TabIndex = 13
        Me.tbRespuesta7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta7.Visible = False
        '
        'tbRespuesta6
        '
        Me.tbRespuesta6.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta6.Location = New System.Drawing.Point(299, 122)
        Me.tbRespuesta6.Multiline = True
        Me.tbRespuesta6.Name = "tbRespuesta6"
        Me.tbRespuesta6.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta6.TabIndex = 12
        Me.tbRespuesta6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta6.Visible = False
        '
        'tbRespuesta5
        '
        Me.tbRespuesta5.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta5.Location = New System.Drawing.Point(299, 113)
        Me.tbRespuesta5.Multiline = True
        Me.tbRespuesta5.Name = "tbRespuesta5"
        Me.tbRespuesta5.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta5.TabIndex = 11
        Me.tbRespuesta5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta5.Visible = False
        '
        'tbRespuesta4
        '
        Me.tbRespuesta4.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta4.Location = New System.Drawing.Point(299, 103)
        Me.tbRespuesta4.Multiline = True
        Me.tbRespuesta4.Name = "tbRespuesta4"
        Me.tbRespuesta4.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta4.TabIndex = 10
        Me.tbRespuesta4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta4.Visible = False
        '
        'tbRespuesta3
        '
        Me.tbRespuesta3.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta3.Location = New System.Drawing.Point(299, 91)
        Me.tbRespuesta3.Multiline = True
        Me.tbRespuesta3.Name = "tbRespuesta3"
        Me.tbRespuesta3.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta3.TabIndex = 9
        Me.tbRespuesta3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta3.Visible = False
        '
        'tbRespuesta2
        '
        Me.tbRespuesta2.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta2.Location = New System.Drawing.Point(299, 82)
        Me.tbRespuesta2.Multiline = True
        Me.tbRespuesta2.Name = "tbRespuesta2"
        Me.tbRespuesta2.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta2.TabIndex = 7
        Me.tbRespuesta2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta2.Visible = False
        '
        'tbRespuesta1
        '
        Me.tbRespuesta1.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta1.Location = New System.Drawing.Point(299, 72)
        Me.tbRespuesta1.Multiline = True
        Me.tbRespuesta1.Name = "tbRespuesta1"
        Me.tbRespuesta1.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta1.TabIndex = 6
        Me.tbRespuesta1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta1.Visible = False
        '
        'tbRespuesta0
        '
        Me.tbRespuesta0.BackColor = System.Drawing.SystemColors.Info
        Me.tbRespuesta0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRespuesta0.Location = New System.Drawing.Point(299, 60)
        Me.tbRespuesta0.Multiline = True
        Me.tbRespuesta0.Name = "tbRespuesta0"
        Me.tbRespuesta0.Size = New System.Drawing.Size(60, 25)
        Me.tbRespuesta0.TabIndex = 5
        Me.tbRespuesta0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbRespuesta0.Visible = False
        '
        'tsRespuestas
        '
        Me.tsRespuestas.AutoSize = False
        Me.tsRespuestas.BackColor = System.Drawing.Color.LightSteelBlue
        Me.tsRespuestas.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsRespuestas.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsRespuestas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTextBox1})
        Me.tsRespuestas.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tsRespuestas.Location = New System.Drawing.Point(293, 17)
        Me.tsRespuestas.Name = "tsRespuestas"
        Me.tsRespuestas.ShowItemToolTips = False
        Me.tsRespuestas.Size = New System.Drawing.Size(72, 244)
        Me.tsRespuestas.TabIndex = 8
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.AutoSize = False
        Me.ToolStripTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolStripTextBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(60, 22)
        Me.ToolStripTextBox1.Text = "Respuestas"
        Me.ToolStripTextBox1.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tsPreguntas
        '
        Me.tsPreguntas.AutoSize = False
        Me.tsPreguntas.BackColor = System.Drawing.Color.LightSteelBlue
        Me.tsPreguntas.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsPreguntas.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsPreguntas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1})
        Me.tsPreguntas.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tsPreguntas.Location = New System.Drawing.Point(3, 17)
        Me.tsPreguntas.Name = "tsPreguntas"
        Me.tsPreguntas.ShowItemToolTips = False
        Me.tsPreguntas.Size = New System.Drawing.Size(290, 244)
        Me.tsPreguntas.TabIndex = 7
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.AutoSize = False
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Padding = New System.Windows.Forms.Padding(2)
        Me.ToolStripButton1.Size = New System.Drawing.Size(270, 27)
        Me.ToolStripButton1.Text = "Preguntas A-I"
        Me.ToolStripButton1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gbSuperfice
        '
        Me.gbSuperfice.Controls.Add(Me.txtResumenSuperficie)
        Me.gbSuperfice.Controls.Add(Me.txtUnidadesSuperficie)
        Me.gbSuperfice.Controls.Add(Me.tbSuperficie)
        Me.gbSuperfice.Controls.Add(Me.txtPreguntaSuperficie)
        Me.gbSuperfice.Controls.Add(Me.tbTextoSuperficie)
        Me.gbSuperfice.Location = New System.Drawing.Point(12, 12)
        Me.gbSuperfice.Name = "gbSuperfice"
        Me.gbSuperfice.Size = New System.Drawing.Size(400, 306)
        Me.gbSuperfice.TabIndex = 1
        Me.gbSuperfice.TabStop = False
        Me.gbSuperfice.Text = "TITULO SUPERFICIE"
        '
        'txtResumenSuperficie
        '
        Me.txtResumenSuperficie.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResumenSuperficie.ForeColor = System.Drawing.Color.DarkBlue
        Me.txtResumenSuperficie.Location = New System.Drawing.Point(3, 237)
        Me.txtResumenSuperficie.Name = "txtResumenSuperficie"
        Me.txtResumenSuperficie.Size = New System.Drawing.Size(388, 22)
        Me.txtResumenSuperficie.TabIndex = 4
        Me.txtResumenSuperficie.Text = "TEXTO EXPLICATIVO"
        Me.txtResumenSuperficie.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUnidadesSuperficie
        '
        Me.txtUnidadesSuperficie.AutoSize = True
        Me.txtUnidadesSuperficie.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUnidadesSuperficie.Location = New System.Drawing.Point(335, 265)
        Me.txtUnidadesSuperficie.Name = "txtUnidadesSuperficie"
        Me.txtUnidadesSuperficie.Size = New System.Drawing.Size(39, 19)
        Me.txtUnidadesSuperficie.TabIndex = 3
        Me.txtUnidadesSuperficie.Text = "[ud]"
        '
        'tbSuperficie
        '
        Me.tbSuperficie.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbSuperficie.Location = New System.Drawing.Point(226, 262)
        Me.tbSuperficie.Name = "tbSuperficie"
        Me.tbSuperficie.Size = New System.Drawing.Size(103, 26)
        Me.tbSuperficie.TabIndex = 2
        Me.tbSuperficie.Text = "53427,45"
        Me.tbSuperficie.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPreguntaSuperficie
        '
        Me.txtPreguntaSuperficie.Location = New System.Drawing.Point(16, 262)
        Me.txtPreguntaSuperficie.Name = "txtPreguntaSuperficie"
        Me.txtPreguntaSuperficie.Size = New System.Drawing.Size(209, 26)
        Me.txtPreguntaSuperficie.TabIndex = 1
        Me.txtPreguntaSuperficie.Text = "Pregunta superficie"
        '
        'tbTextoSuperficie
        '
        Me.tbTextoSuperficie.Location = New System.Drawing.Point(6, 20)
        Me.tbTextoSuperficie.Multiline = True
        Me.tbTextoSuperficie.Name = "tbTextoSuperficie"
        Me.tbTextoSuperficie.ReadOnly = True
        Me.tbTextoSuperficie.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbTextoSuperficie.Size = New System.Drawing.Size(388, 214)
        Me.tbTextoSuperficie.TabIndex = 0
        Me.tbTextoSuperficie.Text = "Texto descriptivo"
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(562, 288)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(82, 30)
        Me.btCancelar.TabIndex = 180
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAnterior
        '
        Me.btAnterior.Image = CType(resources.GetObject("btAnterior.Image"), System.Drawing.Image)
        Me.btAnterior.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAnterior.Location = New System.Drawing.Point(491, 288)
        Me.btAnterior.Name = "btAnterior"
        Me.btAnterior.Size = New System.Drawing.Size(65, 30)
        Me.btAnterior.TabIndex = 170
        Me.btAnterior.Text = "Atrás  "
        Me.btAnterior.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAnterior.UseVisualStyleBackColor = True
        '
        'btSiguiente
        '
        Me.btSiguiente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btSiguiente.Image = CType(resources.GetObject("btSiguiente.Image"), System.Drawing.Image)
        Me.btSiguiente.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btSiguiente.Location = New System.Drawing.Point(650, 288)
        Me.btSiguiente.Name = "btSiguiente"
        Me.btSiguiente.Size = New System.Drawing.Size(85, 30)
        Me.btSiguiente.TabIndex = 190
        Me.btSiguiente.Text = "Continuar"
        Me.btSiguiente.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btSiguiente.UseVisualStyleBackColor = True
        '
        'cbCapitulos
        '
        Me.cbCapitulos.FormattingEnabled = True
        Me.cbCapitulos.Location = New System.Drawing.Point(74, 342)
        Me.cbCapitulos.Name = "cbCapitulos"
        Me.cbCapitulos.Size = New System.Drawing.Size(222, 21)
        Me.cbCapitulos.TabIndex = 196
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 345)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 18)
        Me.Label1.TabIndex = 197
        Me.Label1.Text = "Capítulo"
        '
        'btProbar
        '
        Me.btProbar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btProbar.Image = CType(resources.GetObject("btProbar.Image"), System.Drawing.Image)
        Me.btProbar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btProbar.Location = New System.Drawing.Point(302, 336)
        Me.btProbar.Name = "btProbar"
        Me.btProbar.Size = New System.Drawing.Size(69, 30)
        Me.btProbar.TabIndex = 198
        Me.btProbar.Text = "Probar"
        Me.btProbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btProbar.UseVisualStyleBackColor = True
        '
        'frmDetailsAuto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(819, 376)
        Me.Controls.Add(Me.btProbar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbCapitulos)
        Me.Controls.Add(Me.btSiguiente)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btAnterior)
        Me.Controls.Add(Me.gbSuperfice)
        Me.Controls.Add(Me.gbOtrosDatos)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDetailsAuto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Presupuestos automáticos NORNEDOR"
        Me.gbOtrosDatos.ResumeLayout(False)
        Me.gbOtrosDatos.PerformLayout()
        Me.tsRespuestas.ResumeLayout(False)
        Me.tsRespuestas.PerformLayout()
        Me.tsPreguntas.ResumeLayout(False)
        Me.tsPreguntas.PerformLayout()
        Me.gbSuperfice.ResumeLayout(False)
        Me.gbSuperfice.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbOtrosDatos As System.Windows.Forms.GroupBox
    Friend WithEvents gbSuperfice As System.Windows.Forms.GroupBox
    Friend WithEvents txtPreguntaSuperficie As System.Windows.Forms.Label
    Friend WithEvents tbTextoSuperficie As System.Windows.Forms.TextBox
    Friend WithEvents tbSuperficie As System.Windows.Forms.TextBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAnterior As System.Windows.Forms.Button
    Friend WithEvents txtResumenSuperficie As System.Windows.Forms.Label
    Friend WithEvents txtUnidadesSuperficie As System.Windows.Forms.Label
    Friend WithEvents btSiguiente As System.Windows.Forms.Button
    Friend WithEvents tsPreguntas As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsRespuestas As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tbRespuesta0 As System.Windows.Forms.TextBox
    Friend WithEvents tbRespuesta2 As System.Windows.Forms.TextBox
    Friend WithEvents tbRespuesta1 As System.Windows.Forms.TextBox
    Friend WithEvents tbRespuesta9 As System.Windows.Forms.TextBox
    Friend WithEvents tbRespuesta8 As System.Windows.Forms.TextBox
    Friend WithEvents tbRespuesta7 As System.Windows.Forms.TextBox
    Friend WithEvents tbRespuesta6 As System.Windows.Forms.TextBox
    Friend WithEvents tbRespuesta5 As System.Windows.Forms.TextBox
    Friend WithEvents tbRespuesta4 As System.Windows.Forms.TextBox
    Friend WithEvents tbRespuesta3 As System.Windows.Forms.TextBox
    Friend WithEvents cbCapitulos As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btProbar As System.Windows.Forms.Button
End Class
