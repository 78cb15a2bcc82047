<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExcel_Mediciones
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExcel_Mediciones))
        Me.tbAnchura = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbParcial = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbAltura = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbComentario = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbLongitud = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbUnidades = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btAtras = New System.Windows.Forms.Button()
        Me.btContinuar = New System.Windows.Forms.Button()
        Me.btConfigurar = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btEliminarDatos = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'tbAnchura
        '
        Me.tbAnchura.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbAnchura.Location = New System.Drawing.Point(132, 108)
        Me.tbAnchura.Name = "tbAnchura"
        Me.tbAnchura.Size = New System.Drawing.Size(47, 23)
        Me.tbAnchura.TabIndex = 26
        Me.tbAnchura.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(79, 111)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Anchura"
        '
        'tbParcial
        '
        Me.tbParcial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbParcial.Location = New System.Drawing.Point(393, 108)
        Me.tbParcial.Name = "tbParcial"
        Me.tbParcial.Size = New System.Drawing.Size(47, 23)
        Me.tbParcial.TabIndex = 30
        Me.tbParcial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(349, 111)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Parcial"
        '
        'tbAltura
        '
        Me.tbAltura.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbAltura.Location = New System.Drawing.Point(260, 108)
        Me.tbAltura.Name = "tbAltura"
        Me.tbAltura.Size = New System.Drawing.Size(47, 23)
        Me.tbAltura.TabIndex = 28
        Me.tbAltura.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(218, 111)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(36, 13)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "Altura"
        '
        'tbComentario
        '
        Me.tbComentario.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbComentario.Location = New System.Drawing.Point(132, 67)
        Me.tbComentario.Name = "tbComentario"
        Me.tbComentario.Size = New System.Drawing.Size(47, 23)
        Me.tbComentario.TabIndex = 20
        Me.tbComentario.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(64, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "Comentario"
        '
        'tbLongitud
        '
        Me.tbLongitud.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbLongitud.Location = New System.Drawing.Point(393, 67)
        Me.tbLongitud.Name = "tbLongitud"
        Me.tbLongitud.Size = New System.Drawing.Size(47, 23)
        Me.tbLongitud.TabIndex = 24
        Me.tbLongitud.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(339, 70)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 13)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Longitud"
        '
        'tbUnidades
        '
        Me.tbUnidades.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbUnidades.Location = New System.Drawing.Point(260, 67)
        Me.tbUnidades.Name = "tbUnidades"
        Me.tbUnidades.Size = New System.Drawing.Size(47, 23)
        Me.tbUnidades.TabIndex = 22
        Me.tbUnidades.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(203, 70)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Unidades"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 13)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Lineas de medición"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(470, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Introduzca la posición correspondiente a las celdas que contienen los campos de l" & _
            "a primera línea."
        '
        'btAtras
        '
        Me.btAtras.Image = CType(resources.GetObject("btAtras.Image"), System.Drawing.Image)
        Me.btAtras.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAtras.Location = New System.Drawing.Point(282, 274)
        Me.btAtras.Name = "btAtras"
        Me.btAtras.Size = New System.Drawing.Size(60, 30)
        Me.btAtras.TabIndex = 44
        Me.btAtras.Text = "Atrás"
        Me.btAtras.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAtras.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Location = New System.Drawing.Point(348, 274)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(158, 30)
        Me.btContinuar.TabIndex = 43
        Me.btContinuar.Text = "Comenzar importación"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btConfigurar
        '
        Me.btConfigurar.Location = New System.Drawing.Point(15, 274)
        Me.btConfigurar.Name = "btConfigurar"
        Me.btConfigurar.Size = New System.Drawing.Size(146, 30)
        Me.btConfigurar.TabIndex = 47
        Me.btConfigurar.Text = "Configuración avanzada..."
        Me.btConfigurar.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(27, 199)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(477, 13)
        Me.Label6.TabIndex = 49
        Me.Label6.Text = "Si algún campo no aparece en el presupuesto en Excel debe dejar vacía la casilla " & _
            "correspondiente."
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 178)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 13)
        Me.Label10.TabIndex = 48
        Me.Label10.Text = "AYUDA"
        '
        'btEliminarDatos
        '
        Me.btEliminarDatos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btEliminarDatos.Location = New System.Drawing.Point(15, 137)
        Me.btEliminarDatos.Name = "btEliminarDatos"
        Me.btEliminarDatos.Size = New System.Drawing.Size(182, 26)
        Me.btEliminarDatos.TabIndex = 50
        Me.btEliminarDatos.Text = "Eliminar datos anteriores"
        Me.btEliminarDatos.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(27, 214)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(450, 13)
        Me.Label11.TabIndex = 51
        Me.Label11.Text = "Al comenzar la importación deberá habilitar las macros para permitir la ejecución" & _
            " del proceso."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(27, 229)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(371, 13)
        Me.Label12.TabIndex = 52
        Me.Label12.Text = "El programa le avisará si encuentra diferencias en los resultados esperados."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(27, 244)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(479, 13)
        Me.Label13.TabIndex = 53
        Me.Label13.Text = "Consulte la configuración avanzada para encontrar ayuda sobre como solventar esta" & _
            "s diferencias."
        '
        'frmExcel_Mediciones
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(541, 316)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.btEliminarDatos)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.btConfigurar)
        Me.Controls.Add(Me.btAtras)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.tbAnchura)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbParcial)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbAltura)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbComentario)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbLongitud)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbUnidades)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExcel_Mediciones"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Introduzca las celdas muestra"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbAnchura As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbParcial As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbAltura As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbComentario As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbLongitud As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbUnidades As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btAtras As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btConfigurar As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btEliminarDatos As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
End Class
