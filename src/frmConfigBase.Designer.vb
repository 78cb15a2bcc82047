<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigBase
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbCodigoCatalogo = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbMascaraUnitarios = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbDLL = New System.Windows.Forms.TextBox()
        Me.btDLL = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbDUO = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbDRS = New System.Windows.Forms.TextBox()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.btAceptar = New System.Windows.Forms.Button()
        Me.ofdDLL = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 13)
        Me.Label1.Text = "Título:"
        Me.Label1.AutoSize = True
        '
        'lblTitulo
        '
        Me.lblTitulo.Location = New System.Drawing.Point(170, 15)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(238, 13)
        Me.lblTitulo.Text = ""
        Me.lblTitulo.AutoSize = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 13)
        Me.Label2.Text = "Código de catálogo:"
        Me.Label2.AutoSize = True
        '
        'tbCodigoCatalogo
        '
        Me.tbCodigoCatalogo.Location = New System.Drawing.Point(170, 42)
        Me.tbCodigoCatalogo.Name = "tbCodigoCatalogo"
        Me.tbCodigoCatalogo.Size = New System.Drawing.Size(100, 21)
        Me.tbCodigoCatalogo.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 13)
        Me.Label3.Text = "Máscara de unitarios:"
        Me.Label3.AutoSize = True
        '
        'tbMascaraUnitarios
        '
        Me.tbMascaraUnitarios.Location = New System.Drawing.Point(170, 72)
        Me.tbMascaraUnitarios.Name = "tbMascaraUnitarios"
        Me.tbMascaraUnitarios.Size = New System.Drawing.Size(100, 21)
        Me.tbMascaraUnitarios.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 105)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 13)
        Me.Label4.Text = "DLL de paramétricos:"
        Me.Label4.AutoSize = True
        '
        'tbDLL
        '
        Me.tbDLL.Location = New System.Drawing.Point(170, 102)
        Me.tbDLL.Name = "tbDLL"
        Me.tbDLL.Size = New System.Drawing.Size(200, 21)
        Me.tbDLL.Text = ""
        '
        'btDLL
        '
        Me.btDLL.Location = New System.Drawing.Point(375, 100)
        Me.btDLL.Name = "btDLL"
        Me.btDLL.Size = New System.Drawing.Size(33, 24)
        Me.btDLL.Text = "..."
        Me.btDLL.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 135)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(150, 13)
        Me.Label5.Text = "Decimales precios (DUO):"
        Me.Label5.AutoSize = True
        '
        'tbDUO
        '
        Me.tbDUO.Location = New System.Drawing.Point(170, 132)
        Me.tbDUO.Name = "tbDUO"
        Me.tbDUO.Size = New System.Drawing.Size(40, 21)
        Me.tbDUO.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 165)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(150, 13)
        Me.Label6.Text = "Decimales rendim. (DRS):"
        Me.Label6.AutoSize = True
        '
        'tbDRS
        '
        Me.tbDRS.Location = New System.Drawing.Point(170, 162)
        Me.tbDRS.Name = "tbDRS"
        Me.tbDRS.Size = New System.Drawing.Size(40, 21)
        Me.tbDRS.Text = ""
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(210, 205)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(84, 30)
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(310, 205)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(84, 30)
        Me.btAceptar.Text = "Aceptar"
        Me.btAceptar.UseVisualStyleBackColor = True
        '
        'ofdDLL
        '
        '
        'frmConfigBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 250)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbCodigoCatalogo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbMascaraUnitarios)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbDLL)
        Me.Controls.Add(Me.btDLL)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbDUO)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tbDRS)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btAceptar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.CancelButton = Me.btCancelar
        Me.TopMost = True
        Me.Name = "frmConfigBase"
        Me.Text = "Configuración de la base"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbCodigoCatalogo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbMascaraUnitarios As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbDLL As System.Windows.Forms.TextBox
    Friend WithEvents btDLL As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbDUO As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbDRS As System.Windows.Forms.TextBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAceptar As System.Windows.Forms.Button
    Friend WithEvents ofdDLL As System.Windows.Forms.OpenFileDialog
End Class
