<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGrid2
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
    'Puede modificarse usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mnuOpcionesRejilla = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOpcionesRejillaCortar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaCopiar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaPegar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSeparator0 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOpcionesRejillaInsertar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaEliminar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOpcionesRejillaEnviar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSuma = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOpcionesRejillaNaturaleza = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNaturaleza1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNaturaleza2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNaturaleza3 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNaturaleza0 = New System.Windows.Forms.ToolStripMenuItem
        Me.tmrEditOpen = New System.Windows.Forms.Timer(Me.components)
        Me.tmrDoubleClick = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPredict = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.flpSubirNivel = New System.Windows.Forms.FlowLayoutPanel
        Me.btSubir = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lbPredict = New System.Windows.Forms.ListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.flpBotones = New System.Windows.Forms.FlowLayoutPanel
        Me.tsBotones = New System.Windows.Forms.ToolStrip
        Me.tsbCerrar = New System.Windows.Forms.ToolStripButton
        Me.tsbMaximizar = New System.Windows.Forms.ToolStripButton
        Me.tsbRestaurar = New System.Windows.Forms.ToolStripButton
        Me.tsbSubir = New System.Windows.Forms.ToolStripButton
        Me.tsbBajar = New System.Windows.Forms.ToolStripButton
        Me.mnuOpcionesRejilla.SuspendLayout()
        Me.flpSubirNivel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpBotones.SuspendLayout()
        Me.tsBotones.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuOpcionesRejilla
        '
        Me.mnuOpcionesRejilla.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpcionesRejillaCortar, Me.mnuOpcionesRejillaCopiar, Me.mnuOpcionesRejillaPegar, Me.mnuOpcionesRejillaSeparator0, Me.mnuOpcionesRejillaInsertar, Me.mnuOpcionesRejillaEliminar, Me.mnuOpcionesRejillaSeparator1, Me.mnuOpcionesRejillaEnviar, Me.mnuOpcionesRejillaSuma, Me.mnuOpcionesRejillaSeparator2, Me.mnuOpcionesRejillaNaturaleza})
        Me.mnuOpcionesRejilla.Name = "mnuOpcionesRejilla"
        Me.mnuOpcionesRejilla.Size = New System.Drawing.Size(224, 220)
        '
        'mnuOpcionesRejillaCortar
        '
        Me.mnuOpcionesRejillaCortar.Name = "mnuOpcionesRejillaCortar"
        Me.mnuOpcionesRejillaCortar.Size = New System.Drawing.Size(223, 22)
        Me.mnuOpcionesRejillaCortar.Text = "Cortar"
        '
        'mnuOpcionesRejillaCopiar
        '
        Me.mnuOpcionesRejillaCopiar.Name = "mnuOpcionesRejillaCopiar"
        Me.mnuOpcionesRejillaCopiar.Size = New System.Drawing.Size(223, 22)
        Me.mnuOpcionesRejillaCopiar.Text = "Copiar"
        '
        'mnuOpcionesRejillaPegar
        '
        Me.mnuOpcionesRejillaPegar.Name = "mnuOpcionesRejillaPegar"
        Me.mnuOpcionesRejillaPegar.Size = New System.Drawing.Size(223, 22)
        Me.mnuOpcionesRejillaPegar.Text = "Pegar"
        '
        'mnuOpcionesRejillaSeparator0
        '
        Me.mnuOpcionesRejillaSeparator0.Name = "mnuOpcionesRejillaSeparator0"
        Me.mnuOpcionesRejillaSeparator0.Size = New System.Drawing.Size(220, 6)
        '
        'mnuOpcionesRejillaInsertar
        '
        Me.mnuOpcionesRejillaInsertar.Name = "mnuOpcionesRejillaInsertar"
        Me.mnuOpcionesRejillaInsertar.Size = New System.Drawing.Size(223, 22)
        Me.mnuOpcionesRejillaInsertar.Text = "Insertar fila"
        '
        'mnuOpcionesRejillaEliminar
        '
        Me.mnuOpcionesRejillaEliminar.Name = "mnuOpcionesRejillaEliminar"
        Me.mnuOpcionesRejillaEliminar.Size = New System.Drawing.Size(223, 22)
        Me.mnuOpcionesRejillaEliminar.Text = "Eliminar selección"
        '
        'mnuOpcionesRejillaSeparator1
        '
        Me.mnuOpcionesRejillaSeparator1.Name = "mnuOpcionesRejillaSeparator1"
        Me.mnuOpcionesRejillaSeparator1.Size = New System.Drawing.Size(220, 6)
        '
        'mnuOpcionesRejillaEnviar
        '
        Me.mnuOpcionesRejillaEnviar.Name = "mnuOpcionesRejillaEnviar"
        Me.mnuOpcionesRejillaEnviar.Size = New System.Drawing.Size(223, 22)
        Me.mnuOpcionesRejillaEnviar.Text = "Enviar a la base de precios"
        '
        'mnuOpcionesRejillaSuma
        '
        Me.mnuOpcionesRejillaSuma.Name = "mnuOpcionesRejillaSuma"
        Me.mnuOpcionesRejillaSuma.Size = New System.Drawing.Size(223, 22)
        Me.mnuOpcionesRejillaSuma.Text = "Calcular suma"
        '
        'mnuOpcionesRejillaSeparator2
        '
        Me.mnuOpcionesRejillaSeparator2.Name = "mnuOpcionesRejillaSeparator2"
        Me.mnuOpcionesRejillaSeparator2.Size = New System.Drawing.Size(220, 6)
        '
        'mnuOpcionesRejillaNaturaleza
        '
        Me.mnuOpcionesRejillaNaturaleza.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNaturaleza1, Me.mnuNaturaleza2, Me.mnuNaturaleza3, Me.mnuNaturaleza0})
        Me.mnuOpcionesRejillaNaturaleza.Name = "mnuOpcionesRejillaNaturaleza"
        Me.mnuOpcionesRejillaNaturaleza.Size = New System.Drawing.Size(223, 22)
        Me.mnuOpcionesRejillaNaturaleza.Text = "Naturaleza"
        '
        'mnuNaturaleza1
        '
        Me.mnuNaturaleza1.Name = "mnuNaturaleza1"
        Me.mnuNaturaleza1.Size = New System.Drawing.Size(223, 22)
        Me.mnuNaturaleza1.Text = "Mano de obra"
        '
        'mnuNaturaleza2
        '
        Me.mnuNaturaleza2.Name = "mnuNaturaleza2"
        Me.mnuNaturaleza2.Size = New System.Drawing.Size(223, 22)
        Me.mnuNaturaleza2.Text = "Maquinaria"
        '
        'mnuNaturaleza3
        '
        Me.mnuNaturaleza3.Name = "mnuNaturaleza3"
        Me.mnuNaturaleza3.Size = New System.Drawing.Size(223, 22)
        Me.mnuNaturaleza3.Text = "Materiales"
        '
        'mnuNaturaleza0
        '
        Me.mnuNaturaleza0.Name = "mnuNaturaleza0"
        Me.mnuNaturaleza0.Size = New System.Drawing.Size(223, 22)
        Me.mnuNaturaleza0.Text = "Sin clasificar"
        '
        'tmrEditOpen
        '
        Me.tmrEditOpen.Interval = 300
        '
        'tmrDoubleClick
        '
        Me.tmrDoubleClick.Interval = 100
        '
        'tmrPredict
        '
        Me.tmrPredict.Interval = 100
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'flpSubirNivel
        '
        Me.flpSubirNivel.BackColor = System.Drawing.Color.LightGray
        Me.flpSubirNivel.Controls.Add(Me.btSubir)
        Me.flpSubirNivel.Location = New System.Drawing.Point(320, 4)
        Me.flpSubirNivel.Name = "flpSubirNivel"
        Me.flpSubirNivel.Size = New System.Drawing.Size(31, 31)
        Me.flpSubirNivel.TabIndex = 14
        Me.flpSubirNivel.Visible = False
        '
        'btSubir
        '
        Me.btSubir.BackColor = System.Drawing.SystemColors.Control
        Me.btSubir.Location = New System.Drawing.Point(3, 3)
        Me.btSubir.Name = "btSubir"
        Me.btSubir.Size = New System.Drawing.Size(25, 25)
        Me.btSubir.TabIndex = 8
        Me.btSubir.Text = "↑"
        Me.ToolTip1.SetToolTip(Me.btSubir, "Subir nivel")
        Me.btSubir.UseVisualStyleBackColor = False
        '
        'lbPredict
        '
        Me.lbPredict.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPredict.FormattingEnabled = True
        Me.lbPredict.ItemHeight = 15
        Me.lbPredict.Location = New System.Drawing.Point(0, 0)
        Me.lbPredict.Name = "lbPredict"
        Me.lbPredict.Size = New System.Drawing.Size(580, 64)
        Me.lbPredict.TabIndex = 15
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbPredict)
        Me.Panel1.Location = New System.Drawing.Point(10, 123)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(580, 76)
        Me.Panel1.TabIndex = 16
        Me.Panel1.Visible = False
        '
        'FlexGrid
        '
        Me.FlexGrid.AllowAddNew = True
        Me.FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
        Me.FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.FlexGrid.AutoResize = False
        Me.FlexGrid.BackColor = System.Drawing.Color.LightSteelBlue
        Me.FlexGrid.ContextMenuStrip = Me.mnuOpcionesRejilla
        Me.FlexGrid.EditOptions = CType((((C1.Win.C1FlexGrid.EditFlags.AutoSearch Or C1.Win.C1FlexGrid.EditFlags.CycleOnDoubleClick) _
                    Or C1.Win.C1FlexGrid.EditFlags.MultiCheck) _
                    Or C1.Win.C1FlexGrid.EditFlags.DelayedCommit), C1.Win.C1FlexGrid.EditFlags)
        Me.FlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Inset
        Me.FlexGrid.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FlexGrid.ForeColor = System.Drawing.Color.Black
        Me.FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.Location = New System.Drawing.Point(0, 0)
        Me.FlexGrid.Name = "FlexGrid"
        Me.FlexGrid.Cols.Count = 11
        Me.FlexGrid.Cols(0).Width = 20
        Me.FlexGrid.Cols(1).Name = "posicion"
        Me.FlexGrid.Cols(1).Caption = "Id"
        Me.FlexGrid.Cols(1).Width = 30
        Me.FlexGrid.Cols(1).DataType = GetType(Integer)
        Me.FlexGrid.Cols(1).AllowEditing = False
        Me.FlexGrid.Cols(2).Name = "idx"
        Me.FlexGrid.Cols(2).Caption = "idx"
        Me.FlexGrid.Cols(2).DataType = GetType(Long)
        Me.FlexGrid.Cols(2).AllowEditing = False
        Me.FlexGrid.Cols(2).Visible = False
        Me.FlexGrid.Cols(3).Name = "tipo"
        Me.FlexGrid.Cols(3).Caption = "Tipo"
        Me.FlexGrid.Cols(3).AllowEditing = False
        Me.FlexGrid.Cols(3).Visible = False
        Me.FlexGrid.Cols(4).Name = "codigo"
        Me.FlexGrid.Cols(4).Caption = "Código"
        Me.FlexGrid.Cols(4).Width = 76
        Me.FlexGrid.Cols(5).Name = "ud"
        Me.FlexGrid.Cols(5).Caption = "Ud"
        Me.FlexGrid.Cols(5).Width = 30
        Me.FlexGrid.Cols(6).Name = "textocorto"
        Me.FlexGrid.Cols(6).Caption = "Descripción"
        Me.FlexGrid.Cols(6).Width = 300
        Me.FlexGrid.Cols(7).Name = "cant_real"
        Me.FlexGrid.Cols(7).Caption = "Cantidad"
        Me.FlexGrid.Cols(7).Width = 65
        Me.FlexGrid.Cols(7).DataType = GetType(Decimal)
        Me.FlexGrid.Cols(8).Name = "precio"
        Me.FlexGrid.Cols(8).Caption = "Precio"
        Me.FlexGrid.Cols(8).Width = 70
        Me.FlexGrid.Cols(8).DataType = GetType(Decimal)
        Me.FlexGrid.Cols(9).Name = "imp_real"
        Me.FlexGrid.Cols(9).Caption = "Importe"
        Me.FlexGrid.Cols(9).Width = 70
        Me.FlexGrid.Cols(9).DataType = GetType(Decimal)
        Me.FlexGrid.Cols(9).AllowEditing = False
        Me.FlexGrid.Cols(10).Name = "hijo"
        Me.FlexGrid.Cols(10).Caption = "hijo"
        Me.FlexGrid.Cols(10).DataType = GetType(Long)
        Me.FlexGrid.Cols(10).AllowEditing = False
        Me.FlexGrid.Cols(10).Visible = False
        Me.FlexGrid.Rows.Count = 2
        Me.FlexGrid.Rows.DefaultSize = 18
        Me.FlexGrid.Rows.Fixed = 2
        Me.FlexGrid.ShowCellLabels = True
        Me.FlexGrid.ShowCursor = True
        Me.FlexGrid.ShowSort = False
        Me.FlexGrid.Size = New System.Drawing.Size(650, 177)
        Me.FlexGrid.Styles.Add("CustomStyle1", "Normal").ForeColor = System.Drawing.Color.Blue
        Me.FlexGrid.TabIndex = 28
        '
        'flpBotones
        '
        Me.flpBotones.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flpBotones.BackColor = System.Drawing.Color.Gray
        Me.flpBotones.Controls.Add(Me.tsBotones)
        Me.flpBotones.Location = New System.Drawing.Point(660, 0)
        Me.flpBotones.Name = "flpBotones"
        Me.flpBotones.Size = New System.Drawing.Size(25, 108)
        Me.flpBotones.TabIndex = 48
        '
        'tsBotones
        '
        Me.tsBotones.BackColor = System.Drawing.Color.Transparent
        Me.tsBotones.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsBotones.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBotones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCerrar, Me.tsbMaximizar, Me.tsbRestaurar, Me.tsbSubir, Me.tsbBajar})
        Me.tsBotones.Location = New System.Drawing.Point(0, 0)
        Me.tsBotones.Name = "tsBotones"
        Me.tsBotones.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsBotones.Size = New System.Drawing.Size(25, 110)
        Me.tsBotones.TabIndex = 0
        '
        'tsbCerrar
        '
        Me.tsbCerrar.AutoSize = False
        Me.tsbCerrar.BackColor = System.Drawing.Color.Gray
        Me.tsbCerrar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbCerrar.Name = "tsbCerrar"
        Me.tsbCerrar.Size = New System.Drawing.Size(24, 24)
        Me.tsbCerrar.Text = "×"
        Me.tsbCerrar.ToolTipText = "Cerrar"
        '
        'tsbMaximizar
        '
        Me.tsbMaximizar.AutoSize = False
        Me.tsbMaximizar.BackColor = System.Drawing.Color.Gray
        Me.tsbMaximizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbMaximizar.Name = "tsbMaximizar"
        Me.tsbMaximizar.Size = New System.Drawing.Size(24, 24)
        Me.tsbMaximizar.Text = "□"
        Me.tsbMaximizar.ToolTipText = "Maximizar"
        '
        'tsbRestaurar
        '
        Me.tsbRestaurar.AutoSize = False
        Me.tsbRestaurar.BackColor = System.Drawing.Color.Gray
        Me.tsbRestaurar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbRestaurar.Name = "tsbRestaurar"
        Me.tsbRestaurar.Size = New System.Drawing.Size(24, 24)
        Me.tsbRestaurar.Text = "❐"
        Me.tsbRestaurar.ToolTipText = "Restaurar"
        Me.tsbRestaurar.Visible = False
        '
        'tsbSubir
        '
        Me.tsbSubir.AutoSize = False
        Me.tsbSubir.BackColor = System.Drawing.Color.Gray
        Me.tsbSubir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbSubir.Name = "tsbSubir"
        Me.tsbSubir.Size = New System.Drawing.Size(24, 24)
        Me.tsbSubir.Text = "▲"
        Me.tsbSubir.ToolTipText = "Subir posición"
        '
        'tsbBajar
        '
        Me.tsbBajar.AutoSize = False
        Me.tsbBajar.BackColor = System.Drawing.Color.Gray
        Me.tsbBajar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbBajar.Name = "tsbBajar"
        Me.tsbBajar.Size = New System.Drawing.Size(24, 24)
        Me.tsbBajar.Text = "▼"
        Me.tsbBajar.ToolTipText = "Bajar posición"
        '
        'frmGrid2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(685, 228)
        Me.ControlBox = False
        Me.Controls.Add(Me.flpBotones)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.flpSubirNivel)
        Me.Controls.Add(Me.FlexGrid)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGrid2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " Descomposición"
        Me.mnuOpcionesRejilla.ResumeLayout(False)
        Me.flpSubirNivel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpBotones.ResumeLayout(False)
        Me.flpBotones.PerformLayout()
        Me.tsBotones.ResumeLayout(False)
        Me.tsBotones.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents mnuOpcionesRejilla As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOpcionesRejillaCortar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaCopiar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaPegar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaSeparator0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpcionesRejillaInsertar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaEliminar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpcionesRejillaSuma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents flpSubirNivel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btSubir As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents flpBotones As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsBotones As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbCerrar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSubir As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbBajar As System.Windows.Forms.ToolStripButton

End Class
