<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHitos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHitos))
        Me.FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btAñadir = New System.Windows.Forms.Button
        Me.btModificar = New System.Windows.Forms.Button
        Me.btEliminar = New System.Windows.Forms.Button
        Me.gbModificarHito = New System.Windows.Forms.GroupBox
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btAplicar = New System.Windows.Forms.Button
        Me.btAsignarFechaHito = New System.Windows.Forms.Button
        Me.cbCapituloHito = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbFechaHito = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbDescripcionHito = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.dtpFechaHito = New System.Windows.Forms.DateTimePicker
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbModificarHito.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlexGrid
        '
        Me.FlexGrid.AllowEditing = False
        Me.FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
        Me.FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.FlexGrid.AutoResize = False
        Me.FlexGrid.BackColor = System.Drawing.Color.Thistle
        Me.FlexGrid.ColumnInfo = resources.GetString("FlexGrid.ColumnInfo")
        Me.FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.AutoSearch Or C1.Win.C1FlexGrid.EditFlags.CycleOnDoubleClick Or C1.Win.C1FlexGrid.EditFlags.MultiCheck Or C1.Win.C1FlexGrid.EditFlags.DelayedCommit
        Me.FlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Inset
        Me.FlexGrid.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FlexGrid.ForeColor = System.Drawing.Color.Black
        Me.FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.Location = New System.Drawing.Point(12, 12)
        Me.FlexGrid.Name = "FlexGrid"
        Me.FlexGrid.Rows.Count = 1
        Me.FlexGrid.Rows.DefaultSize = 18
        Me.FlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.FlexGrid.ShowCellLabels = True
        Me.FlexGrid.ShowCursor = True
        Me.FlexGrid.ShowSort = False
        Me.FlexGrid.Size = New System.Drawing.Size(482, 130)
        Me.FlexGrid.StyleInfo = resources.GetString("FlexGrid.StyleInfo")
        Me.FlexGrid.TabIndex = 41
        '
        'btAñadir
        '
        Me.btAñadir.Location = New System.Drawing.Point(500, 29)
        Me.btAñadir.Name = "btAñadir"
        Me.btAñadir.Size = New System.Drawing.Size(85, 30)
        Me.btAñadir.TabIndex = 42
        Me.btAñadir.Text = "Añadir"
        Me.btAñadir.UseVisualStyleBackColor = True
        '
        'btModificar
        '
        Me.btModificar.Location = New System.Drawing.Point(500, 65)
        Me.btModificar.Name = "btModificar"
        Me.btModificar.Size = New System.Drawing.Size(85, 30)
        Me.btModificar.TabIndex = 43
        Me.btModificar.Text = "Modificar"
        Me.btModificar.UseVisualStyleBackColor = True
        '
        'btEliminar
        '
        Me.btEliminar.Location = New System.Drawing.Point(500, 101)
        Me.btEliminar.Name = "btEliminar"
        Me.btEliminar.Size = New System.Drawing.Size(85, 30)
        Me.btEliminar.TabIndex = 44
        Me.btEliminar.Text = "Eliminar"
        Me.btEliminar.UseVisualStyleBackColor = True
        '
        'gbModificarHito
        '
        Me.gbModificarHito.Controls.Add(Me.btCancelar)
        Me.gbModificarHito.Controls.Add(Me.btAplicar)
        Me.gbModificarHito.Controls.Add(Me.btAsignarFechaHito)
        Me.gbModificarHito.Controls.Add(Me.cbCapituloHito)
        Me.gbModificarHito.Controls.Add(Me.Label4)
        Me.gbModificarHito.Controls.Add(Me.tbFechaHito)
        Me.gbModificarHito.Controls.Add(Me.Label3)
        Me.gbModificarHito.Controls.Add(Me.tbDescripcionHito)
        Me.gbModificarHito.Controls.Add(Me.Label2)
        Me.gbModificarHito.Controls.Add(Me.dtpFechaHito)
        Me.gbModificarHito.Location = New System.Drawing.Point(29, 150)
        Me.gbModificarHito.Name = "gbModificarHito"
        Me.gbModificarHito.Size = New System.Drawing.Size(528, 76)
        Me.gbModificarHito.TabIndex = 45
        Me.gbModificarHito.TabStop = False
        Me.gbModificarHito.Text = "Nuevo hito"
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(442, 45)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(66, 25)
        Me.btCancelar.TabIndex = 50
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAplicar
        '
        Me.btAplicar.Location = New System.Drawing.Point(442, 16)
        Me.btAplicar.Name = "btAplicar"
        Me.btAplicar.Size = New System.Drawing.Size(66, 25)
        Me.btAplicar.TabIndex = 48
        Me.btAplicar.Text = "Aplicar"
        Me.btAplicar.UseVisualStyleBackColor = True
        '
        'btAsignarFechaHito
        '
        Me.btAsignarFechaHito.Image = CType(resources.GetObject("btAsignarFechaHito.Image"), System.Drawing.Image)
        Me.btAsignarFechaHito.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAsignarFechaHito.Location = New System.Drawing.Point(155, 44)
        Me.btAsignarFechaHito.Name = "btAsignarFechaHito"
        Me.btAsignarFechaHito.Size = New System.Drawing.Size(82, 25)
        Me.btAsignarFechaHito.TabIndex = 47
        Me.btAsignarFechaHito.Text = "Modificar"
        Me.btAsignarFechaHito.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAsignarFechaHito.UseVisualStyleBackColor = True
        '
        'cbCapituloHito
        '
        Me.cbCapituloHito.FormattingEnabled = True
        Me.cbCapituloHito.Location = New System.Drawing.Point(326, 47)
        Me.cbCapituloHito.Name = "cbCapituloHito"
        Me.cbCapituloHito.Size = New System.Drawing.Size(86, 21)
        Me.cbCapituloHito.TabIndex = 46
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(273, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.TabIndex = 45
        Me.Label4.Text = "Capítulo"
        '
        'tbFechaHito
        '
        Me.tbFechaHito.Location = New System.Drawing.Point(67, 47)
        Me.tbFechaHito.Name = "tbFechaHito"
        Me.tbFechaHito.ReadOnly = True
        Me.tbFechaHito.Size = New System.Drawing.Size(82, 21)
        Me.tbFechaHito.TabIndex = 44
        Me.tbFechaHito.Text = "02/05/2007"
        Me.tbFechaHito.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Fecha"
        '
        'tbDescripcionHito
        '
        Me.tbDescripcionHito.Location = New System.Drawing.Point(89, 21)
        Me.tbDescripcionHito.Name = "tbDescripcionHito"
        Me.tbDescripcionHito.Size = New System.Drawing.Size(323, 21)
        Me.tbDescripcionHito.TabIndex = 42
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "Descripción"
        '
        'dtpFechaHito
        '
        Me.dtpFechaHito.Enabled = False
        Me.dtpFechaHito.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaHito.Location = New System.Drawing.Point(67, 47)
        Me.dtpFechaHito.Name = "dtpFechaHito"
        Me.dtpFechaHito.Size = New System.Drawing.Size(82, 21)
        Me.dtpFechaHito.TabIndex = 49
        Me.dtpFechaHito.Visible = False
        '
        'frmHitos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(590, 234)
        Me.Controls.Add(Me.gbModificarHito)
        Me.Controls.Add(Me.btEliminar)
        Me.Controls.Add(Me.btModificar)
        Me.Controls.Add(Me.btAñadir)
        Me.Controls.Add(Me.FlexGrid)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHitos"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Plazos intermedios (hitos) del presupuesto"
        Me.TopMost = True
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbModificarHito.ResumeLayout(False)
        Me.gbModificarHito.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btAñadir As System.Windows.Forms.Button
    Friend WithEvents btModificar As System.Windows.Forms.Button
    Friend WithEvents btEliminar As System.Windows.Forms.Button
    Friend WithEvents gbModificarHito As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbCapituloHito As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbFechaHito As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbDescripcionHito As System.Windows.Forms.TextBox
    Friend WithEvents btAsignarFechaHito As System.Windows.Forms.Button
    Friend WithEvents btAplicar As System.Windows.Forms.Button
    Friend WithEvents dtpFechaHito As System.Windows.Forms.DateTimePicker
    Friend WithEvents btCancelar As System.Windows.Forms.Button
End Class
