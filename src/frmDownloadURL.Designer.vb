<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDownloadURL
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDownloadURL))
        Me.cbNombre = New System.Windows.Forms.ComboBox
        Me.cbExtension = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btDescargar = New System.Windows.Forms.Button
        Me.tbURL = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btPegar = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbTitulo = New System.Windows.Forms.TextBox
        Me.btAdjuntarURL = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cbNombre
        '
        Me.cbNombre.FormattingEnabled = True
        Me.cbNombre.Location = New System.Drawing.Point(21, 84)
        Me.cbNombre.Name = "cbNombre"
        Me.cbNombre.Size = New System.Drawing.Size(288, 21)
        Me.cbNombre.TabIndex = 0
        '
        'cbExtension
        '
        Me.cbExtension.FormattingEnabled = True
        Me.cbExtension.Location = New System.Drawing.Point(315, 84)
        Me.cbExtension.Name = "cbExtension"
        Me.cbExtension.Size = New System.Drawing.Size(53, 21)
        Me.cbExtension.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Nombre archivo"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(312, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Extensión"
        '
        'btDescargar
        '
        Me.btDescargar.Image = CType(resources.GetObject("btDescargar.Image"), System.Drawing.Image)
        Me.btDescargar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btDescargar.Location = New System.Drawing.Point(271, 121)
        Me.btDescargar.Name = "btDescargar"
        Me.btDescargar.Size = New System.Drawing.Size(90, 30)
        Me.btDescargar.TabIndex = 4
        Me.btDescargar.Text = "Descargar"
        Me.btDescargar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btDescargar.UseVisualStyleBackColor = True
        '
        'tbURL
        '
        Me.tbURL.Location = New System.Drawing.Point(21, 29)
        Me.tbURL.Name = "tbURL"
        Me.tbURL.Size = New System.Drawing.Size(318, 21)
        Me.tbURL.TabIndex = 38
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 13)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "URL"
        '
        'btPegar
        '
        Me.btPegar.Image = CType(resources.GetObject("btPegar.Image"), System.Drawing.Image)
        Me.btPegar.Location = New System.Drawing.Point(345, 27)
        Me.btPegar.Name = "btPegar"
        Me.btPegar.Size = New System.Drawing.Size(30, 23)
        Me.btPegar.TabIndex = 40
        Me.btPegar.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(40, 121)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(197, 30)
        Me.ProgressBar1.TabIndex = 41
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 167)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 43
        Me.Label4.Text = "Descripción"
        '
        'tbTitulo
        '
        Me.tbTitulo.Location = New System.Drawing.Point(21, 183)
        Me.tbTitulo.Name = "tbTitulo"
        Me.tbTitulo.Size = New System.Drawing.Size(318, 21)
        Me.tbTitulo.TabIndex = 42
        '
        'btAdjuntarURL
        '
        Me.btAdjuntarURL.Image = CType(resources.GetObject("btAdjuntarURL.Image"), System.Drawing.Image)
        Me.btAdjuntarURL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAdjuntarURL.Location = New System.Drawing.Point(238, 217)
        Me.btAdjuntarURL.Name = "btAdjuntarURL"
        Me.btAdjuntarURL.Size = New System.Drawing.Size(123, 30)
        Me.btAdjuntarURL.TabIndex = 44
        Me.btAdjuntarURL.Text = "Adjuntar sólo URL"
        Me.btAdjuntarURL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAdjuntarURL.UseVisualStyleBackColor = True
        '
        'frmDownloadURL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 259)
        Me.Controls.Add(Me.btAdjuntarURL)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbTitulo)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btPegar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbURL)
        Me.Controls.Add(Me.btDescargar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbExtension)
        Me.Controls.Add(Me.cbNombre)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDownloadURL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Descargar archivo o imagen"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbNombre As System.Windows.Forms.ComboBox
    Friend WithEvents cbExtension As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btDescargar As System.Windows.Forms.Button
    Friend WithEvents tbURL As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btPegar As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbTitulo As System.Windows.Forms.TextBox
    Friend WithEvents btAdjuntarURL As System.Windows.Forms.Button
End Class
