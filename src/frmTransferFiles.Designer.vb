<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTransferFiles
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
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node1")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Archivos", New System.Windows.Forms.TreeNode() {TreeNode9})
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node1")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTransferFiles))
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node1")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Archivos", New System.Windows.Forms.TreeNode() {TreeNode12})
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node1")
        Me.tvHermanos = New System.Windows.Forms.TreeView
        Me.btTrasmitir = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbCodigo = New System.Windows.Forms.TextBox
        Me.tvHijos = New System.Windows.Forms.TreeView
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbPadre = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.checkHermanos = New System.Windows.Forms.CheckBox
        Me.checkHijos = New System.Windows.Forms.CheckBox
        Me.cbPosicion1 = New System.Windows.Forms.CheckBox
        Me.tbMascara = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'tvHermanos
        '
        Me.tvHermanos.CheckBoxes = True
        Me.tvHermanos.Location = New System.Drawing.Point(30, 60)
        Me.tvHermanos.Name = "tvHermanos"
        TreeNode9.Name = "Node1"
        TreeNode9.SelectedImageKey = "adjuntar20td.gif"
        TreeNode9.Text = "Node1"
        TreeNode10.Name = "Node0"
        TreeNode10.SelectedImageIndex = -2
        TreeNode10.Text = "Archivos"
        TreeNode11.ImageKey = "20080730_163324.gif"
        TreeNode11.Name = "Node1"
        TreeNode11.Text = "Node1"
        Me.tvHermanos.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode10, TreeNode11})
        Me.tvHermanos.ShowPlusMinus = False
        Me.tvHermanos.ShowRootLines = False
        Me.tvHermanos.Size = New System.Drawing.Size(126, 189)
        Me.tvHermanos.TabIndex = 24
        '
        'btTrasmitir
        '
        Me.btTrasmitir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btTrasmitir.Image = CType(resources.GetObject("btTrasmitir.Image"), System.Drawing.Image)
        Me.btTrasmitir.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btTrasmitir.Location = New System.Drawing.Point(267, 346)
        Me.btTrasmitir.Name = "btTrasmitir"
        Me.btTrasmitir.Size = New System.Drawing.Size(95, 26)
        Me.btTrasmitir.TabIndex = 31
        Me.btTrasmitir.Text = "Transmitir"
        Me.btTrasmitir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btTrasmitir.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(308, 28)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Seleccione los conceptos a los que se transmitirán los archivos o introduzca el c" & _
            "ódigo del concepto destino."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(185, 282)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Código concepto"
        '
        'tbCodigo
        '
        Me.tbCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbCodigo.Location = New System.Drawing.Point(278, 277)
        Me.tbCodigo.Name = "tbCodigo"
        Me.tbCodigo.Size = New System.Drawing.Size(87, 23)
        Me.tbCodigo.TabIndex = 35
        '
        'tvHijos
        '
        Me.tvHijos.CheckBoxes = True
        Me.tvHijos.Location = New System.Drawing.Point(200, 60)
        Me.tvHijos.Name = "tvHijos"
        TreeNode12.Name = "Node1"
        TreeNode12.SelectedImageKey = "adjuntar20td.gif"
        TreeNode12.Text = "Node1"
        TreeNode13.Name = "Node0"
        TreeNode13.SelectedImageIndex = -2
        TreeNode13.Text = "Archivos"
        TreeNode14.ImageKey = "20080730_163324.gif"
        TreeNode14.Name = "Node1"
        TreeNode14.Text = "Node1"
        Me.tvHijos.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode13, TreeNode14})
        Me.tvHijos.ShowPlusMinus = False
        Me.tvHijos.ShowRootLines = False
        Me.tvHijos.Size = New System.Drawing.Size(126, 189)
        Me.tvHijos.TabIndex = 39
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(27, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Hermanos"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(198, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Hijos"
        '
        'cbPadre
        '
        Me.cbPadre.AutoSize = True
        Me.cbPadre.Location = New System.Drawing.Point(32, 281)
        Me.cbPadre.Name = "cbPadre"
        Me.cbPadre.Size = New System.Drawing.Size(54, 17)
        Me.cbPadre.TabIndex = 42
        Me.cbPadre.Text = "Padre"
        Me.cbPadre.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(29, 272)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(296, 2)
        Me.Panel1.TabIndex = 43
        '
        'checkHermanos
        '
        Me.checkHermanos.AutoSize = True
        Me.checkHermanos.Location = New System.Drawing.Point(36, 253)
        Me.checkHermanos.Name = "checkHermanos"
        Me.checkHermanos.Size = New System.Drawing.Size(121, 17)
        Me.checkHermanos.TabIndex = 44
        Me.checkHermanos.Text = "Todos los hermanos"
        Me.checkHermanos.UseVisualStyleBackColor = True
        '
        'checkHijos
        '
        Me.checkHijos.AutoSize = True
        Me.checkHijos.Location = New System.Drawing.Point(206, 253)
        Me.checkHijos.Name = "checkHijos"
        Me.checkHijos.Size = New System.Drawing.Size(96, 17)
        Me.checkHijos.TabIndex = 45
        Me.checkHijos.Text = "Todos los hijos"
        Me.checkHijos.UseVisualStyleBackColor = True
        '
        'cbPosicion1
        '
        Me.cbPosicion1.AutoSize = True
        Me.cbPosicion1.Location = New System.Drawing.Point(1, 365)
        Me.cbPosicion1.Name = "cbPosicion1"
        Me.cbPosicion1.Size = New System.Drawing.Size(129, 17)
        Me.cbPosicion1.TabIndex = 46
        Me.cbPosicion1.Text = "Situar en primer lugar"
        Me.cbPosicion1.UseVisualStyleBackColor = True
        '
        'tbMascara
        '
        Me.tbMascara.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMascara.Location = New System.Drawing.Point(278, 306)
        Me.tbMascara.Name = "tbMascara"
        Me.tbMascara.Size = New System.Drawing.Size(87, 23)
        Me.tbMascara.TabIndex = 48
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(197, 311)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 13)
        Me.Label5.TabIndex = 47
        Me.Label5.Text = "Texto máscara"
        '
        'frmTransferFiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(374, 384)
        Me.Controls.Add(Me.tbMascara)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cbPosicion1)
        Me.Controls.Add(Me.checkHijos)
        Me.Controls.Add(Me.checkHermanos)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cbPadre)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tvHijos)
        Me.Controls.Add(Me.tbCodigo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btTrasmitir)
        Me.Controls.Add(Me.tvHermanos)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTransferFiles"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Transmitir ficheros seleccionados"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvHermanos As System.Windows.Forms.TreeView
    Friend WithEvents btTrasmitir As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbCodigo As System.Windows.Forms.TextBox
    Friend WithEvents tvHijos As System.Windows.Forms.TreeView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbPadre As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents checkHermanos As System.Windows.Forms.CheckBox
    Friend WithEvents checkHijos As System.Windows.Forms.CheckBox
    Friend WithEvents cbPosicion1 As System.Windows.Forms.CheckBox
    Friend WithEvents tbMascara As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
