<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTransform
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTransform))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbHasta = New System.Windows.Forms.ComboBox()
        Me.cbDesde = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rbCapitulos = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rbSeleccion = New System.Windows.Forms.RadioButton()
        Me.rbTodos = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbCT = New System.Windows.Forms.RadioButton()
        Me.rbTC = New System.Windows.Forms.RadioButton()
        Me.rbRC = New System.Windows.Forms.RadioButton()
        Me.rbCR = New System.Windows.Forms.RadioButton()
        Me.rbRT = New System.Windows.Forms.RadioButton()
        Me.rbTR = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbReemplazar = New System.Windows.Forms.RadioButton()
        Me.rbAñadir = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rbCopiar = New System.Windows.Forms.RadioButton()
        Me.rbMover = New System.Windows.Forms.RadioButton()
        Me.btTransformar = New System.Windows.Forms.Button()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.cbReemplazoEspecial = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbHasta)
        Me.GroupBox1.Controls.Add(Me.cbDesde)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.rbCapitulos)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.rbSeleccion)
        Me.GroupBox1.Controls.Add(Me.rbTodos)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(266, 94)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Intervalo de capítulos"
        '
        'cbHasta
        '
        Me.cbHasta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHasta.FormattingEnabled = True
        Me.cbHasta.Location = New System.Drawing.Point(188, 62)
        Me.cbHasta.Name = "cbHasta"
        Me.cbHasta.Size = New System.Drawing.Size(65, 21)
        Me.cbHasta.TabIndex = 4
        '
        'cbDesde
        '
        Me.cbDesde.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDesde.FormattingEnabled = True
        Me.cbDesde.Location = New System.Drawing.Point(76, 62)
        Me.cbDesde.Name = "cbDesde"
        Me.cbDesde.Size = New System.Drawing.Size(65, 21)
        Me.cbDesde.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(147, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Hasta"
        '
        'rbCapitulos
        '
        Me.rbCapitulos.AutoSize = True
        Me.rbCapitulos.Location = New System.Drawing.Point(25, 42)
        Me.rbCapitulos.Name = "rbCapitulos"
        Me.rbCapitulos.Size = New System.Drawing.Size(69, 17)
        Me.rbCapitulos.TabIndex = 2
        Me.rbCapitulos.Text = "Capítulos"
        Me.rbCapitulos.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Desde"
        '
        'rbSeleccion
        '
        Me.rbSeleccion.AutoSize = True
        Me.rbSeleccion.Location = New System.Drawing.Point(147, 19)
        Me.rbSeleccion.Name = "rbSeleccion"
        Me.rbSeleccion.Size = New System.Drawing.Size(69, 17)
        Me.rbSeleccion.TabIndex = 1
        Me.rbSeleccion.Text = "Selección"
        Me.rbSeleccion.UseVisualStyleBackColor = True
        '
        'rbTodos
        '
        Me.rbTodos.AutoSize = True
        Me.rbTodos.Checked = True
        Me.rbTodos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTodos.Location = New System.Drawing.Point(25, 19)
        Me.rbTodos.Name = "rbTodos"
        Me.rbTodos.Size = New System.Drawing.Size(54, 17)
        Me.rbTodos.TabIndex = 0
        Me.rbTodos.TabStop = True
        Me.rbTodos.Text = "Todos"
        Me.rbTodos.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbCT)
        Me.GroupBox2.Controls.Add(Me.rbTC)
        Me.GroupBox2.Controls.Add(Me.rbRC)
        Me.GroupBox2.Controls.Add(Me.rbCR)
        Me.GroupBox2.Controls.Add(Me.rbRT)
        Me.GroupBox2.Controls.Add(Me.rbTR)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 112)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(266, 86)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tipo de transformación"
        '
        'rbCT
        '
        Me.rbCT.AutoSize = True
        Me.rbCT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbCT.Location = New System.Drawing.Point(141, 65)
        Me.rbCT.Name = "rbCT"
        Me.rbCT.Size = New System.Drawing.Size(115, 17)
        Me.rbCT.TabIndex = 6
        Me.rbCT.Text = "Certificado -> Tipo"
        Me.rbCT.UseVisualStyleBackColor = True
        '
        'rbTC
        '
        Me.rbTC.AutoSize = True
        Me.rbTC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTC.Location = New System.Drawing.Point(24, 65)
        Me.rbTC.Name = "rbTC"
        Me.rbTC.Size = New System.Drawing.Size(115, 17)
        Me.rbTC.TabIndex = 5
        Me.rbTC.Text = "Tipo -> Certificado"
        Me.rbTC.UseVisualStyleBackColor = True
        '
        'rbRC
        '
        Me.rbRC.AutoSize = True
        Me.rbRC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbRC.Location = New System.Drawing.Point(141, 42)
        Me.rbRC.Name = "rbRC"
        Me.rbRC.Size = New System.Drawing.Size(116, 17)
        Me.rbRC.TabIndex = 4
        Me.rbRC.Text = "Real -> Certificado"
        Me.rbRC.UseVisualStyleBackColor = True
        '
        'rbCR
        '
        Me.rbCR.AutoSize = True
        Me.rbCR.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbCR.Location = New System.Drawing.Point(24, 42)
        Me.rbCR.Name = "rbCR"
        Me.rbCR.Size = New System.Drawing.Size(116, 17)
        Me.rbCR.TabIndex = 3
        Me.rbCR.Text = "Certificado -> Real"
        Me.rbCR.UseVisualStyleBackColor = True
        '
        'rbRT
        '
        Me.rbRT.AutoSize = True
        Me.rbRT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbRT.Location = New System.Drawing.Point(141, 19)
        Me.rbRT.Name = "rbRT"
        Me.rbRT.Size = New System.Drawing.Size(84, 17)
        Me.rbRT.TabIndex = 2
        Me.rbRT.Text = "Real -> Tipo"
        Me.rbRT.UseVisualStyleBackColor = True
        '
        'rbTR
        '
        Me.rbTR.AutoSize = True
        Me.rbTR.Checked = True
        Me.rbTR.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTR.Location = New System.Drawing.Point(25, 19)
        Me.rbTR.Name = "rbTR"
        Me.rbTR.Size = New System.Drawing.Size(84, 17)
        Me.rbTR.TabIndex = 1
        Me.rbTR.TabStop = True
        Me.rbTR.Text = "Tipo -> Real"
        Me.rbTR.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.GroupBox5)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(11, 204)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(267, 95)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Opciones de transformación"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbReemplazar)
        Me.GroupBox5.Controls.Add(Me.rbAñadir)
        Me.GroupBox5.Location = New System.Drawing.Point(139, 19)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(122, 66)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Destino"
        '
        'rbReemplazar
        '
        Me.rbReemplazar.AutoSize = True
        Me.rbReemplazar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbReemplazar.Location = New System.Drawing.Point(25, 42)
        Me.rbReemplazar.Name = "rbReemplazar"
        Me.rbReemplazar.Size = New System.Drawing.Size(81, 17)
        Me.rbReemplazar.TabIndex = 5
        Me.rbReemplazar.Text = "Reemplazar"
        Me.rbReemplazar.UseVisualStyleBackColor = True
        '
        'rbAñadir
        '
        Me.rbAñadir.AutoSize = True
        Me.rbAñadir.Checked = True
        Me.rbAñadir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbAñadir.Location = New System.Drawing.Point(25, 19)
        Me.rbAñadir.Name = "rbAñadir"
        Me.rbAñadir.Size = New System.Drawing.Size(56, 17)
        Me.rbAñadir.TabIndex = 4
        Me.rbAñadir.TabStop = True
        Me.rbAñadir.Text = "Añadir"
        Me.rbAñadir.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbCopiar)
        Me.GroupBox4.Controls.Add(Me.rbMover)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 19)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(122, 66)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Origen"
        '
        'rbCopiar
        '
        Me.rbCopiar.AutoSize = True
        Me.rbCopiar.Checked = True
        Me.rbCopiar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbCopiar.Location = New System.Drawing.Point(19, 42)
        Me.rbCopiar.Name = "rbCopiar"
        Me.rbCopiar.Size = New System.Drawing.Size(56, 17)
        Me.rbCopiar.TabIndex = 3
        Me.rbCopiar.TabStop = True
        Me.rbCopiar.Text = "Copiar"
        Me.rbCopiar.UseVisualStyleBackColor = True
        '
        'rbMover
        '
        Me.rbMover.AutoSize = True
        Me.rbMover.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbMover.Location = New System.Drawing.Point(19, 19)
        Me.rbMover.Name = "rbMover"
        Me.rbMover.Size = New System.Drawing.Size(55, 17)
        Me.rbMover.TabIndex = 2
        Me.rbMover.Text = "Mover"
        Me.rbMover.UseVisualStyleBackColor = True
        '
        'btTransformar
        '
        Me.btTransformar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btTransformar.Image = CType(resources.GetObject("btTransformar.Image"), System.Drawing.Image)
        Me.btTransformar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btTransformar.Location = New System.Drawing.Point(150, 333)
        Me.btTransformar.Name = "btTransformar"
        Me.btTransformar.Size = New System.Drawing.Size(106, 27)
        Me.btTransformar.TabIndex = 4
        Me.btTransformar.Text = "Transformar"
        Me.btTransformar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btTransformar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCancelar.Location = New System.Drawing.Point(47, 333)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(74, 27)
        Me.btCancelar.TabIndex = 5
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'cbReemplazoEspecial
        '
        Me.cbReemplazoEspecial.AutoSize = True
        Me.cbReemplazoEspecial.Enabled = False
        Me.cbReemplazoEspecial.Location = New System.Drawing.Point(17, 305)
        Me.cbReemplazoEspecial.Name = "cbReemplazoEspecial"
        Me.cbReemplazoEspecial.Size = New System.Drawing.Size(269, 17)
        Me.cbReemplazoEspecial.TabIndex = 37
        Me.cbReemplazoEspecial.Text = "Reemplazar sólo cuando coincidan importes totales"
        Me.cbReemplazoEspecial.UseVisualStyleBackColor = True
        '
        'frmTransform
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(288, 372)
        Me.Controls.Add(Me.cbReemplazoEspecial)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btTransformar)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTransform"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Transformación de cantidades"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbHasta As System.Windows.Forms.ComboBox
    Friend WithEvents cbDesde As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbCapitulos As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbSeleccion As System.Windows.Forms.RadioButton
    Friend WithEvents rbTodos As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbTR As System.Windows.Forms.RadioButton
    Friend WithEvents rbRC As System.Windows.Forms.RadioButton
    Friend WithEvents rbCR As System.Windows.Forms.RadioButton
    Friend WithEvents rbRT As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rbReemplazar As System.Windows.Forms.RadioButton
    Friend WithEvents rbAñadir As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rbCopiar As System.Windows.Forms.RadioButton
    Friend WithEvents rbMover As System.Windows.Forms.RadioButton
    Friend WithEvents btTransformar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents rbCT As System.Windows.Forms.RadioButton
    Friend WithEvents rbTC As System.Windows.Forms.RadioButton
    Friend WithEvents cbReemplazoEspecial As System.Windows.Forms.CheckBox
End Class
