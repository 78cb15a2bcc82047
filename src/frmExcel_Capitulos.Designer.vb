<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExcel_Capitulos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExcel_Capitulos))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbCodigoCapitulo = New System.Windows.Forms.TextBox
        Me.tbTextoCapitulo = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbImporteCapitulo = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbImporteSubcapitulo = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbTextoSubcapitulo = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.tbCodigoSubcapitulo = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btEliminarDatos = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(470, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Introduzca la posición correspondiente a las celdas que contienen los campos del " & _
            "primer capítulo."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Capítulos"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(42, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(412, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "(la posición de las celdas en excel se indica por su columna y su fila, por ejemp" & _
            "lo: B7)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 217)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "AYUDA"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(27, 242)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(477, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Si algún campo no aparece en el presupuesto en Excel debe dejar vacía la casilla " & _
            "correspondiente."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(42, 91)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Código"
        '
        'tbCodigoCapitulo
        '
        Me.tbCodigoCapitulo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCodigoCapitulo.Location = New System.Drawing.Point(88, 88)
        Me.tbCodigoCapitulo.Name = "tbCodigoCapitulo"
        Me.tbCodigoCapitulo.Size = New System.Drawing.Size(47, 23)
        Me.tbCodigoCapitulo.TabIndex = 6
        Me.tbCodigoCapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbTextoCapitulo
        '
        Me.tbTextoCapitulo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbTextoCapitulo.Location = New System.Drawing.Point(237, 88)
        Me.tbTextoCapitulo.Name = "tbTextoCapitulo"
        Me.tbTextoCapitulo.Size = New System.Drawing.Size(47, 23)
        Me.tbTextoCapitulo.TabIndex = 8
        Me.tbTextoCapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(196, 91)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Texto"
        '
        'tbImporteCapitulo
        '
        Me.tbImporteCapitulo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbImporteCapitulo.Location = New System.Drawing.Point(386, 88)
        Me.tbImporteCapitulo.Name = "tbImporteCapitulo"
        Me.tbImporteCapitulo.Size = New System.Drawing.Size(47, 23)
        Me.tbImporteCapitulo.TabIndex = 10
        Me.tbImporteCapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(335, 91)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Importe"
        '
        'tbImporteSubcapitulo
        '
        Me.tbImporteSubcapitulo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbImporteSubcapitulo.Location = New System.Drawing.Point(386, 186)
        Me.tbImporteSubcapitulo.Name = "tbImporteSubcapitulo"
        Me.tbImporteSubcapitulo.Size = New System.Drawing.Size(47, 23)
        Me.tbImporteSubcapitulo.TabIndex = 18
        Me.tbImporteSubcapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(335, 189)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(45, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Importe"
        '
        'tbTextoSubcapitulo
        '
        Me.tbTextoSubcapitulo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbTextoSubcapitulo.Location = New System.Drawing.Point(237, 186)
        Me.tbTextoSubcapitulo.Name = "tbTextoSubcapitulo"
        Me.tbTextoSubcapitulo.Size = New System.Drawing.Size(47, 23)
        Me.tbTextoSubcapitulo.TabIndex = 16
        Me.tbTextoSubcapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(196, 189)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(35, 13)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Texto"
        '
        'tbCodigoSubcapitulo
        '
        Me.tbCodigoSubcapitulo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCodigoSubcapitulo.Location = New System.Drawing.Point(88, 186)
        Me.tbCodigoSubcapitulo.Name = "tbCodigoSubcapitulo"
        Me.tbCodigoSubcapitulo.Size = New System.Drawing.Size(47, 23)
        Me.tbCodigoSubcapitulo.TabIndex = 14
        Me.tbCodigoSubcapitulo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(42, 189)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Código"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 134)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(79, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Subcapítulos"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(27, 157)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(487, 13)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "Introduzca la posición correspondiente a las celdas que contienen los campos del " & _
            "primer subcapítulo."
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.Location = New System.Drawing.Point(417, 278)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(80, 30)
        Me.btContinuar.TabIndex = 19
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(338, 278)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(73, 30)
        Me.btCancelar.TabIndex = 20
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btEliminarDatos
        '
        Me.btEliminarDatos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btEliminarDatos.Location = New System.Drawing.Point(15, 278)
        Me.btEliminarDatos.Name = "btEliminarDatos"
        Me.btEliminarDatos.Size = New System.Drawing.Size(134, 30)
        Me.btEliminarDatos.TabIndex = 21
        Me.btEliminarDatos.Text = "Eliminar datos anteriores"
        Me.btEliminarDatos.UseVisualStyleBackColor = True
        '
        'frmExcel_Capitulos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(541, 316)
        Me.Controls.Add(Me.btEliminarDatos)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.tbImporteSubcapitulo)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbTextoSubcapitulo)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.tbCodigoSubcapitulo)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.tbImporteCapitulo)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbTextoCapitulo)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbCodigoCapitulo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExcel_Capitulos"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Introduzca las celdas muestra"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbCodigoCapitulo As System.Windows.Forms.TextBox
    Friend WithEvents tbTextoCapitulo As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbImporteCapitulo As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbImporteSubcapitulo As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbTextoSubcapitulo As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tbCodigoSubcapitulo As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btEliminarDatos As System.Windows.Forms.Button
End Class
