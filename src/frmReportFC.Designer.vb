<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportFC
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbFactura = New System.Windows.Forms.GroupBox
        Me.LabelA1 = New System.Windows.Forms.Label
        Me.tbNumero = New System.Windows.Forms.TextBox
        Me.LabelA2 = New System.Windows.Forms.Label
        Me.tbFechaFactura = New System.Windows.Forms.TextBox
        Me.LabelA3 = New System.Windows.Forms.Label
        Me.tbReferencia = New System.Windows.Forms.TextBox
        Me.LabelA4 = New System.Windows.Forms.Label
        Me.tbCliente = New System.Windows.Forms.TextBox
        Me.LabelA5 = New System.Windows.Forms.Label
        Me.tbAsunto = New System.Windows.Forms.TextBox
        Me.LabelA6 = New System.Windows.Forms.Label
        Me.tbTipoObra = New System.Windows.Forms.TextBox
        Me.LabelA7 = New System.Windows.Forms.Label
        Me.tbEmplazamiento = New System.Windows.Forms.TextBox
        Me.LabelA8 = New System.Windows.Forms.Label
        Me.tbFormaPago = New System.Windows.Forms.TextBox
        Me.LabelA9 = New System.Windows.Forms.Label
        Me.tbPiePagina = New System.Windows.Forms.TextBox
        Me.gbOpciones = New System.Windows.Forms.GroupBox
        Me.cbTotalEnLetra = New System.Windows.Forms.CheckBox
        Me.gbDatos = New System.Windows.Forms.GroupBox
        Me.LabelB1 = New System.Windows.Forms.Label
        Me.tbDatosEmisor = New System.Windows.Forms.TextBox
        Me.LabelB2 = New System.Windows.Forms.Label
        Me.tbDatosCliente = New System.Windows.Forms.TextBox
        Me.LabelB3 = New System.Windows.Forms.Label
        Me.tbNotaSuperior = New System.Windows.Forms.TextBox
        Me.LabelB4 = New System.Windows.Forms.Label
        Me.tbNotaInferior = New System.Windows.Forms.TextBox
        Me.cbLogotipo = New System.Windows.Forms.CheckBox
        Me.btConfigurarLogo = New System.Windows.Forms.Button
        Me.btMargenes = New System.Windows.Forms.Button
        Me.btContinuar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btVolver = New System.Windows.Forms.Button
        Me.gbFactura.SuspendLayout()
        Me.gbOpciones.SuspendLayout()
        Me.gbDatos.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbFactura
        '
        Me.gbFactura.Controls.Add(Me.LabelA1)
        Me.gbFactura.Controls.Add(Me.tbNumero)
        Me.gbFactura.Controls.Add(Me.LabelA2)
        Me.gbFactura.Controls.Add(Me.tbFechaFactura)
        Me.gbFactura.Controls.Add(Me.LabelA3)
        Me.gbFactura.Controls.Add(Me.tbReferencia)
        Me.gbFactura.Controls.Add(Me.LabelA4)
        Me.gbFactura.Controls.Add(Me.tbCliente)
        Me.gbFactura.Controls.Add(Me.LabelA5)
        Me.gbFactura.Controls.Add(Me.tbAsunto)
        Me.gbFactura.Controls.Add(Me.LabelA6)
        Me.gbFactura.Controls.Add(Me.tbTipoObra)
        Me.gbFactura.Controls.Add(Me.LabelA7)
        Me.gbFactura.Controls.Add(Me.tbEmplazamiento)
        Me.gbFactura.Controls.Add(Me.LabelA8)
        Me.gbFactura.Controls.Add(Me.tbFormaPago)
        Me.gbFactura.Controls.Add(Me.LabelA9)
        Me.gbFactura.Controls.Add(Me.tbPiePagina)
        Me.gbFactura.Location = New System.Drawing.Point(12, 8)
        Me.gbFactura.Name = "gbFactura"
        Me.gbFactura.Size = New System.Drawing.Size(268, 236)
        Me.gbFactura.TabIndex = 0
        Me.gbFactura.Text = "Factura"
        Me.gbFactura.TabStop = False
        '
        'LabelA1
        '
        Me.LabelA1.AutoSize = True
        Me.LabelA1.Location = New System.Drawing.Point(10, 21)
        Me.LabelA1.Name = "LabelA1"
        Me.LabelA1.Size = New System.Drawing.Size(80, 13)
        Me.LabelA1.TabIndex = 1
        Me.LabelA1.Text = "Factura nº"
        '
        'tbNumero
        '
        Me.tbNumero.Location = New System.Drawing.Point(95, 18)
        Me.tbNumero.Name = "tbNumero"
        Me.tbNumero.Size = New System.Drawing.Size(161, 20)
        Me.tbNumero.TabIndex = 2
        '
        'LabelA2
        '
        Me.LabelA2.AutoSize = True
        Me.LabelA2.Location = New System.Drawing.Point(10, 45)
        Me.LabelA2.Name = "LabelA2"
        Me.LabelA2.Size = New System.Drawing.Size(80, 13)
        Me.LabelA2.TabIndex = 3
        Me.LabelA2.Text = "Fecha"
        '
        'tbFechaFactura
        '
        Me.tbFechaFactura.Location = New System.Drawing.Point(95, 42)
        Me.tbFechaFactura.Name = "tbFechaFactura"
        Me.tbFechaFactura.Size = New System.Drawing.Size(161, 20)
        Me.tbFechaFactura.TabIndex = 4
        '
        'LabelA3
        '
        Me.LabelA3.AutoSize = True
        Me.LabelA3.Location = New System.Drawing.Point(10, 69)
        Me.LabelA3.Name = "LabelA3"
        Me.LabelA3.Size = New System.Drawing.Size(80, 13)
        Me.LabelA3.TabIndex = 5
        Me.LabelA3.Text = "Referencia"
        '
        'tbReferencia
        '
        Me.tbReferencia.Location = New System.Drawing.Point(95, 66)
        Me.tbReferencia.Name = "tbReferencia"
        Me.tbReferencia.Size = New System.Drawing.Size(161, 20)
        Me.tbReferencia.TabIndex = 6
        '
        'LabelA4
        '
        Me.LabelA4.AutoSize = True
        Me.LabelA4.Location = New System.Drawing.Point(10, 93)
        Me.LabelA4.Name = "LabelA4"
        Me.LabelA4.Size = New System.Drawing.Size(80, 13)
        Me.LabelA4.TabIndex = 7
        Me.LabelA4.Text = "Cliente"
        '
        'tbCliente
        '
        Me.tbCliente.Location = New System.Drawing.Point(95, 90)
        Me.tbCliente.Name = "tbCliente"
        Me.tbCliente.Size = New System.Drawing.Size(161, 20)
        Me.tbCliente.TabIndex = 8
        '
        'LabelA5
        '
        Me.LabelA5.AutoSize = True
        Me.LabelA5.Location = New System.Drawing.Point(10, 117)
        Me.LabelA5.Name = "LabelA5"
        Me.LabelA5.Size = New System.Drawing.Size(80, 13)
        Me.LabelA5.TabIndex = 9
        Me.LabelA5.Text = "Asunto"
        '
        'tbAsunto
        '
        Me.tbAsunto.Location = New System.Drawing.Point(95, 114)
        Me.tbAsunto.Name = "tbAsunto"
        Me.tbAsunto.Size = New System.Drawing.Size(161, 20)
        Me.tbAsunto.TabIndex = 10
        '
        'LabelA6
        '
        Me.LabelA6.AutoSize = True
        Me.LabelA6.Location = New System.Drawing.Point(10, 141)
        Me.LabelA6.Name = "LabelA6"
        Me.LabelA6.Size = New System.Drawing.Size(80, 13)
        Me.LabelA6.TabIndex = 11
        Me.LabelA6.Text = "Tipo de obra"
        '
        'tbTipoObra
        '
        Me.tbTipoObra.Location = New System.Drawing.Point(95, 138)
        Me.tbTipoObra.Name = "tbTipoObra"
        Me.tbTipoObra.Size = New System.Drawing.Size(161, 20)
        Me.tbTipoObra.TabIndex = 12
        '
        'LabelA7
        '
        Me.LabelA7.AutoSize = True
        Me.LabelA7.Location = New System.Drawing.Point(10, 165)
        Me.LabelA7.Name = "LabelA7"
        Me.LabelA7.Size = New System.Drawing.Size(80, 13)
        Me.LabelA7.TabIndex = 13
        Me.LabelA7.Text = "Emplazamiento"
        '
        'tbEmplazamiento
        '
        Me.tbEmplazamiento.Location = New System.Drawing.Point(95, 162)
        Me.tbEmplazamiento.Name = "tbEmplazamiento"
        Me.tbEmplazamiento.Size = New System.Drawing.Size(161, 20)
        Me.tbEmplazamiento.TabIndex = 14
        '
        'LabelA8
        '
        Me.LabelA8.AutoSize = True
        Me.LabelA8.Location = New System.Drawing.Point(10, 189)
        Me.LabelA8.Name = "LabelA8"
        Me.LabelA8.Size = New System.Drawing.Size(80, 13)
        Me.LabelA8.TabIndex = 15
        Me.LabelA8.Text = "Forma de pago"
        '
        'tbFormaPago
        '
        Me.tbFormaPago.Location = New System.Drawing.Point(95, 186)
        Me.tbFormaPago.Name = "tbFormaPago"
        Me.tbFormaPago.Size = New System.Drawing.Size(161, 20)
        Me.tbFormaPago.TabIndex = 16
        '
        'LabelA9
        '
        Me.LabelA9.AutoSize = True
        Me.LabelA9.Location = New System.Drawing.Point(10, 213)
        Me.LabelA9.Name = "LabelA9"
        Me.LabelA9.Size = New System.Drawing.Size(80, 13)
        Me.LabelA9.TabIndex = 17
        Me.LabelA9.Text = "Pie de página"
        '
        'tbPiePagina
        '
        Me.tbPiePagina.Location = New System.Drawing.Point(95, 210)
        Me.tbPiePagina.Name = "tbPiePagina"
        Me.tbPiePagina.Size = New System.Drawing.Size(161, 20)
        Me.tbPiePagina.TabIndex = 18
        '
        'gbOpciones
        '
        Me.gbOpciones.Controls.Add(Me.cbTotalEnLetra)
        Me.gbOpciones.Location = New System.Drawing.Point(12, 250)
        Me.gbOpciones.Name = "gbOpciones"
        Me.gbOpciones.Size = New System.Drawing.Size(268, 42)
        Me.gbOpciones.TabIndex = 19
        Me.gbOpciones.Text = "Opciones"
        Me.gbOpciones.TabStop = False
        '
        'cbTotalEnLetra
        '
        Me.cbTotalEnLetra.AutoSize = True
        Me.cbTotalEnLetra.Location = New System.Drawing.Point(12, 18)
        Me.cbTotalEnLetra.Name = "cbTotalEnLetra"
        Me.cbTotalEnLetra.Size = New System.Drawing.Size(244, 17)
        Me.cbTotalEnLetra.TabIndex = 20
        Me.cbTotalEnLetra.Text = "Incluir total en letra"
        Me.cbTotalEnLetra.UseVisualStyleBackColor = True
        '
        'gbDatos
        '
        Me.gbDatos.Controls.Add(Me.LabelB1)
        Me.gbDatos.Controls.Add(Me.tbDatosEmisor)
        Me.gbDatos.Controls.Add(Me.LabelB2)
        Me.gbDatos.Controls.Add(Me.tbDatosCliente)
        Me.gbDatos.Controls.Add(Me.LabelB3)
        Me.gbDatos.Controls.Add(Me.tbNotaSuperior)
        Me.gbDatos.Controls.Add(Me.LabelB4)
        Me.gbDatos.Controls.Add(Me.tbNotaInferior)
        Me.gbDatos.Location = New System.Drawing.Point(290, 8)
        Me.gbDatos.Name = "gbDatos"
        Me.gbDatos.Size = New System.Drawing.Size(268, 292)
        Me.gbDatos.TabIndex = 21
        Me.gbDatos.Text = "Datos"
        Me.gbDatos.TabStop = False
        '
        'LabelB1
        '
        Me.LabelB1.AutoSize = True
        Me.LabelB1.Location = New System.Drawing.Point(10, 16)
        Me.LabelB1.Name = "LabelB1"
        Me.LabelB1.Size = New System.Drawing.Size(150, 13)
        Me.LabelB1.TabIndex = 22
        Me.LabelB1.Text = "Datos del emisor"
        '
        'tbDatosEmisor
        '
        Me.tbDatosEmisor.Location = New System.Drawing.Point(12, 31)
        Me.tbDatosEmisor.Name = "tbDatosEmisor"
        Me.tbDatosEmisor.Size = New System.Drawing.Size(244, 48)
        Me.tbDatosEmisor.TabIndex = 23
        Me.tbDatosEmisor.Multiline = True
        Me.tbDatosEmisor.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'LabelB2
        '
        Me.LabelB2.AutoSize = True
        Me.LabelB2.Location = New System.Drawing.Point(10, 84)
        Me.LabelB2.Name = "LabelB2"
        Me.LabelB2.Size = New System.Drawing.Size(150, 13)
        Me.LabelB2.TabIndex = 24
        Me.LabelB2.Text = "Datos del cliente"
        '
        'tbDatosCliente
        '
        Me.tbDatosCliente.Location = New System.Drawing.Point(12, 99)
        Me.tbDatosCliente.Name = "tbDatosCliente"
        Me.tbDatosCliente.Size = New System.Drawing.Size(244, 48)
        Me.tbDatosCliente.TabIndex = 25
        Me.tbDatosCliente.Multiline = True
        Me.tbDatosCliente.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'LabelB3
        '
        Me.LabelB3.AutoSize = True
        Me.LabelB3.Location = New System.Drawing.Point(10, 152)
        Me.LabelB3.Name = "LabelB3"
        Me.LabelB3.Size = New System.Drawing.Size(150, 13)
        Me.LabelB3.TabIndex = 26
        Me.LabelB3.Text = "Nota superior"
        '
        'tbNotaSuperior
        '
        Me.tbNotaSuperior.Location = New System.Drawing.Point(12, 167)
        Me.tbNotaSuperior.Name = "tbNotaSuperior"
        Me.tbNotaSuperior.Size = New System.Drawing.Size(244, 48)
        Me.tbNotaSuperior.TabIndex = 27
        Me.tbNotaSuperior.Multiline = True
        Me.tbNotaSuperior.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'LabelB4
        '
        Me.LabelB4.AutoSize = True
        Me.LabelB4.Location = New System.Drawing.Point(10, 220)
        Me.LabelB4.Name = "LabelB4"
        Me.LabelB4.Size = New System.Drawing.Size(150, 13)
        Me.LabelB4.TabIndex = 28
        Me.LabelB4.Text = "Nota inferior"
        '
        'tbNotaInferior
        '
        Me.tbNotaInferior.Location = New System.Drawing.Point(12, 235)
        Me.tbNotaInferior.Name = "tbNotaInferior"
        Me.tbNotaInferior.Size = New System.Drawing.Size(244, 48)
        Me.tbNotaInferior.TabIndex = 29
        Me.tbNotaInferior.Multiline = True
        Me.tbNotaInferior.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'cbLogotipo
        '
        Me.cbLogotipo.AutoSize = True
        Me.cbLogotipo.Location = New System.Drawing.Point(12, 314)
        Me.cbLogotipo.Name = "cbLogotipo"
        Me.cbLogotipo.Size = New System.Drawing.Size(100, 17)
        Me.cbLogotipo.TabIndex = 30
        Me.cbLogotipo.Text = "Incluir logotipo"
        Me.cbLogotipo.UseVisualStyleBackColor = True
        '
        'btConfigurarLogo
        '
        Me.btConfigurarLogo.Location = New System.Drawing.Point(116, 310)
        Me.btConfigurarLogo.Name = "btConfigurarLogo"
        Me.btConfigurarLogo.Size = New System.Drawing.Size(80, 25)
        Me.btConfigurarLogo.TabIndex = 31
        Me.btConfigurarLogo.Text = "Logotipo ..."
        Me.btConfigurarLogo.UseVisualStyleBackColor = True
        '
        'btMargenes
        '
        Me.btMargenes.Location = New System.Drawing.Point(202, 310)
        Me.btMargenes.Name = "btMargenes"
        Me.btMargenes.Size = New System.Drawing.Size(80, 25)
        Me.btMargenes.TabIndex = 32
        Me.btMargenes.Text = "Márgenes ..."
        Me.btMargenes.UseVisualStyleBackColor = True
        '
        'btContinuar
        '
        Me.btContinuar.Location = New System.Drawing.Point(468, 310)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(90, 25)
        Me.btContinuar.TabIndex = 33
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(372, 310)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(90, 25)
        Me.btCancelar.TabIndex = 34
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btVolver
        '
        Me.btVolver.Location = New System.Drawing.Point(276, 310)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(90, 25)
        Me.btVolver.TabIndex = 35
        Me.btVolver.Text = "<< Volver"
        Me.btVolver.UseVisualStyleBackColor = True
        '
        'frmReportFC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 347)
        Me.Controls.Add(Me.gbFactura)
        Me.Controls.Add(Me.gbOpciones)
        Me.Controls.Add(Me.gbDatos)
        Me.Controls.Add(Me.cbLogotipo)
        Me.Controls.Add(Me.btConfigurarLogo)
        Me.Controls.Add(Me.btMargenes)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btVolver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportFC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Factura de la última certificación"
        Me.gbFactura.ResumeLayout(False)
        Me.gbFactura.PerformLayout()
        Me.gbOpciones.ResumeLayout(False)
        Me.gbOpciones.PerformLayout()
        Me.gbDatos.ResumeLayout(False)
        Me.gbDatos.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbFactura As System.Windows.Forms.GroupBox
    Friend WithEvents LabelA1 As System.Windows.Forms.Label
    Friend WithEvents tbNumero As System.Windows.Forms.TextBox
    Friend WithEvents LabelA2 As System.Windows.Forms.Label
    Friend WithEvents tbFechaFactura As System.Windows.Forms.TextBox
    Friend WithEvents LabelA3 As System.Windows.Forms.Label
    Friend WithEvents tbReferencia As System.Windows.Forms.TextBox
    Friend WithEvents LabelA4 As System.Windows.Forms.Label
    Friend WithEvents tbCliente As System.Windows.Forms.TextBox
    Friend WithEvents LabelA5 As System.Windows.Forms.Label
    Friend WithEvents tbAsunto As System.Windows.Forms.TextBox
    Friend WithEvents LabelA6 As System.Windows.Forms.Label
    Friend WithEvents tbTipoObra As System.Windows.Forms.TextBox
    Friend WithEvents LabelA7 As System.Windows.Forms.Label
    Friend WithEvents tbEmplazamiento As System.Windows.Forms.TextBox
    Friend WithEvents LabelA8 As System.Windows.Forms.Label
    Friend WithEvents tbFormaPago As System.Windows.Forms.TextBox
    Friend WithEvents LabelA9 As System.Windows.Forms.Label
    Friend WithEvents tbPiePagina As System.Windows.Forms.TextBox
    Friend WithEvents gbOpciones As System.Windows.Forms.GroupBox
    Friend WithEvents cbTotalEnLetra As System.Windows.Forms.CheckBox
    Friend WithEvents gbDatos As System.Windows.Forms.GroupBox
    Friend WithEvents LabelB1 As System.Windows.Forms.Label
    Friend WithEvents tbDatosEmisor As System.Windows.Forms.TextBox
    Friend WithEvents LabelB2 As System.Windows.Forms.Label
    Friend WithEvents tbDatosCliente As System.Windows.Forms.TextBox
    Friend WithEvents LabelB3 As System.Windows.Forms.Label
    Friend WithEvents tbNotaSuperior As System.Windows.Forms.TextBox
    Friend WithEvents LabelB4 As System.Windows.Forms.Label
    Friend WithEvents tbNotaInferior As System.Windows.Forms.TextBox
    Friend WithEvents cbLogotipo As System.Windows.Forms.CheckBox
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button
    Friend WithEvents btMargenes As System.Windows.Forms.Button
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btVolver As System.Windows.Forms.Button
End Class
