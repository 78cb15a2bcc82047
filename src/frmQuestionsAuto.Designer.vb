<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuestionsAuto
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuestionsAuto))
        Me.FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btSiguiente = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btAnterior = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbAyuda = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlexGrid
        '
        Me.FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
        Me.FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.FlexGrid.AutoResize = False
        Me.FlexGrid.BackColor = System.Drawing.Color.Navy
        Me.FlexGrid.ColumnInfo = resources.GetString("FlexGrid.ColumnInfo")
        Me.FlexGrid.EditOptions = CType((((C1.Win.C1FlexGrid.EditFlags.AutoSearch Or C1.Win.C1FlexGrid.EditFlags.CycleOnDoubleClick) _
            Or C1.Win.C1FlexGrid.EditFlags.MultiCheck) _
            Or C1.Win.C1FlexGrid.EditFlags.KeypadEdit), C1.Win.C1FlexGrid.EditFlags)
        Me.FlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Inset
        Me.FlexGrid.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FlexGrid.ForeColor = System.Drawing.Color.White
        Me.FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.FlexGrid.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.Location = New System.Drawing.Point(12, 81)
        Me.FlexGrid.Name = "FlexGrid"
        Me.FlexGrid.Rows.Count = 2
        Me.FlexGrid.Rows.DefaultSize = 18
        Me.FlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.FlexGrid.ShowCellLabels = True
        Me.FlexGrid.ShowCursor = True
        Me.FlexGrid.ShowSort = False
        Me.FlexGrid.Size = New System.Drawing.Size(875, 407)
        Me.FlexGrid.StyleInfo = resources.GetString("FlexGrid.StyleInfo")
        Me.FlexGrid.TabIndex = 214
        '
        'btSiguiente
        '
        Me.btSiguiente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btSiguiente.Image = CType(resources.GetObject("btSiguiente.Image"), System.Drawing.Image)
        Me.btSiguiente.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btSiguiente.Location = New System.Drawing.Point(800, 505)
        Me.btSiguiente.Name = "btSiguiente"
        Me.btSiguiente.Size = New System.Drawing.Size(87, 30)
        Me.btSiguiente.TabIndex = 216
        Me.btSiguiente.Text = "Continuar"
        Me.btSiguiente.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btSiguiente.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Firebrick
        Me.Label2.Location = New System.Drawing.Point(12, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(369, 21)
        Me.Label2.TabIndex = 217
        Me.Label2.Text = "Label2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Silver
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(15, 47)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(384, 28)
        Me.Panel1.TabIndex = 219
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Firebrick
        Me.Label1.Location = New System.Drawing.Point(5, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(369, 21)
        Me.Label1.TabIndex = 196
        Me.Label1.Text = "Revestimientos"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(221, 13)
        Me.Label3.TabIndex = 220
        Me.Label3.Text = "Introduzca los porcentajes correspondientes"
        '
        'btAnterior
        '
        Me.btAnterior.Image = CType(resources.GetObject("btAnterior.Image"), System.Drawing.Image)
        Me.btAnterior.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAnterior.Location = New System.Drawing.Point(729, 505)
        Me.btAnterior.Name = "btAnterior"
        Me.btAnterior.Size = New System.Drawing.Size(65, 30)
        Me.btAnterior.TabIndex = 221
        Me.btAnterior.Text = "Atrás  "
        Me.btAnterior.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAnterior.UseVisualStyleBackColor = True
        '
        'tbAyuda
        '
        Me.tbAyuda.Location = New System.Drawing.Point(21, 368)
        Me.tbAyuda.Multiline = True
        Me.tbAyuda.Name = "tbAyuda"
        Me.tbAyuda.Size = New System.Drawing.Size(578, 111)
        Me.tbAyuda.TabIndex = 222
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label4.Location = New System.Drawing.Point(22, 371)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(275, 13)
        Me.Label4.TabIndex = 223
        Me.Label4.Text = "AYUDA NECESARIA (Revestimientos especiales)"
        '
        'frmQuestionsAuto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(899, 547)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbAyuda)
        Me.Controls.Add(Me.btAnterior)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btSiguiente)
        Me.Controls.Add(Me.FlexGrid)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmQuestionsAuto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Presupuestos automáticos NORNEDOR"
        Me.TopMost = True
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btSiguiente As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btAnterior As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tbAyuda As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
