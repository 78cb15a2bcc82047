<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReplace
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
        Me.gbReemplazar = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbBuscar = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbReemplazar = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbbAmbito = New System.Windows.Forms.ComboBox()
        Me.cbPalabrasCompletas = New System.Windows.Forms.CheckBox()
        Me.btCerrar = New System.Windows.Forms.Button()
        Me.btReemplazar = New System.Windows.Forms.Button()
        Me.gbReemplazar.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbReemplazar
        '
        Me.gbReemplazar.Controls.Add(Me.Label1)
        Me.gbReemplazar.Controls.Add(Me.tbBuscar)
        Me.gbReemplazar.Controls.Add(Me.Label2)
        Me.gbReemplazar.Controls.Add(Me.tbReemplazar)
        Me.gbReemplazar.Controls.Add(Me.Label9)
        Me.gbReemplazar.Controls.Add(Me.cbbAmbito)
        Me.gbReemplazar.Controls.Add(Me.cbPalabrasCompletas)
        Me.gbReemplazar.Location = New System.Drawing.Point(12, 8)
        Me.gbReemplazar.Name = "gbReemplazar"
        Me.gbReemplazar.Size = New System.Drawing.Size(306, 130)
        Me.gbReemplazar.Text = "Reemplazo de textos"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.Text = "Buscar:"
        Me.Label1.AutoSize = True
        '
        'tbBuscar
        '
        Me.tbBuscar.Location = New System.Drawing.Point(113, 19)
        Me.tbBuscar.Name = "tbBuscar"
        Me.tbBuscar.Size = New System.Drawing.Size(176, 21)
        Me.tbBuscar.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.Text = "Reemplazar por:"
        Me.Label2.AutoSize = True
        '
        'tbReemplazar
        '
        Me.tbReemplazar.Location = New System.Drawing.Point(113, 46)
        Me.tbReemplazar.Name = "tbReemplazar"
        Me.tbReemplazar.Size = New System.Drawing.Size(176, 21)
        Me.tbReemplazar.Text = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 79)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 13)
        Me.Label9.Text = "Ámbito:"
        Me.Label9.AutoSize = True
        '
        'cbbAmbito
        '
        Me.cbbAmbito.Location = New System.Drawing.Point(113, 76)
        Me.cbbAmbito.Name = "cbbAmbito"
        Me.cbbAmbito.Size = New System.Drawing.Size(176, 21)
        Me.cbbAmbito.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cbPalabrasCompletas
        '
        Me.cbPalabrasCompletas.Location = New System.Drawing.Point(15, 104)
        Me.cbPalabrasCompletas.Name = "cbPalabrasCompletas"
        Me.cbPalabrasCompletas.Size = New System.Drawing.Size(250, 17)
        Me.cbPalabrasCompletas.Text = "Buscar sólo palabras completas"
        Me.cbPalabrasCompletas.UseVisualStyleBackColor = True
        Me.cbPalabrasCompletas.AutoSize = True
        '
        'btCerrar
        '
        Me.btCerrar.Location = New System.Drawing.Point(90, 148)
        Me.btCerrar.Name = "btCerrar"
        Me.btCerrar.Size = New System.Drawing.Size(84, 30)
        Me.btCerrar.Text = "Cerrar"
        Me.btCerrar.UseVisualStyleBackColor = True
        '
        'btReemplazar
        '
        Me.btReemplazar.Location = New System.Drawing.Point(200, 148)
        Me.btReemplazar.Name = "btReemplazar"
        Me.btReemplazar.Size = New System.Drawing.Size(100, 30)
        Me.btReemplazar.Text = "Reemplazar"
        Me.btReemplazar.UseVisualStyleBackColor = True
        '
        'frmReplace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 190)
        Me.Controls.Add(Me.gbReemplazar)
        Me.Controls.Add(Me.btCerrar)
        Me.Controls.Add(Me.btReemplazar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.CancelButton = Me.btCerrar
        Me.TopMost = True
        Me.Name = "frmReplace"
        Me.Text = "Reemplazar"
        Me.gbReemplazar.ResumeLayout(False)
        Me.gbReemplazar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbReemplazar As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbBuscar As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbReemplazar As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cbbAmbito As System.Windows.Forms.ComboBox
    Friend WithEvents cbPalabrasCompletas As System.Windows.Forms.CheckBox
    Friend WithEvents btCerrar As System.Windows.Forms.Button
    Friend WithEvents btReemplazar As System.Windows.Forms.Button
End Class
