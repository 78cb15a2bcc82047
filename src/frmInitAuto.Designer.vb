<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInitAuto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInitAuto))
        Me.gbInstrucciones = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btPruebas = New System.Windows.Forms.Button
        Me.btContinuar = New System.Windows.Forms.Button
        Me.gbDatosUsuario = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.gbAutomaticos = New System.Windows.Forms.GroupBox
        Me.btConsultar = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.gbInstrucciones.SuspendLayout()
        Me.gbDatosUsuario.SuspendLayout()
        Me.gbAutomaticos.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbInstrucciones
        '
        Me.gbInstrucciones.Controls.Add(Me.Label6)
        Me.gbInstrucciones.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbInstrucciones.Location = New System.Drawing.Point(12, 179)
        Me.gbInstrucciones.Name = "gbInstrucciones"
        Me.gbInstrucciones.Size = New System.Drawing.Size(554, 67)
        Me.gbInstrucciones.TabIndex = 0
        Me.gbInstrucciones.TabStop = False
        Me.gbInstrucciones.Text = "Instrucciones"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(18, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(514, 47)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = resources.GetString("Label6.Text")
        '
        'btPruebas
        '
        Me.btPruebas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btPruebas.Location = New System.Drawing.Point(12, 252)
        Me.btPruebas.Name = "btPruebas"
        Me.btPruebas.Size = New System.Drawing.Size(137, 30)
        Me.btPruebas.TabIndex = 10
        Me.btPruebas.Text = "Pruebas desarrollo"
        Me.btPruebas.UseVisualStyleBackColor = True
        Me.btPruebas.Visible = False
        '
        'btContinuar
        '
        Me.btContinuar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btContinuar.Image = CType(resources.GetObject("btContinuar.Image"), System.Drawing.Image)
        Me.btContinuar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btContinuar.Location = New System.Drawing.Point(474, 252)
        Me.btContinuar.Name = "btContinuar"
        Me.btContinuar.Size = New System.Drawing.Size(85, 30)
        Me.btContinuar.TabIndex = 9
        Me.btContinuar.Text = "Continuar"
        Me.btContinuar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btContinuar.UseVisualStyleBackColor = True
        '
        'gbDatosUsuario
        '
        Me.gbDatosUsuario.Controls.Add(Me.Label3)
        Me.gbDatosUsuario.Controls.Add(Me.Label2)
        Me.gbDatosUsuario.Controls.Add(Me.Label1)
        Me.gbDatosUsuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDatosUsuario.Location = New System.Drawing.Point(12, 4)
        Me.gbDatosUsuario.Name = "gbDatosUsuario"
        Me.gbDatosUsuario.Size = New System.Drawing.Size(554, 94)
        Me.gbDatosUsuario.TabIndex = 1
        Me.gbDatosUsuario.TabStop = False
        Me.gbDatosUsuario.Text = "Requisitos"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(18, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(506, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "   Deberá ser usuario de la última versión del programa para realizar su generació" & _
            "n."
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label2.Location = New System.Drawing.Point(18, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(529, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "   La generación se realiza en nuestros servidores de forma gratuita (según dispon" & _
            "ibilidad)."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(18, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(506, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "   Para generar un presupuesto automático deberá estar conectado a internet."
        '
        'gbAutomaticos
        '
        Me.gbAutomaticos.Controls.Add(Me.btConsultar)
        Me.gbAutomaticos.Controls.Add(Me.Label7)
        Me.gbAutomaticos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbAutomaticos.Location = New System.Drawing.Point(12, 104)
        Me.gbAutomaticos.Name = "gbAutomaticos"
        Me.gbAutomaticos.Size = New System.Drawing.Size(554, 69)
        Me.gbAutomaticos.TabIndex = 2
        Me.gbAutomaticos.TabStop = False
        Me.gbAutomaticos.Text = "Automáticos desarrollados"
        '
        'btConsultar
        '
        Me.btConsultar.Image = CType(resources.GetObject("btConsultar.Image"), System.Drawing.Image)
        Me.btConsultar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btConsultar.Location = New System.Drawing.Point(465, 25)
        Me.btConsultar.Name = "btConsultar"
        Me.btConsultar.Size = New System.Drawing.Size(82, 30)
        Me.btConsultar.TabIndex = 11
        Me.btConsultar.Text = "Consultar"
        Me.btConsultar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btConsultar.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(18, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(426, 46)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = resources.GetString("Label7.Text")
        '
        'frmInitAuto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(576, 294)
        Me.Controls.Add(Me.btContinuar)
        Me.Controls.Add(Me.btPruebas)
        Me.Controls.Add(Me.gbAutomaticos)
        Me.Controls.Add(Me.gbDatosUsuario)
        Me.Controls.Add(Me.gbInstrucciones)
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInitAuto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Nuevo presupuesto automático"
        Me.gbInstrucciones.ResumeLayout(False)
        Me.gbDatosUsuario.ResumeLayout(False)
        Me.gbAutomaticos.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbInstrucciones As System.Windows.Forms.GroupBox
    Friend WithEvents gbDatosUsuario As System.Windows.Forms.GroupBox
    Friend WithEvents gbAutomaticos As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btContinuar As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btConsultar As System.Windows.Forms.Button
    Friend WithEvents btPruebas As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
