<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStart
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btAbrir = New System.Windows.Forms.Button
        Me.btImportarBC3 = New System.Windows.Forms.Button
        Me.btEditarBase = New System.Windows.Forms.Button
        Me.btNuevo = New System.Windows.Forms.Button
        Me.btNuevaBase = New System.Windows.Forms.Button
        Me.btAutomatico = New System.Windows.Forms.Button
        Me.btPrincipal = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btAbrir
        '
        Me.btAbrir.Location = New System.Drawing.Point(20, 20)
        Me.btAbrir.Name = "btAbrir"
        Me.btAbrir.Size = New System.Drawing.Size(260, 32)
        Me.btAbrir.TabIndex = 0
        Me.btAbrir.Text = "Abrir presupuesto existente"
        Me.btAbrir.UseVisualStyleBackColor = True
        '
        'btImportarBC3
        '
        Me.btImportarBC3.Location = New System.Drawing.Point(20, 60)
        Me.btImportarBC3.Name = "btImportarBC3"
        Me.btImportarBC3.Size = New System.Drawing.Size(260, 32)
        Me.btImportarBC3.TabIndex = 1
        Me.btImportarBC3.Text = "Importar presupuesto en BC3"
        Me.btImportarBC3.UseVisualStyleBackColor = True
        '
        'btEditarBase
        '
        Me.btEditarBase.Location = New System.Drawing.Point(20, 100)
        Me.btEditarBase.Name = "btEditarBase"
        Me.btEditarBase.Size = New System.Drawing.Size(260, 32)
        Me.btEditarBase.TabIndex = 2
        Me.btEditarBase.Text = "Editar la base fuente"
        Me.btEditarBase.UseVisualStyleBackColor = True
        '
        'btNuevo
        '
        Me.btNuevo.Location = New System.Drawing.Point(20, 140)
        Me.btNuevo.Name = "btNuevo"
        Me.btNuevo.Size = New System.Drawing.Size(260, 32)
        Me.btNuevo.TabIndex = 3
        Me.btNuevo.Text = "Nuevo presupuesto clásico"
        Me.btNuevo.UseVisualStyleBackColor = True
        '
        'btNuevaBase
        '
        Me.btNuevaBase.Location = New System.Drawing.Point(20, 180)
        Me.btNuevaBase.Name = "btNuevaBase"
        Me.btNuevaBase.Size = New System.Drawing.Size(260, 32)
        Me.btNuevaBase.TabIndex = 4
        Me.btNuevaBase.Text = "Nueva base de precios"
        Me.btNuevaBase.UseVisualStyleBackColor = True
        '
        'btAutomatico
        '
        Me.btAutomatico.Location = New System.Drawing.Point(20, 220)
        Me.btAutomatico.Name = "btAutomatico"
        Me.btAutomatico.Size = New System.Drawing.Size(260, 32)
        Me.btAutomatico.TabIndex = 5
        Me.btAutomatico.Text = "Presupuesto automático"
        Me.btAutomatico.UseVisualStyleBackColor = True
        '
        'btPrincipal
        '
        Me.btPrincipal.Location = New System.Drawing.Point(20, 260)
        Me.btPrincipal.Name = "btPrincipal"
        Me.btPrincipal.Size = New System.Drawing.Size(260, 32)
        Me.btPrincipal.TabIndex = 6
        Me.btPrincipal.Text = "Ir a la ventana principal"
        Me.btPrincipal.UseVisualStyleBackColor = True
        '
        'frmStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 310)
        Me.Controls.Add(Me.btAbrir)
        Me.Controls.Add(Me.btImportarBC3)
        Me.Controls.Add(Me.btEditarBase)
        Me.Controls.Add(Me.btNuevo)
        Me.Controls.Add(Me.btNuevaBase)
        Me.Controls.Add(Me.btAutomatico)
        Me.Controls.Add(Me.btPrincipal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NORNEDOR"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btAbrir As System.Windows.Forms.Button
    Friend WithEvents btImportarBC3 As System.Windows.Forms.Button
    Friend WithEvents btEditarBase As System.Windows.Forms.Button
    Friend WithEvents btNuevo As System.Windows.Forms.Button
    Friend WithEvents btNuevaBase As System.Windows.Forms.Button
    Friend WithEvents btAutomatico As System.Windows.Forms.Button
    Friend WithEvents btPrincipal As System.Windows.Forms.Button
End Class
