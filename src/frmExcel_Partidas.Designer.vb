<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExcel_Partidas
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExcel_Partidas))
        Me.tbTextoLargo = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbTextoCorto = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbCodigo = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbUnidades = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbMedicion = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbImporte = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbPrecio = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.btAtras = New System.Windows.Forms.Button
        Me.btContinuar = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.btEliminarDatos = New System.Windows.Forms.Button
        Me.cbTieneDP = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'tbTextoLargo
        '
        Me.tbTextoLargo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbTextoLargo.Location = New System.Drawing.Point(458, 79)
        Me.tbTextoLargo.Name = "tbTextoLargo"
        Me.tbTextoLargo.Size = New System.Drawing.Size(47, 23)
        Me.tbTextoLargo.TabIndex = 18
        Me.tbTextoLargo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(390, 82)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "Texto largo"
        '
        'tbTextoCorto
        '
        Me.tbTextoCorto.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbTextoCorto.Location = New System.Drawing.Point(325, 79)
        Me.tbTextoCorto.Name = "tbTextoCorto"
        Me.tbTextoCorto.Size = New System.Drawing.Size(47, 23)
        Me.tbTextoCorto.TabIndex = 16
        Me.tbTextoCorto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(256, 82)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(63, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Texto corto"
        '
        'tbCodigo
        '
        Me.tbCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCodigo.Location = New System.Drawing.Point(86, 79)
        Me.tbCodigo.Name = "tbCodigo"
        Me.tbCodigo.Size = New System.Drawing.Size(47, 23)
        Me.tbCodigo.TabIndex = 14
        Me.tbCodigo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(40, 82)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Código"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Partidas"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(482, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Introduzca la posición correspondiente a las celdas que contienen los campos de l" & _
            "a primera partida."
        '
        'tbUnidades
        '
        Me.tbUnidades.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbUnidades.Location = New System.Drawing.Point(197, 79)
        Me.tbUnidades.Name = "tbUnidades"
        Me.tbUnidades.Size = New System.Drawing.Size(47, 23)
        Me.tbUnidades.TabIndex = 15
        Me.tbUnidades.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(140, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Unidades"
        '
        'tbMedicion
        '
        Me.tbMedicion.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMedicion.Location = New System.Drawing.Point(199, 117)
        Me.tbMedicion.Name = "tbMedicion"
        Me.tbMedicion.Size = New System.Drawing.Size(47, 23)
        Me.tbMedicion.TabIndex = 20
        Me.tbMedicion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(145, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Medición"
        '
        'tbImporte
        '
        Me.tbImporte.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbImporte.Location = New System.Drawing.Point(460, 117)
        Me.tbImporte.Name = "tbImporte"
        Me.tbImporte.Size = New System.Drawing.Size(47, 23)
        Me.tbImporte.TabIndex = 24
        Me.tbImporte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(409, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 13)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Importe"
        '
        'tbPrecio
        '
        Me.tbPrecio.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPrecio.Location = New System.Drawing.Point(327, 117)
        Me.tbPrecio.Name = "tbPrecio"
        Me.tbPrecio.Size = New System.Drawing.Size(47, 23)
        Me.tbPrecio.TabIndex = 22
        Me.tbPrecio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(285, 120)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(36, 13)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Precio"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(40, 218)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(498, 13)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "En caso de no aparecer el código, NORNEDOR creará uno en función de la fila donde " & _
            "comience la partida."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 160)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(41, 13)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "AYUDA"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(40, 201)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(360, 13)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "Es necesario que las partidas presenten alguno de los 4 primeros campos."
        '
        'btAtras
        '
        Me.btAtras.Image = CType(resources.GetObject("btAtras.Image"), System.Drawing.Image)
        Me.btAtras.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAtras.Location = New System.Drawing.Point(356, 278)
        Me.btAtras.Name = "btAtras"
        Me.btAtras.Size = New System.Drawing.Size(70, 30)
        Me.btAtras.TabIndex = 31
        Me.btAtras.Text = "Atrás "
        Me.btAtras.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAtras.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.Location = New System.Drawing.Point(432, 278)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(80, 30)
        Me.btContinuar.TabIndex = 30
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(40, 184)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(477, 13)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "Si algún campo no aparece en el presupuesto en Excel debe dejar vacía la casilla " & _
            "correspondiente."
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(40, 235)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(386, 13)
        Me.Label14.TabIndex = 34
        Me.Label14.Text = "Si el texto largo aparece en varias filas introduzca únicamente la primera celda." & _
            ""
        '
        'btEliminarDatos
        '
        Me.btEliminarDatos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btEliminarDatos.Location = New System.Drawing.Point(12, 278)
        Me.btEliminarDatos.Name = "btEliminarDatos"
        Me.btEliminarDatos.Size = New System.Drawing.Size(134, 30)
        Me.btEliminarDatos.TabIndex = 35
        Me.btEliminarDatos.Text = "Eliminar datos anteriores"
        Me.btEliminarDatos.UseVisualStyleBackColor = True
        '
        'cbTieneDP
        '
        Me.cbTieneDP.AutoSize = True
        Me.cbTieneDP.Location = New System.Drawing.Point(166, 286)
        Me.cbTieneDP.Name = "cbTieneDP"
        Me.cbTieneDP.Size = New System.Drawing.Size(174, 17)
        Me.cbTieneDP.TabIndex = 39
        Me.cbTieneDP.Text = "Tiene líneas de descomposición"
        Me.cbTieneDP.UseVisualStyleBackColor = True
        Me.cbTieneDP.Visible = False
        '
        'frmExcel_Partidas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(541, 316)
        Me.Controls.Add(Me.cbTieneDP)
        Me.Controls.Add(Me.btEliminarDatos)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.btAtras)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.tbMedicion)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbImporte)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbPrecio)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbUnidades)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbTextoLargo)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbTextoCorto)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbCodigo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExcel_Partidas"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Introduzca las celdas muestra"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbTextoLargo As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbTextoCorto As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbCodigo As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbUnidades As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbMedicion As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbImporte As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbPrecio As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btAtras As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btEliminarDatos As System.Windows.Forms.Button
    Friend WithEvents cbTieneDP As System.Windows.Forms.CheckBox
End Class
