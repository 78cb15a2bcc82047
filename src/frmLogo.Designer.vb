<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogo
    Inherits System.Windows.Forms.Form
#Region "Código generado por el Diseñador de Windows Forms "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub
    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbLogotipo = New System.Windows.Forms.GroupBox
        Me.btEliminarLogo = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btAceptar = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbEscala = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbAlineacion = New System.Windows.Forms.Label
        Me.cbAlignLogo = New System.Windows.Forms.ComboBox
        Me.ckLogoAll = New System.Windows.Forms.CheckBox
        Me.btDefinirLogo = New System.Windows.Forms.Button
        Me.pbLogo = New System.Windows.Forms.PictureBox
        Me.gbLogotipo.SuspendLayout()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbLogotipo
        '
        Me.gbLogotipo.Controls.Add(Me.btEliminarLogo)
        Me.gbLogotipo.Controls.Add(Me.btCancelar)
        Me.gbLogotipo.Controls.Add(Me.btAceptar)
        Me.gbLogotipo.Controls.Add(Me.Label2)
        Me.gbLogotipo.Controls.Add(Me.tbEscala)
        Me.gbLogotipo.Controls.Add(Me.Label1)
        Me.gbLogotipo.Controls.Add(Me.lbAlineacion)
        Me.gbLogotipo.Controls.Add(Me.cbAlignLogo)
        Me.gbLogotipo.Controls.Add(Me.ckLogoAll)
        Me.gbLogotipo.Controls.Add(Me.btDefinirLogo)
        Me.gbLogotipo.Controls.Add(Me.pbLogo)
        Me.gbLogotipo.Location = New System.Drawing.Point(12, 12)
        Me.gbLogotipo.Name = "gbLogotipo"
        Me.gbLogotipo.Size = New System.Drawing.Size(629, 294)
        Me.gbLogotipo.TabIndex = 10
        Me.gbLogotipo.TabStop = False
        Me.gbLogotipo.Text = "Logotipo"
        '
        'btEliminarLogo
        '
        Me.btEliminarLogo.Location = New System.Drawing.Point(328, 200)
        Me.btEliminarLogo.Name = "btEliminarLogo"
        Me.btEliminarLogo.Size = New System.Drawing.Size(79, 25)
        Me.btEliminarLogo.TabIndex = 22
        Me.btEliminarLogo.Text = "Eliminar logo"
        Me.btEliminarLogo.UseVisualStyleBackColor = True
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(531, 253)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(88, 25)
        Me.btCancelar.TabIndex = 21
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(432, 253)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(88, 25)
        Me.btAceptar.TabIndex = 20
        Me.btAceptar.Text = "Aceptar"
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(136, 233)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(18, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "%"
        '
        'tbEscala
        '
        Me.tbEscala.AcceptsReturn = True
        Me.tbEscala.BackColor = System.Drawing.SystemColors.Window
        Me.tbEscala.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbEscala.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbEscala.Location = New System.Drawing.Point(76, 230)
        Me.tbEscala.MaxLength = 0
        Me.tbEscala.Name = "tbEscala"
        Me.tbEscala.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbEscala.Size = New System.Drawing.Size(54, 21)
        Me.tbEscala.TabIndex = 18
        Me.tbEscala.Text = "100"
        Me.tbEscala.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 233)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Escala"
        '
        'lbAlineacion
        '
        Me.lbAlineacion.AutoSize = True
        Me.lbAlineacion.Location = New System.Drawing.Point(12, 206)
        Me.lbAlineacion.Name = "lbAlineacion"
        Me.lbAlineacion.Size = New System.Drawing.Size(55, 13)
        Me.lbAlineacion.TabIndex = 14
        Me.lbAlineacion.Text = "Alineación"
        '
        'cbAlignLogo
        '
        Me.cbAlignLogo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAlignLogo.FormattingEnabled = True
        Me.cbAlignLogo.Location = New System.Drawing.Point(76, 203)
        Me.cbAlignLogo.Name = "cbAlignLogo"
        Me.cbAlignLogo.Size = New System.Drawing.Size(111, 21)
        Me.cbAlignLogo.TabIndex = 13
        '
        'ckLogoAll
        '
        Me.ckLogoAll.AutoSize = True
        Me.ckLogoAll.Location = New System.Drawing.Point(6, 261)
        Me.ckLogoAll.Name = "ckLogoAll"
        Me.ckLogoAll.Size = New System.Drawing.Size(196, 17)
        Me.ckLogoAll.TabIndex = 12
        Me.ckLogoAll.Text = "Definir para todos los presupuestos"
        Me.ckLogoAll.UseVisualStyleBackColor = True
        '
        'btDefinirLogo
        '
        Me.btDefinirLogo.Location = New System.Drawing.Point(203, 200)
        Me.btDefinirLogo.Name = "btDefinirLogo"
        Me.btDefinirLogo.Size = New System.Drawing.Size(119, 25)
        Me.btDefinirLogo.TabIndex = 0
        Me.btDefinirLogo.Text = "Especificar imagen"
        Me.btDefinirLogo.UseVisualStyleBackColor = True
        '
        'pbLogo
        '
        Me.pbLogo.InitialImage = Nothing
        Me.pbLogo.Location = New System.Drawing.Point(15, 21)
        Me.pbLogo.Name = "pbLogo"
        Me.pbLogo.Size = New System.Drawing.Size(608, 173)
        Me.pbLogo.TabIndex = 15
        Me.pbLogo.TabStop = False
        Me.pbLogo.Visible = False
        '
        'frmLogo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(653, 321)
        Me.ControlBox = False
        Me.Controls.Add(Me.gbLogotipo)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmLogo"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLogo"
        Me.TopMost = True
        Me.gbLogotipo.ResumeLayout(False)
        Me.gbLogotipo.PerformLayout()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbLogotipo As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents tbEscala As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbAlineacion As System.Windows.Forms.Label
    Friend WithEvents cbAlignLogo As System.Windows.Forms.ComboBox
    Friend WithEvents ckLogoAll As System.Windows.Forms.CheckBox
    Friend WithEvents btDefinirLogo As System.Windows.Forms.Button
    Friend WithEvents pbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAceptar As System.Windows.Forms.Button
    Friend WithEvents btEliminarLogo As System.Windows.Forms.Button
#End Region
End Class
