<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAA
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
        Me.gbNotas = New System.Windows.Forms.GroupBox()
        Me.tbObservaciones = New System.Windows.Forms.TextBox()
        Me.gbArchivosAdjuntos = New System.Windows.Forms.GroupBox()
        Me.tvArchivosAdjuntos = New System.Windows.Forms.TreeView()
        Me.btAA_AdjuntarArchivo = New System.Windows.Forms.Button()
        Me.btAA_Pegar = New System.Windows.Forms.Button()
        Me.btAA_Abrir = New System.Windows.Forms.Button()
        Me.btAA_Eliminar = New System.Windows.Forms.Button()
        Me.btAA_URL = New System.Windows.Forms.Button()
        Me.btAA_Propiedades = New System.Windows.Forms.Button()
        Me.btAA_Transferir = New System.Windows.Forms.Button()
        Me.ofdAdjuntar = New System.Windows.Forms.OpenFileDialog()
        Me.gbNotas.SuspendLayout()
        Me.gbArchivosAdjuntos.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbNotas
        '
        Me.gbNotas.Controls.Add(Me.tbObservaciones)
        Me.gbNotas.Location = New System.Drawing.Point(3, 3)
        Me.gbNotas.Name = "gbNotas"
        Me.gbNotas.Size = New System.Drawing.Size(214, 150)
        Me.gbNotas.Text = "Notas"
        '
        'tbObservaciones
        '
        Me.tbObservaciones.Location = New System.Drawing.Point(6, 18)
        Me.tbObservaciones.Name = "tbObservaciones"
        Me.tbObservaciones.Size = New System.Drawing.Size(202, 124)
        Me.tbObservaciones.Text = ""
        Me.tbObservaciones.Multiline = True
        Me.tbObservaciones.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbObservaciones.AcceptsReturn = True
        '
        'gbArchivosAdjuntos
        '
        Me.gbArchivosAdjuntos.Controls.Add(Me.tvArchivosAdjuntos)
        Me.gbArchivosAdjuntos.Controls.Add(Me.btAA_AdjuntarArchivo)
        Me.gbArchivosAdjuntos.Controls.Add(Me.btAA_Pegar)
        Me.gbArchivosAdjuntos.Controls.Add(Me.btAA_Abrir)
        Me.gbArchivosAdjuntos.Controls.Add(Me.btAA_Eliminar)
        Me.gbArchivosAdjuntos.Controls.Add(Me.btAA_URL)
        Me.gbArchivosAdjuntos.Controls.Add(Me.btAA_Propiedades)
        Me.gbArchivosAdjuntos.Controls.Add(Me.btAA_Transferir)
        Me.gbArchivosAdjuntos.Location = New System.Drawing.Point(3, 158)
        Me.gbArchivosAdjuntos.Name = "gbArchivosAdjuntos"
        Me.gbArchivosAdjuntos.Size = New System.Drawing.Size(214, 396)
        Me.gbArchivosAdjuntos.Text = "Archivos adjuntos"
        '
        'tvArchivosAdjuntos
        '
        Me.tvArchivosAdjuntos.Location = New System.Drawing.Point(6, 18)
        Me.tvArchivosAdjuntos.Name = "tvArchivosAdjuntos"
        Me.tvArchivosAdjuntos.Size = New System.Drawing.Size(202, 270)
        Me.tvArchivosAdjuntos.CheckBoxes = True
        Me.tvArchivosAdjuntos.ShowNodeToolTips = False
        Me.tvArchivosAdjuntos.HideSelection = False
        '
        'btAA_AdjuntarArchivo
        '
        Me.btAA_AdjuntarArchivo.Location = New System.Drawing.Point(6, 294)
        Me.btAA_AdjuntarArchivo.Name = "btAA_AdjuntarArchivo"
        Me.btAA_AdjuntarArchivo.Size = New System.Drawing.Size(98, 24)
        Me.btAA_AdjuntarArchivo.Text = "Adjuntar"
        Me.btAA_AdjuntarArchivo.UseVisualStyleBackColor = True
        '
        'btAA_Pegar
        '
        Me.btAA_Pegar.Location = New System.Drawing.Point(110, 294)
        Me.btAA_Pegar.Name = "btAA_Pegar"
        Me.btAA_Pegar.Size = New System.Drawing.Size(98, 24)
        Me.btAA_Pegar.Text = "Pegar"
        Me.btAA_Pegar.UseVisualStyleBackColor = True
        '
        'btAA_Abrir
        '
        Me.btAA_Abrir.Location = New System.Drawing.Point(6, 322)
        Me.btAA_Abrir.Name = "btAA_Abrir"
        Me.btAA_Abrir.Size = New System.Drawing.Size(98, 24)
        Me.btAA_Abrir.Text = "Abrir"
        Me.btAA_Abrir.UseVisualStyleBackColor = True
        '
        'btAA_Eliminar
        '
        Me.btAA_Eliminar.Location = New System.Drawing.Point(110, 322)
        Me.btAA_Eliminar.Name = "btAA_Eliminar"
        Me.btAA_Eliminar.Size = New System.Drawing.Size(98, 24)
        Me.btAA_Eliminar.Text = "Eliminar"
        Me.btAA_Eliminar.UseVisualStyleBackColor = True
        '
        'btAA_URL
        '
        Me.btAA_URL.Location = New System.Drawing.Point(6, 350)
        Me.btAA_URL.Name = "btAA_URL"
        Me.btAA_URL.Size = New System.Drawing.Size(98, 24)
        Me.btAA_URL.Text = "URL"
        Me.btAA_URL.UseVisualStyleBackColor = True
        '
        'btAA_Propiedades
        '
        Me.btAA_Propiedades.Location = New System.Drawing.Point(110, 350)
        Me.btAA_Propiedades.Name = "btAA_Propiedades"
        Me.btAA_Propiedades.Size = New System.Drawing.Size(98, 24)
        Me.btAA_Propiedades.Text = "Propiedades"
        Me.btAA_Propiedades.UseVisualStyleBackColor = True
        '
        'btAA_Transferir
        '
        Me.btAA_Transferir.Location = New System.Drawing.Point(6, 374)
        Me.btAA_Transferir.Name = "btAA_Transferir"
        Me.btAA_Transferir.Size = New System.Drawing.Size(202, 20)
        Me.btAA_Transferir.Text = "Copiar a otras partidas"
        Me.btAA_Transferir.UseVisualStyleBackColor = True
        '
        'ofdAdjuntar
        '
        '
        'frmAA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(220, 560)
        Me.Controls.Add(Me.gbNotas)
        Me.Controls.Add(Me.gbArchivosAdjuntos)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.Name = "frmAA"
        Me.Text = "Archivos adjuntos"
        Me.gbArchivosAdjuntos.ResumeLayout(False)
        Me.gbArchivosAdjuntos.PerformLayout()
        Me.gbNotas.ResumeLayout(False)
        Me.gbNotas.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbNotas As System.Windows.Forms.GroupBox
    Friend WithEvents tbObservaciones As System.Windows.Forms.TextBox
    Friend WithEvents gbArchivosAdjuntos As System.Windows.Forms.GroupBox
    Friend WithEvents tvArchivosAdjuntos As System.Windows.Forms.TreeView
    Friend WithEvents btAA_AdjuntarArchivo As System.Windows.Forms.Button
    Friend WithEvents btAA_Pegar As System.Windows.Forms.Button
    Friend WithEvents btAA_Abrir As System.Windows.Forms.Button
    Friend WithEvents btAA_Eliminar As System.Windows.Forms.Button
    Friend WithEvents btAA_URL As System.Windows.Forms.Button
    Friend WithEvents btAA_Propiedades As System.Windows.Forms.Button
    Friend WithEvents btAA_Transferir As System.Windows.Forms.Button
    Friend WithEvents ofdAdjuntar As System.Windows.Forms.OpenFileDialog
End Class
