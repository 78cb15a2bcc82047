<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPriceP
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblConcepto = New System.Windows.Forms.Label()
        Me.lblA = New System.Windows.Forms.Label()
        Me.cbA = New System.Windows.Forms.ComboBox()
        Me.lblB = New System.Windows.Forms.Label()
        Me.cbB = New System.Windows.Forms.ComboBox()
        Me.lblC = New System.Windows.Forms.Label()
        Me.cbC = New System.Windows.Forms.ComboBox()
        Me.lblD = New System.Windows.Forms.Label()
        Me.cbD = New System.Windows.Forms.ComboBox()
        Me.lblPrecio = New System.Windows.Forms.Label()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.btAceptar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblConcepto
        '
        Me.lblConcepto.Location = New System.Drawing.Point(12, 10)
        Me.lblConcepto.Name = "lblConcepto"
        Me.lblConcepto.Size = New System.Drawing.Size(396, 30)
        Me.lblConcepto.Text = ""
        '
        'lblA
        '
        Me.lblA.Location = New System.Drawing.Point(12, 50)
        Me.lblA.Name = "lblA"
        Me.lblA.Size = New System.Drawing.Size(150, 13)
        Me.lblA.Text = ""
        Me.lblA.AutoSize = True
        '
        'cbA
        '
        Me.cbA.Location = New System.Drawing.Point(170, 47)
        Me.cbA.Name = "cbA"
        Me.cbA.Size = New System.Drawing.Size(238, 21)
        Me.cbA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblB
        '
        Me.lblB.Location = New System.Drawing.Point(12, 78)
        Me.lblB.Name = "lblB"
        Me.lblB.Size = New System.Drawing.Size(150, 13)
        Me.lblB.Text = ""
        Me.lblB.AutoSize = True
        '
        'cbB
        '
        Me.cbB.Location = New System.Drawing.Point(170, 75)
        Me.cbB.Name = "cbB"
        Me.cbB.Size = New System.Drawing.Size(238, 21)
        Me.cbB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblC
        '
        Me.lblC.Location = New System.Drawing.Point(12, 106)
        Me.lblC.Name = "lblC"
        Me.lblC.Size = New System.Drawing.Size(150, 13)
        Me.lblC.Text = ""
        Me.lblC.AutoSize = True
        '
        'cbC
        '
        Me.cbC.Location = New System.Drawing.Point(170, 103)
        Me.cbC.Name = "cbC"
        Me.cbC.Size = New System.Drawing.Size(238, 21)
        Me.cbC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblD
        '
        Me.lblD.Location = New System.Drawing.Point(12, 134)
        Me.lblD.Name = "lblD"
        Me.lblD.Size = New System.Drawing.Size(150, 13)
        Me.lblD.Text = ""
        Me.lblD.AutoSize = True
        '
        'cbD
        '
        Me.cbD.Location = New System.Drawing.Point(170, 131)
        Me.cbD.Name = "cbD"
        Me.cbD.Size = New System.Drawing.Size(238, 21)
        Me.cbD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblPrecio
        '
        Me.lblPrecio.Location = New System.Drawing.Point(12, 166)
        Me.lblPrecio.Name = "lblPrecio"
        Me.lblPrecio.Size = New System.Drawing.Size(396, 13)
        Me.lblPrecio.Text = ""
        Me.lblPrecio.AutoSize = True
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
        'frmPriceP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 250)
        Me.Controls.Add(Me.lblConcepto)
        Me.Controls.Add(Me.lblA)
        Me.Controls.Add(Me.cbA)
        Me.Controls.Add(Me.lblB)
        Me.Controls.Add(Me.cbB)
        Me.Controls.Add(Me.lblC)
        Me.Controls.Add(Me.cbC)
        Me.Controls.Add(Me.lblD)
        Me.Controls.Add(Me.cbD)
        Me.Controls.Add(Me.lblPrecio)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.btAceptar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.AcceptButton = Me.btAceptar
        Me.CancelButton = Me.btCancelar
        Me.TopMost = True
        Me.Name = "frmPriceP"
        Me.Text = "Precio paramétrico"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblConcepto As System.Windows.Forms.Label
    Friend WithEvents lblA As System.Windows.Forms.Label
    Friend WithEvents cbA As System.Windows.Forms.ComboBox
    Friend WithEvents lblB As System.Windows.Forms.Label
    Friend WithEvents cbB As System.Windows.Forms.ComboBox
    Friend WithEvents lblC As System.Windows.Forms.Label
    Friend WithEvents cbC As System.Windows.Forms.ComboBox
    Friend WithEvents lblD As System.Windows.Forms.Label
    Friend WithEvents cbD As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrecio As System.Windows.Forms.Label
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btAceptar As System.Windows.Forms.Button
End Class
