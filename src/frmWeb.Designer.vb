<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWeb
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWeb))
        Me.tbMascara = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btContinuar = New System.Windows.Forms.Button
        Me.flpBotones = New System.Windows.Forms.FlowLayoutPanel
        Me.tsBotones = New System.Windows.Forms.ToolStrip
        Me.tsbCerrar = New System.Windows.Forms.ToolStripButton
        Me.cbAdjuntos = New System.Windows.Forms.CheckBox
        Me.cbBC3 = New System.Windows.Forms.CheckBox
        Me.flpBotones.SuspendLayout()
        Me.tsBotones.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbMascara
        '
        Me.tbMascara.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMascara.Location = New System.Drawing.Point(65, 61)
        Me.tbMascara.Name = "tbMascara"
        Me.tbMascara.Size = New System.Drawing.Size(118, 23)
        Me.tbMascara.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Máscara"
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(22, 90)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(65, 30)
        Me.btCancelar.TabIndex = 9
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.Location = New System.Drawing.Point(93, 90)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(84, 30)
        Me.btContinuar.TabIndex = 8
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'flpBotones
        '
        Me.flpBotones.BackColor = System.Drawing.Color.Transparent
        Me.flpBotones.Controls.Add(Me.tsBotones)
        Me.flpBotones.Location = New System.Drawing.Point(355, -1)
        Me.flpBotones.Name = "flpBotones"
        Me.flpBotones.Size = New System.Drawing.Size(25, 25)
        Me.flpBotones.TabIndex = 37
        '
        'tsBotones
        '
        Me.tsBotones.BackColor = System.Drawing.Color.Transparent
        Me.tsBotones.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsBotones.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBotones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCerrar})
        Me.tsBotones.Location = New System.Drawing.Point(0, 0)
        Me.tsBotones.Name = "tsBotones"
        Me.tsBotones.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsBotones.Size = New System.Drawing.Size(25, 29)
        Me.tsBotones.TabIndex = 0
        Me.tsBotones.Text = "ToolStrip1"
        '
        'tsbCerrar
        '
        Me.tsbCerrar.AutoSize = False
        Me.tsbCerrar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCerrar.Image = CType(resources.GetObject("tsbCerrar.Image"), System.Drawing.Image)
        Me.tsbCerrar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCerrar.Name = "tsbCerrar"
        Me.tsbCerrar.Size = New System.Drawing.Size(24, 24)
        '
        'cbAdjuntos
        '
        Me.cbAdjuntos.AutoSize = True
        Me.cbAdjuntos.Location = New System.Drawing.Point(22, 12)
        Me.cbAdjuntos.Name = "cbAdjuntos"
        Me.cbAdjuntos.Size = New System.Drawing.Size(134, 17)
        Me.cbAdjuntos.TabIndex = 39
        Me.cbAdjuntos.Text = "ARCHIVOS ADJUNTOS"
        Me.cbAdjuntos.UseVisualStyleBackColor = True
        '
        'cbBC3
        '
        Me.cbBC3.AutoSize = True
        Me.cbBC3.Location = New System.Drawing.Point(22, 35)
        Me.cbBC3.Name = "cbBC3"
        Me.cbBC3.Size = New System.Drawing.Size(137, 17)
        Me.cbBC3.TabIndex = 40
        Me.cbBC3.Text = "EXPORTAR BC3 / HTML"
        Me.cbBC3.UseVisualStyleBackColor = True
        '
        'frmWeb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(193, 134)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbBC3)
        Me.Controls.Add(Me.cbAdjuntos)
        Me.Controls.Add(Me.flpBotones)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbMascara)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmWeb"
        Me.ShowInTaskbar = False
        Me.Text = "Generación web PELVORO"
        Me.flpBotones.ResumeLayout(False)
        Me.flpBotones.PerformLayout()
        Me.tsBotones.ResumeLayout(False)
        Me.tsBotones.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbMascara As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents flpBotones As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsBotones As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbCerrar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cbAdjuntos As System.Windows.Forms.CheckBox
    Friend WithEvents cbBC3 As System.Windows.Forms.CheckBox
End Class
