<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEnviarAA
    Inherits System.Windows.Forms.Form
#Region "Código generado por el Diseñador de Windows Forms "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'Llamada requerida por el Diseñador de Windows Forms.
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub
    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tvAdjuntos As System.Windows.Forms.TreeView
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents btEnviar As System.Windows.Forms.Button
    Friend WithEvents cbTodos As System.Windows.Forms.CheckBox
    Friend WithEvents cbEnviarAA As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbNoPreguntar As System.Windows.Forms.CheckBox
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEnviarAA))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node1")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Archivos", New System.Windows.Forms.TreeNode() {TreeNode1})
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node1")
        Me.Label1 = New System.Windows.Forms.Label
        Me.tvAdjuntos = New System.Windows.Forms.TreeView
        Me.btCancelar = New System.Windows.Forms.Button
        Me.btEnviar = New System.Windows.Forms.Button
        Me.cbTodos = New System.Windows.Forms.CheckBox
        Me.cbEnviarAA = New System.Windows.Forms.CheckBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbNoPreguntar = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(398, 21)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "Seleccione los archivos que desea llevar al presupuesto con el concepto a enviar."
        '
        'tvAdjuntos
        '
        Me.tvAdjuntos.CheckBoxes = True
        Me.tvAdjuntos.Location = New System.Drawing.Point(27, 33)
        Me.tvAdjuntos.Name = "tvAdjuntos"
        TreeNode1.Name = "Node1"
        TreeNode1.SelectedImageKey = "adjuntar20td.gif"
        TreeNode1.Text = "Node1"
        TreeNode2.Name = "Node0"
        TreeNode2.SelectedImageIndex = -2
        TreeNode2.Text = "Archivos"
        TreeNode3.ImageKey = "20080730_163324.gif"
        TreeNode3.Name = "Node1"
        TreeNode3.Text = "Node1"
        Me.tvAdjuntos.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode2, TreeNode3})
        Me.tvAdjuntos.ShowPlusMinus = False
        Me.tvAdjuntos.ShowRootLines = False
        Me.tvAdjuntos.Size = New System.Drawing.Size(354, 162)
        Me.tvAdjuntos.TabIndex = 41
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(38, 228)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(65, 27)
        Me.btCancelar.TabIndex = 44
        Me.btCancelar.Text = "Cancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'btEnviar
        '
        Me.btEnviar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btEnviar.Image = CType(resources.GetObject("btEnviar.Image"), System.Drawing.Image)
        Me.btEnviar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btEnviar.Location = New System.Drawing.Point(260, 221)
        Me.btEnviar.Name = "btEnviar"
        Me.btEnviar.Size = New System.Drawing.Size(112, 34)
        Me.btEnviar.TabIndex = 45
        Me.btEnviar.Text = "Enviar partida"
        Me.btEnviar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btEnviar.UseVisualStyleBackColor = True
        '
        'cbTodos
        '
        Me.cbTodos.AutoSize = True
        Me.cbTodos.Location = New System.Drawing.Point(33, 201)
        Me.cbTodos.Name = "cbTodos"
        Me.cbTodos.Size = New System.Drawing.Size(110, 17)
        Me.cbTodos.TabIndex = 46
        Me.cbTodos.Text = "Seleccionar todos"
        Me.cbTodos.UseVisualStyleBackColor = True
        '
        'cbEnviarAA
        '
        Me.cbEnviarAA.Location = New System.Drawing.Point(15, 261)
        Me.cbEnviarAA.Name = "cbEnviarAA"
        Me.cbEnviarAA.Size = New System.Drawing.Size(355, 34)
        Me.cbEnviarAA.TabIndex = 47
        Me.cbEnviarAA.Text = "No enviar archivos adjuntos al insertar partidas en este presupuesto y no volver a" & _
            " mostrar esta pantalla."
        Me.cbEnviarAA.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label2.Location = New System.Drawing.Point(20, 292)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(355, 12)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "(podrá activar/desactivar estas opciones en Archivo / Config. presupuesto / Varios" & _
            ")"
        '
        'cbNoPreguntar
        '
        Me.cbNoPreguntar.AutoSize = True
        Me.cbNoPreguntar.Enabled = False
        Me.cbNoPreguntar.Location = New System.Drawing.Point(159, 201)
        Me.cbNoPreguntar.Name = "cbNoPreguntar"
        Me.cbNoPreguntar.Size = New System.Drawing.Size(132, 17)
        Me.cbNoPreguntar.TabIndex = 49
        Me.cbNoPreguntar.Text = "No volver a preguntar"
        Me.cbNoPreguntar.UseVisualStyleBackColor = True
        '
        'frmEnviarAA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(410, 307)
        Me.Controls.Add(Me.cbNoPreguntar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbEnviarAA)
        Me.Controls.Add(Me.cbTodos)
        Me.Controls.Add(Me.btEnviar)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tvAdjuntos)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEnviarAA"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Archivos adjuntos"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
