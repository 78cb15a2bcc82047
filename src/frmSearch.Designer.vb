<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearch))
        Me.tvBusqueda = New System.Windows.Forms.TreeView
        Me.tsFiltro = New System.Windows.Forms.ToolStrip
        Me.btBuscar = New System.Windows.Forms.ToolStripButton
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.tsbSiguiente = New System.Windows.Forms.ToolStripButton
        Me.tslPagina = New System.Windows.Forms.ToolStripLabel
        Me.tsbAnterior = New System.Windows.Forms.ToolStripButton
        Me.tbBusqueda = New System.Windows.Forms.TextBox
        Me.tvConceptos = New System.Windows.Forms.TreeView
        Me.flpBotones = New System.Windows.Forms.FlowLayoutPanel
        Me.tsBotones = New System.Windows.Forms.ToolStrip
        Me.tsbCerrar = New System.Windows.Forms.ToolStripButton
        Me.tsFiltro.SuspendLayout()
        Me.flpBotones.SuspendLayout()
        Me.tsBotones.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvBusqueda
        '
        Me.tvBusqueda.BackColor = System.Drawing.Color.Gainsboro
        Me.tvBusqueda.Location = New System.Drawing.Point(44, 23)
        Me.tvBusqueda.Name = "tvBusqueda"
        Me.tvBusqueda.ShowNodeToolTips = True
        Me.tvBusqueda.Size = New System.Drawing.Size(143, 119)
        Me.tvBusqueda.TabIndex = 0
        '
        'tsFiltro
        '
        Me.tsFiltro.AutoSize = False
        Me.tsFiltro.BackColor = System.Drawing.Color.LightSteelBlue
        Me.tsFiltro.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsFiltro.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsFiltro.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btBuscar, Me.ToolStripTextBox1, Me.ToolStripLabel1, Me.ToolStripLabel2, Me.tsbSiguiente, Me.tslPagina, Me.tsbAnterior})
        Me.tsFiltro.Location = New System.Drawing.Point(0, 200)
        Me.tsFiltro.Name = "tsFiltro"
        Me.tsFiltro.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tsFiltro.Size = New System.Drawing.Size(694, 30)
        Me.tsFiltro.TabIndex = 1
        Me.tsFiltro.Text = "ToolStrip1"
        '
        'btBuscar
        '
        Me.btBuscar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btBuscar.Image = CType(resources.GetObject("btBuscar.Image"), System.Drawing.Image)
        Me.btBuscar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btBuscar.Name = "btBuscar"
        Me.btBuscar.Size = New System.Drawing.Size(23, 27)
        Me.btBuscar.Text = "Aplicar"
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.AutoSize = False
        Me.ToolStripTextBox1.Enabled = False
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(200, 21)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(83, 27)
        Me.ToolStripLabel1.Text = "Texto a buscar"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.AutoSize = False
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(200, 27)
        '
        'tsbSiguiente
        '
        Me.tsbSiguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSiguiente.Image = CType(resources.GetObject("tsbSiguiente.Image"), System.Drawing.Image)
        Me.tsbSiguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSiguiente.Name = "tsbSiguiente"
        Me.tsbSiguiente.Size = New System.Drawing.Size(23, 27)
        Me.tsbSiguiente.Text = "ToolStripButton1"
        Me.tsbSiguiente.ToolTipText = "Página siguiente"
        Me.tsbSiguiente.Visible = False
        '
        'tslPagina
        '
        Me.tslPagina.Name = "tslPagina"
        Me.tslPagina.Size = New System.Drawing.Size(77, 27)
        Me.tslPagina.Text = "Página 1 de 3"
        Me.tslPagina.Visible = False
        '
        'tsbAnterior
        '
        Me.tsbAnterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAnterior.Image = CType(resources.GetObject("tsbAnterior.Image"), System.Drawing.Image)
        Me.tsbAnterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAnterior.Name = "tsbAnterior"
        Me.tsbAnterior.Size = New System.Drawing.Size(23, 27)
        Me.tsbAnterior.Text = "ToolStripButton2"
        Me.tsbAnterior.ToolTipText = "Página anterior"
        Me.tsbAnterior.Visible = False
        '
        'tbBusqueda
        '
        Me.tbBusqueda.Location = New System.Drawing.Point(305, 101)
        Me.tbBusqueda.Name = "tbBusqueda"
        Me.tbBusqueda.Size = New System.Drawing.Size(200, 21)
        Me.tbBusqueda.TabIndex = 2
        '
        'tvConceptos
        '
        Me.tvConceptos.BackColor = System.Drawing.Color.Gainsboro
        Me.tvConceptos.Location = New System.Drawing.Point(216, 23)
        Me.tvConceptos.Name = "tvConceptos"
        Me.tvConceptos.ShowNodeToolTips = True
        Me.tvConceptos.Size = New System.Drawing.Size(143, 119)
        Me.tvConceptos.TabIndex = 3
        Me.tvConceptos.Visible = False
        '
        'flpBotones
        '
        Me.flpBotones.BackColor = System.Drawing.Color.Gainsboro
        Me.flpBotones.Controls.Add(Me.tsBotones)
        Me.flpBotones.Location = New System.Drawing.Point(324, 35)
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
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(694, 230)
        Me.ControlBox = False
        Me.Controls.Add(Me.flpBotones)
        Me.Controls.Add(Me.tbBusqueda)
        Me.Controls.Add(Me.tsFiltro)
        Me.Controls.Add(Me.tvBusqueda)
        Me.Controls.Add(Me.tvConceptos)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Location = New System.Drawing.Point(0, 2000)
        Me.Name = "frmSearch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " Resultados de la búsqueda"
        Me.tsFiltro.ResumeLayout(False)
        Me.tsFiltro.PerformLayout()
        Me.flpBotones.ResumeLayout(False)
        Me.flpBotones.PerformLayout()
        Me.tsBotones.ResumeLayout(False)
        Me.tsBotones.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvBusqueda As System.Windows.Forms.TreeView
    Friend WithEvents tsFiltro As System.Windows.Forms.ToolStrip
    Friend WithEvents btBuscar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbBusqueda As System.Windows.Forms.TextBox
    Friend WithEvents tvConceptos As System.Windows.Forms.TreeView
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbSiguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents tslPagina As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbAnterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents flpBotones As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsBotones As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbCerrar As System.Windows.Forms.ToolStripButton
End Class
