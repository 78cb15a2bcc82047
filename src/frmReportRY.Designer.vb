<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportRY
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportRY))
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btContinuar = New System.Windows.Forms.Button
        Me.cbPorcentajes = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rbCertificado = New System.Windows.Forms.RadioButton
        Me.rbTipo = New System.Windows.Forms.RadioButton
        Me.rbReal = New System.Windows.Forms.RadioButton
        Me.cbCapitulos = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tbDirectorioOrigen = New System.Windows.Forms.TextBox
        Me.btDirOrigen = New System.Windows.Forms.Button
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.cbOrden = New System.Windows.Forms.ComboBox
        Me.tbTitulo = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbPCH = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.tbPag = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbLogotipo = New System.Windows.Forms.CheckBox
        Me.btMargenes = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.btConfigurarLogo = New System.Windows.Forms.Button
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(205, 340)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(70, 30)
        Me.btCancelar.TabIndex = 73
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.Location = New System.Drawing.Point(281, 340)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 30)
        Me.btContinuar.TabIndex = 72
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'cbPorcentajes
        '
        Me.cbPorcentajes.AutoSize = True
        Me.cbPorcentajes.Location = New System.Drawing.Point(205, 259)
        Me.cbPorcentajes.Name = "cbPorcentajes"
        Me.cbPorcentajes.Size = New System.Drawing.Size(176, 17)
        Me.cbPorcentajes.TabIndex = 74
        Me.cbPorcentajes.Text = "Incluir porcentajes de proyecto"
        Me.cbPorcentajes.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbCertificado)
        Me.GroupBox3.Controls.Add(Me.rbTipo)
        Me.GroupBox3.Controls.Add(Me.rbReal)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 149)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(176, 104)
        Me.GroupBox3.TabIndex = 75
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Importes a utilizar"
        '
        'rbCertificado
        '
        Me.rbCertificado.AutoSize = True
        Me.rbCertificado.Location = New System.Drawing.Point(15, 68)
        Me.rbCertificado.Name = "rbCertificado"
        Me.rbCertificado.Size = New System.Drawing.Size(138, 17)
        Me.rbCertificado.TabIndex = 2
        Me.rbCertificado.TabStop = True
        Me.rbCertificado.Text = "Presupuesto certificado"
        Me.rbCertificado.UseVisualStyleBackColor = True
        '
        'rbTipo
        '
        Me.rbTipo.AutoSize = True
        Me.rbTipo.Location = New System.Drawing.Point(15, 43)
        Me.rbTipo.Name = "rbTipo"
        Me.rbTipo.Size = New System.Drawing.Size(106, 17)
        Me.rbTipo.TabIndex = 1
        Me.rbTipo.TabStop = True
        Me.rbTipo.Text = "Presupuesto tipo"
        Me.rbTipo.UseVisualStyleBackColor = True
        '
        'rbReal
        '
        Me.rbReal.AutoSize = True
        Me.rbReal.Checked = True
        Me.rbReal.Location = New System.Drawing.Point(15, 20)
        Me.rbReal.Name = "rbReal"
        Me.rbReal.Size = New System.Drawing.Size(106, 17)
        Me.rbReal.TabIndex = 0
        Me.rbReal.TabStop = True
        Me.rbReal.Text = "Presupuesto real"
        Me.rbReal.UseVisualStyleBackColor = True
        '
        'cbCapitulos
        '
        Me.cbCapitulos.AutoSize = True
        Me.cbCapitulos.Checked = True
        Me.cbCapitulos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCapitulos.Location = New System.Drawing.Point(205, 282)
        Me.cbCapitulos.Name = "cbCapitulos"
        Me.cbCapitulos.Size = New System.Drawing.Size(178, 17)
        Me.cbCapitulos.TabIndex = 76
        Me.cbCapitulos.Text = "Incluir capítulos de presupuesto"
        Me.cbCapitulos.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbDirectorioOrigen)
        Me.GroupBox1.Controls.Add(Me.btDirOrigen)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 61)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(344, 51)
        Me.GroupBox1.TabIndex = 78
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Directorio origen"
        '
        'tbDirectorioOrigen
        '
        Me.tbDirectorioOrigen.AllowDrop = True
        Me.tbDirectorioOrigen.Location = New System.Drawing.Point(6, 20)
        Me.tbDirectorioOrigen.Name = "tbDirectorioOrigen"
        Me.tbDirectorioOrigen.Size = New System.Drawing.Size(260, 21)
        Me.tbDirectorioOrigen.TabIndex = 75
        '
        'btDirOrigen
        '
        Me.btDirOrigen.Location = New System.Drawing.Point(272, 19)
        Me.btDirOrigen.Name = "btDirOrigen"
        Me.btDirOrigen.Size = New System.Drawing.Size(34, 21)
        Me.btDirOrigen.TabIndex = 74
        Me.btDirOrigen.Text = "..."
        Me.btDirOrigen.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cbOrden)
        Me.GroupBox8.Location = New System.Drawing.Point(195, 149)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(176, 62)
        Me.GroupBox8.TabIndex = 79
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Ordenar"
        '
        'cbOrden
        '
        Me.cbOrden.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOrden.FormattingEnabled = True
        Me.cbOrden.Location = New System.Drawing.Point(10, 20)
        Me.cbOrden.Name = "cbOrden"
        Me.cbOrden.Size = New System.Drawing.Size(149, 21)
        Me.cbOrden.TabIndex = 3
        '
        'tbTitulo
        '
        Me.tbTitulo.AllowDrop = True
        Me.tbTitulo.Location = New System.Drawing.Point(50, 123)
        Me.tbTitulo.Name = "tbTitulo"
        Me.tbTitulo.Size = New System.Drawing.Size(321, 21)
        Me.tbTitulo.TabIndex = 81
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 13)
        Me.Label3.TabIndex = 80
        Me.Label3.Text = "Título"
        '
        'cbPCH
        '
        Me.cbPCH.Location = New System.Drawing.Point(205, 218)
        Me.cbPCH.Name = "cbPCH"
        Me.cbPCH.Size = New System.Drawing.Size(133, 35)
        Me.cbPCH.TabIndex = 82
        Me.cbPCH.Text = "Añadir porcentajes de contrata y honorarios"
        Me.cbPCH.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(337, 235)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(18, 21)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox2.TabIndex = 83
        Me.PictureBox2.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tbPag)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.tbFecha)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Location = New System.Drawing.Point(14, 259)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(174, 89)
        Me.GroupBox5.TabIndex = 84
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Pie de página"
        '
        'tbPag
        '
        Me.tbPag.Location = New System.Drawing.Point(83, 59)
        Me.tbPag.Name = "tbPag"
        Me.tbPag.Size = New System.Drawing.Size(37, 21)
        Me.tbPag.TabIndex = 6
        Me.tbPag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Página inicial"
        '
        'tbFecha
        '
        Me.tbFecha.AllowDrop = True
        Me.tbFecha.Location = New System.Drawing.Point(13, 32)
        Me.tbFecha.Name = "tbFecha"
        Me.tbFecha.Size = New System.Drawing.Size(155, 21)
        Me.tbFecha.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Lugar y fecha"
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(205, 305)
        Me.cbLogotipo.Name = "cbLogotipo"
        Me.cbLogotipo.Size = New System.Drawing.Size(96, 17)
        Me.cbLogotipo.TabIndex = 85
        Me.cbLogotipo.Text = "Incluir logotipo"
        Me.cbLogotipo.UseVisualStyleBackColor = True
        '
        'btMargenes
        '
        Me.btMargenes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMargenes.Location = New System.Drawing.Point(14, 354)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(126, 25)
        Me.btMargenes.TabIndex = 86
        Me.btMargenes.Text = "Configurar márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.ForeColor = System.Drawing.Color.Maroon
        Me.Label13.Location = New System.Drawing.Point(14, 9)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(357, 45)
        Me.Label13.TabIndex = 87
        Me.Label13.Text = "Este resumen se utiliza cuando un proyecto consta de varios subproyectos parciale" & _
            "s. Para utilizarlo, deberá situar todos los subproyectos en un mismo directorio " & _
            "y seleccionarlo como origen."
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btConfigurarLogo.Location = New System.Drawing.Point(297, 303)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(24, 20)
        Me.btConfigurarLogo.TabIndex = 88
        Me.btConfigurarLogo.Text = "..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'frmReportRY
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(383, 387)
        Me.Controls.Add(Me.btConfigurarLogo)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.cbLogotipo)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.cbPCH)
        Me.Controls.Add(Me.tbTitulo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbCapitulos)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cbPorcentajes)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btContinuar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportRY"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones del RESUMEN DE PRESUPUESTOS DE UN PROYECTO"
        Me.TopMost = True
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents cbPorcentajes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbTipo As System.Windows.Forms.RadioButton
    Friend WithEvents rbReal As System.Windows.Forms.RadioButton
    Friend WithEvents rbCertificado As System.Windows.Forms.RadioButton
    Friend WithEvents cbCapitulos As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btDirOrigen As System.Windows.Forms.Button
    Friend WithEvents tbDirectorioOrigen As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents cbOrden As System.Windows.Forms.ComboBox
    Friend WithEvents tbTitulo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbPCH As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents tbPag As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbFecha As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbLogotipo As System.Windows.Forms.CheckBox
    Friend WithEvents btMargenes As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button

End Class
