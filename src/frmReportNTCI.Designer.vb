<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportNTCI
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportNTCI))
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.tbFecha = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbNumeroPresupuesto = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.btBorrarCliente = New System.Windows.Forms.Button
        Me.tbDatosCliente = New System.Windows.Forms.TextBox
        Me.cbCliente = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.tbFormaPago = New System.Windows.Forms.TextBox
        Me.tbRetencion = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.tbIC = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.tbNotas = New System.Windows.Forms.TextBox
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tbFecha)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Controls.Add(Me.tbNumeroPresupuesto)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(393, 70)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Cabecera"
        '
        'tbFecha
        '
        Me.tbFecha.Location = New System.Drawing.Point(201, 32)
        Me.tbFecha.Name = "tbFecha"
        Me.tbFecha.Size = New System.Drawing.Size(178, 20)
        Me.tbFecha.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(212, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Fecha"
        '
        'tbNumeroPresupuesto
        '
        Me.tbNumeroPresupuesto.Location = New System.Drawing.Point(6, 32)
        Me.tbNumeroPresupuesto.Name = "tbNumeroPresupuesto"
        Me.tbNumeroPresupuesto.Size = New System.Drawing.Size(178, 20)
        Me.tbNumeroPresupuesto.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Número presupuesto"
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.Location = New System.Drawing.Point(547, 366)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 30)
        Me.btContinuar.TabIndex = 9
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(458, 366)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(70, 30)
        Me.btCancelar.TabIndex = 8
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Controls.Add(Me.btBorrarCliente)
        Me.GroupBox4.Controls.Add(Me.tbDatosCliente)
        Me.GroupBox4.Controls.Add(Me.cbCliente)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 88)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(393, 128)
        Me.GroupBox4.TabIndex = 74
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Datos cliente"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(15, 22)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(39, 13)
        Me.Label20.TabIndex = 19
        Me.Label20.Text = "Cliente"
        '
        'btBorrarCliente
        '
        Me.btBorrarCliente.Image = CType(resources.GetObject("btBorrarCliente.Image"), System.Drawing.Image)
        Me.btBorrarCliente.Location = New System.Drawing.Point(358, 19)
        Me.btBorrarCliente.Name = "btBorrarCliente"
        Me.btBorrarCliente.Size = New System.Drawing.Size(21, 21)
        Me.btBorrarCliente.TabIndex = 3
        Me.btBorrarCliente.UseVisualStyleBackColor = True
        '
        'tbDatosCliente
        '
        Me.tbDatosCliente.Location = New System.Drawing.Point(15, 46)
        Me.tbDatosCliente.Multiline = True
        Me.tbDatosCliente.Name = "tbDatosCliente"
        Me.tbDatosCliente.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbDatosCliente.Size = New System.Drawing.Size(364, 76)
        Me.tbDatosCliente.TabIndex = 2
        '
        'cbCliente
        '
        Me.cbCliente.FormattingEnabled = True
        Me.cbCliente.Location = New System.Drawing.Point(57, 19)
        Me.cbCliente.Name = "cbCliente"
        Me.cbCliente.Size = New System.Drawing.Size(295, 21)
        Me.cbCliente.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label23)
        Me.GroupBox1.Controls.Add(Me.tbFormaPago)
        Me.GroupBox1.Controls.Add(Me.tbRetencion)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.tbIC)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 222)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(393, 129)
        Me.GroupBox1.TabIndex = 75
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Importes y forma de pago"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(225, 100)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(15, 13)
        Me.Label25.TabIndex = 81
        Me.Label25.Text = "%"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Forma de pago"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(21, 100)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(130, 13)
        Me.Label23.TabIndex = 80
        Me.Label23.Text = "Retención según contrato"
        '
        'tbFormaPago
        '
        Me.tbFormaPago.Location = New System.Drawing.Point(105, 22)
        Me.tbFormaPago.Multiline = True
        Me.tbFormaPago.Name = "tbFormaPago"
        Me.tbFormaPago.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbFormaPago.Size = New System.Drawing.Size(265, 40)
        Me.tbFormaPago.TabIndex = 2
        '
        'tbRetencion
        '
        Me.tbRetencion.Location = New System.Drawing.Point(182, 97)
        Me.tbRetencion.Name = "tbRetencion"
        Me.tbRetencion.Size = New System.Drawing.Size(42, 20)
        Me.tbRetencion.TabIndex = 77
        Me.tbRetencion.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(21, 74)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(81, 13)
        Me.Label14.TabIndex = 79
        Me.Label14.Text = "IVA de contrata"
        '
        'tbIC
        '
        Me.tbIC.Location = New System.Drawing.Point(182, 71)
        Me.tbIC.Name = "tbIC"
        Me.tbIC.Size = New System.Drawing.Size(42, 20)
        Me.tbIC.TabIndex = 76
        Me.tbIC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(225, 74)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(15, 13)
        Me.Label7.TabIndex = 78
        Me.Label7.Text = "%"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tbNotas)
        Me.GroupBox2.Location = New System.Drawing.Point(411, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(252, 339)
        Me.GroupBox2.TabIndex = 76
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Notas"
        '
        'tbNotas
        '
        Me.tbNotas.Location = New System.Drawing.Point(6, 19)
        Me.tbNotas.Multiline = True
        Me.tbNotas.Name = "tbNotas"
        Me.tbNotas.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbNotas.Size = New System.Drawing.Size(240, 304)
        Me.tbNotas.TabIndex = 3
        '
        'frmReportNTCI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(675, 408)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.GroupBox5)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportNTCI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones del listado NTCI"
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents tbNumeroPresupuesto As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbFecha As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents btBorrarCliente As System.Windows.Forms.Button
    Friend WithEvents tbDatosCliente As System.Windows.Forms.TextBox
    Friend WithEvents cbCliente As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbFormaPago As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents tbRetencion As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tbIC As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tbNotas As System.Windows.Forms.TextBox
End Class
