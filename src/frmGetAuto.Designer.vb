<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGetAuto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGetAuto))
        Me.tvDesarrollados = New System.Windows.Forms.TreeView
        Me.wbImagenes = New System.Windows.Forms.WebBrowser
        Me.SuspendLayout()
        '
        'tvDesarrollados
        '
        Me.tvDesarrollados.Location = New System.Drawing.Point(477, 291)
        Me.tvDesarrollados.Name = "tvDesarrollados"
        Me.tvDesarrollados.ShowNodeToolTips = True
        Me.tvDesarrollados.Size = New System.Drawing.Size(29, 25)
        Me.tvDesarrollados.TabIndex = 194
        '
        'wbImagenes
        '
        Me.wbImagenes.Location = New System.Drawing.Point(17, 13)
        Me.wbImagenes.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbImagenes.Name = "wbImagenes"
        Me.wbImagenes.ScriptErrorsSuppressed = True
        Me.wbImagenes.ScrollBarsEnabled = False
        Me.wbImagenes.Size = New System.Drawing.Size(535, 399)
        Me.wbImagenes.TabIndex = 195
        '
        'frmGetAuto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(575, 424)
        Me.Controls.Add(Me.wbImagenes)
        Me.Controls.Add(Me.tvDesarrollados)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGetAuto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " Prespuestos desarrollados"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvDesarrollados As System.Windows.Forms.TreeView
    Friend WithEvents wbImagenes As System.Windows.Forms.WebBrowser
End Class
