<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportRMoc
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
        Me.tbGG = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbBI = New System.Windows.Forms.TextBox
        Me.tbIVA = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbTitulo = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbBaja = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'tbGG
        '
        Me.tbGG.AllowDrop = True
        Me.tbGG.Location = New System.Drawing.Point(132, 25)
        Me.tbGG.Name = "tbGG"
        Me.tbGG.Size = New System.Drawing.Size(178, 20)
        Me.tbGG.TabIndex = 6
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(30, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(96, 13)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "Texto porcentaje 1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Texto porcentaje 2"
        '
        'tbBI
        '
        Me.tbBI.AllowDrop = True
        Me.tbBI.Location = New System.Drawing.Point(132, 51)
        Me.tbBI.Name = "tbBI"
        Me.tbBI.Size = New System.Drawing.Size(178, 20)
        Me.tbBI.TabIndex = 15
        '
        'tbIVA
        '
        Me.tbIVA.AllowDrop = True
        Me.tbIVA.Location = New System.Drawing.Point(132, 103)
        Me.tbIVA.Name = "tbIVA"
        Me.tbIVA.Size = New System.Drawing.Size(178, 20)
        Me.tbIVA.TabIndex = 17
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(72, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Texto IVA"
        '
        'tbTitulo
        '
        Me.tbTitulo.AllowDrop = True
        Me.tbTitulo.Location = New System.Drawing.Point(132, 129)
        Me.tbTitulo.Name = "tbTitulo"
        Me.tbTitulo.Size = New System.Drawing.Size(178, 20)
        Me.tbTitulo.TabIndex = 19
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(65, 132)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Texto título"
        '
        'tbBaja
        '
        Me.tbBaja.AllowDrop = True
        Me.tbBaja.Location = New System.Drawing.Point(132, 77)
        Me.tbBaja.Name = "tbBaja"
        Me.tbBaja.Size = New System.Drawing.Size(178, 20)
        Me.tbBaja.TabIndex = 20
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(68, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Texto Baja"
        '
        'frmReportRMoc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(337, 169)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbBaja)
        Me.Controls.Add(Me.tbTitulo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbIVA)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbBI)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.tbGG)
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportRMoc"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opciones de contrata"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbGG As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbBI As System.Windows.Forms.TextBox
    Friend WithEvents tbIVA As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbTitulo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbBaja As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
