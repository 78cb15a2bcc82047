<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMoveTo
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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMoveTo))
        Me.btMover = New System.Windows.Forms.Button
        Me.tbCodigo = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbCapitulos = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btMoverRaiz = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btMover
        '
        Me.btMover.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMover.Image = CType(resources.GetObject("btMover.Image"), System.Drawing.Image)
        Me.btMover.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btMover.Location = New System.Drawing.Point(244, 13)
        Me.btMover.Name = "btMover"
        Me.btMover.Size = New System.Drawing.Size(80, 62)
        Me.btMover.TabIndex = 38
        Me.btMover.Text = "Mover"
        Me.btMover.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btMover.UseVisualStyleBackColor = True
        '
        'tbCodigo
        '
        Me.tbCodigo.AllowDrop = True
        Me.tbCodigo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCodigo.Location = New System.Drawing.Point(37, 40)
        Me.tbCodigo.Name = "tbCodigo"
        Me.tbCodigo.Size = New System.Drawing.Size(125, 26)
        Me.tbCodigo.TabIndex = 37
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(199, 13)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Introduzca el código del capítulo destino"
        '
        'cbCapitulos
        '
        Me.cbCapitulos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCapitulos.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCapitulos.FormattingEnabled = True
        Me.cbCapitulos.Location = New System.Drawing.Point(15, 115)
        Me.cbCapitulos.Name = "cbCapitulos"
        Me.cbCapitulos.Size = New System.Drawing.Size(309, 26)
        Me.cbCapitulos.TabIndex = 41
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 85)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(172, 13)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "o seleccione un capítulo de la lista:"
        '
        'btMoverRaiz
        '
        Me.btMoverRaiz.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btMoverRaiz.Image = CType(resources.GetObject("btMoverRaiz.Image"), System.Drawing.Image)
        Me.btMoverRaiz.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btMoverRaiz.Location = New System.Drawing.Point(73, 167)
        Me.btMoverRaiz.Name = "btMoverRaiz"
        Me.btMoverRaiz.Size = New System.Drawing.Size(162, 33)
        Me.btMoverRaiz.TabIndex = 43
        Me.btMoverRaiz.Text = "Mover al capítulo raíz"
        Me.btMoverRaiz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btMoverRaiz.UseVisualStyleBackColor = True
        '
        'frmMoveTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(348, 212)
        Me.Controls.Add(Me.btMoverRaiz)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbCapitulos)
        Me.Controls.Add(Me.btMover)
        Me.Controls.Add(Me.tbCodigo)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMoveTo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mover a ..."
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btMover As System.Windows.Forms.Button
    Friend WithEvents tbCodigo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbCapitulos As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btMoverRaiz As System.Windows.Forms.Button
End Class
