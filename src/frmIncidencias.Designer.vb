<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIncidencias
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIncidencias))
        Me.FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.gbIncidencia = New System.Windows.Forms.GroupBox
        Me.tbDescripcion = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbImporte = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbPrecio = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbCantidad = New System.Windows.Forms.TextBox
        Me.cbPartida = New System.Windows.Forms.ComboBox
        Me.lblPartida = New System.Windows.Forms.Label
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btAplicar = New System.Windows.Forms.Button
        Me.cbCapitulo = New System.Windows.Forms.ComboBox
        Me.lblCapitulo = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbTotal = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btEliminar = New System.Windows.Forms.Button
        Me.btModificar = New System.Windows.Forms.Button
        Me.btAñadir = New System.Windows.Forms.Button
        Me.lblTitulo = New System.Windows.Forms.Label
        Me.btCerrar = New System.Windows.Forms.Button
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbIncidencia.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlexGrid
        '
        Me.FlexGrid.AllowEditing = False
        Me.FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
        Me.FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.FlexGrid.AutoResize = False
        Me.FlexGrid.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.FlexGrid.ColumnInfo = resources.GetString("FlexGrid.ColumnInfo")
        Me.FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.DefaultMask
        Me.FlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Inset
        Me.FlexGrid.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.Location = New System.Drawing.Point(9, 34)
        Me.FlexGrid.Name = "FlexGrid"
        Me.FlexGrid.Rows.Count = 3
        Me.FlexGrid.Rows.DefaultSize = 18
        Me.FlexGrid.ShowCellLabels = True
        Me.FlexGrid.ShowCursor = True
        Me.FlexGrid.ShowSort = False
        Me.FlexGrid.Size = New System.Drawing.Size(686, 166)
        Me.FlexGrid.StyleInfo = resources.GetString("FlexGrid.StyleInfo")
        Me.FlexGrid.TabIndex = 1
        '
        'gbIncidencia
        '
        Me.gbIncidencia.Controls.Add(Me.tbDescripcion)
        Me.gbIncidencia.Controls.Add(Me.Label10)
        Me.gbIncidencia.Controls.Add(Me.Label8)
        Me.gbIncidencia.Controls.Add(Me.tbImporte)
        Me.gbIncidencia.Controls.Add(Me.Label9)
        Me.gbIncidencia.Controls.Add(Me.Label7)
        Me.gbIncidencia.Controls.Add(Me.tbPrecio)
        Me.gbIncidencia.Controls.Add(Me.Label6)
        Me.gbIncidencia.Controls.Add(Me.Label2)
        Me.gbIncidencia.Controls.Add(Me.tbCantidad)
        Me.gbIncidencia.Controls.Add(Me.cbPartida)
        Me.gbIncidencia.Controls.Add(Me.lblPartida)
        Me.gbIncidencia.Controls.Add(Me.btCancelar)
        Me.gbIncidencia.Controls.Add(Me.btAplicar)
        Me.gbIncidencia.Controls.Add(Me.cbCapitulo)
        Me.gbIncidencia.Controls.Add(Me.lblCapitulo)
        Me.gbIncidencia.Location = New System.Drawing.Point(54, 244)
        Me.gbIncidencia.Name = "gbIncidencia"
        Me.gbIncidencia.Size = New System.Drawing.Size(606, 109)
        Me.gbIncidencia.TabIndex = 46
        Me.gbIncidencia.TabStop = False
        Me.gbIncidencia.Text = "Nueva incidencia"
        '
        'tbDescripcion
        '
        Me.tbDescripcion.Location = New System.Drawing.Point(112, 48)
        Me.tbDescripcion.Name = "tbDescripcion"
        Me.tbDescripcion.Size = New System.Drawing.Size(253, 21)
        Me.tbDescripcion.TabIndex = 54
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(45, 51)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(61, 13)
        Me.Label10.TabIndex = 61
        Me.Label10.Text = "Descripción"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(483, 78)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(14, 13)
        Me.Label8.TabIndex = 60
        Me.Label8.Text = "€"
        '
        'tbImporte
        '
        Me.tbImporte.Location = New System.Drawing.Point(397, 75)
        Me.tbImporte.Name = "tbImporte"
        Me.tbImporte.ReadOnly = True
        Me.tbImporte.Size = New System.Drawing.Size(80, 21)
        Me.tbImporte.TabIndex = 60
        Me.tbImporte.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(346, 78)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(45, 13)
        Me.Label9.TabIndex = 58
        Me.Label9.Text = "Importe"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(316, 78)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(14, 13)
        Me.Label7.TabIndex = 57
        Me.Label7.Text = "€"
        '
        'tbPrecio
        '
        Me.tbPrecio.Location = New System.Drawing.Point(230, 75)
        Me.tbPrecio.Name = "tbPrecio"
        Me.tbPrecio.ReadOnly = True
        Me.tbPrecio.Size = New System.Drawing.Size(80, 21)
        Me.tbPrecio.TabIndex = 58
        Me.tbPrecio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(188, 78)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 13)
        Me.Label6.TabIndex = 55
        Me.Label6.Text = "Precio"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(45, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 54
        Me.Label2.Text = "Cantidad"
        '
        'tbCantidad
        '
        Me.tbCantidad.Location = New System.Drawing.Point(97, 75)
        Me.tbCantidad.Name = "tbCantidad"
        Me.tbCantidad.Size = New System.Drawing.Size(72, 21)
        Me.tbCantidad.TabIndex = 56
        Me.tbCantidad.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbPartida
        '
        Me.cbPartida.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPartida.FormattingEnabled = True
        Me.cbPartida.Location = New System.Drawing.Point(230, 21)
        Me.cbPartida.Name = "cbPartida"
        Me.cbPartida.Size = New System.Drawing.Size(103, 21)
        Me.cbPartida.TabIndex = 52
        '
        'lblPartida
        '
        Me.lblPartida.AutoSize = True
        Me.lblPartida.Location = New System.Drawing.Point(183, 24)
        Me.lblPartida.Name = "lblPartida"
        Me.lblPartida.Size = New System.Drawing.Size(41, 13)
        Me.lblPartida.TabIndex = 51
        Me.lblPartida.Text = "Partida"
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(525, 66)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(66, 25)
        Me.btCancelar.TabIndex = 64
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAplicar
        '
        Me.btAplicar.Location = New System.Drawing.Point(525, 35)
        Me.btAplicar.Name = "btAplicar"
        Me.btAplicar.Size = New System.Drawing.Size(66, 25)
        Me.btAplicar.TabIndex = 62
        Me.btAplicar.Text = "Aplicar"
        Me.btAplicar.UseVisualStyleBackColor = True
        '
        'cbCapitulo
        '
        Me.cbCapitulo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCapitulo.FormattingEnabled = True
        Me.cbCapitulo.Location = New System.Drawing.Point(97, 21)
        Me.cbCapitulo.Name = "cbCapitulo"
        Me.cbCapitulo.Size = New System.Drawing.Size(72, 21)
        Me.cbCapitulo.Sorted = True
        Me.cbCapitulo.TabIndex = 46
        '
        'lblCapitulo
        '
        Me.lblCapitulo.AutoSize = True
        Me.lblCapitulo.Location = New System.Drawing.Point(45, 24)
        Me.lblCapitulo.Name = "lblCapitulo"
        Me.lblCapitulo.Size = New System.Drawing.Size(46, 13)
        Me.lblCapitulo.TabIndex = 45
        Me.lblCapitulo.Text = "Capítulo"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(412, 208)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(154, 13)
        Me.Label3.TabIndex = 52
        Me.Label3.Text = "Total incidencia en la obra"
        '
        'tbTotal
        '
        Me.tbTotal.Location = New System.Drawing.Point(572, 205)
        Me.tbTotal.Name = "tbTotal"
        Me.tbTotal.ReadOnly = True
        Me.tbTotal.Size = New System.Drawing.Size(97, 21)
        Me.tbTotal.TabIndex = 34
        Me.tbTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(675, 208)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(14, 13)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "€"
        '
        'btEliminar
        '
        Me.btEliminar.Location = New System.Drawing.Point(218, 208)
        Me.btEliminar.Name = "btEliminar"
        Me.btEliminar.Size = New System.Drawing.Size(85, 30)
        Me.btEliminar.TabIndex = 30
        Me.btEliminar.Text = "Eliminar"
        Me.btEliminar.UseVisualStyleBackColor = True
        '
        'btModificar
        '
        Me.btModificar.Location = New System.Drawing.Point(126, 208)
        Me.btModificar.Name = "btModificar"
        Me.btModificar.Size = New System.Drawing.Size(85, 30)
        Me.btModificar.TabIndex = 28
        Me.btModificar.Text = "Modificar"
        Me.btModificar.UseVisualStyleBackColor = True
        '
        'btAñadir
        '
        Me.btAñadir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btAñadir.Location = New System.Drawing.Point(35, 208)
        Me.btAñadir.Name = "btAñadir"
        Me.btAñadir.Size = New System.Drawing.Size(85, 30)
        Me.btAñadir.TabIndex = 26
        Me.btAñadir.Text = "Añadir"
        Me.btAñadir.UseVisualStyleBackColor = True
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.Location = New System.Drawing.Point(16, 10)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(175, 13)
        Me.lblTitulo.TabIndex = 59
        Me.lblTitulo.Text = "Precio contradictorio:    PC123"
        '
        'btCerrar
        '
        Me.btCerrar.Location = New System.Drawing.Point(309, 208)
        Me.btCerrar.Name = "btCerrar"
        Me.btCerrar.Size = New System.Drawing.Size(85, 30)
        Me.btCerrar.TabIndex = 32
        Me.btCerrar.Text = "Terminado"
        Me.btCerrar.UseVisualStyleBackColor = True
        '
        'frmIncidencias
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(702, 361)
        Me.Controls.Add(Me.btCerrar)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.btEliminar)
        Me.Controls.Add(Me.btModificar)
        Me.Controls.Add(Me.btAñadir)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbTotal)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.gbIncidencia)
        Me.Controls.Add(Me.FlexGrid)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIncidencias"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Incidencia de la aprobación en el conjunto de la obra"
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbIncidencia.ResumeLayout(False)
        Me.gbIncidencia.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gbIncidencia As System.Windows.Forms.GroupBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAplicar As System.Windows.Forms.Button
    Friend WithEvents cbCapitulo As System.Windows.Forms.ComboBox
    Friend WithEvents lblCapitulo As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbCantidad As System.Windows.Forms.TextBox
    Friend WithEvents cbPartida As System.Windows.Forms.ComboBox
    Friend WithEvents lblPartida As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbPrecio As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btEliminar As System.Windows.Forms.Button
    Friend WithEvents btModificar As System.Windows.Forms.Button
    Friend WithEvents btAñadir As System.Windows.Forms.Button
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbImporte As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btCerrar As System.Windows.Forms.Button
    Friend WithEvents tbDescripcion As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
