<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNew
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNew))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btNUEVOtext = New System.Windows.Forms.Button()
        Me.btNUEVO = New System.Windows.Forms.Button()
        Me.btAUTOtext = New System.Windows.Forms.Button()
        Me.btAUTO = New System.Windows.Forms.Button()
        Me.btBASEText = New System.Windows.Forms.Button()
        Me.btBASE = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label1.Location = New System.Drawing.Point(29, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(358, 29)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "NORNEDOR «año»"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btNUEVOtext
        '
        Me.btNUEVOtext.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btNUEVOtext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btNUEVOtext.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btNUEVOtext.Location = New System.Drawing.Point(29, 102)
        Me.btNUEVOtext.Name = "btNUEVOtext"
        Me.btNUEVOtext.Size = New System.Drawing.Size(358, 45)
        Me.btNUEVOtext.TabIndex = 12
        Me.btNUEVOtext.Text = "Nuevo presupuesto CLÁSICO"
        Me.btNUEVOtext.UseVisualStyleBackColor = True
        '
        'btNUEVO
        '
        Me.btNUEVO.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btNUEVO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btNUEVO.Image = CType(resources.GetObject("btNUEVO.Image"), System.Drawing.Image)
        Me.btNUEVO.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btNUEVO.Location = New System.Drawing.Point(45, 112)
        Me.btNUEVO.Name = "btNUEVO"
        Me.btNUEVO.Size = New System.Drawing.Size(25, 25)
        Me.btNUEVO.TabIndex = 11
        Me.btNUEVO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btNUEVO.UseVisualStyleBackColor = True
        '
        'btAUTOtext
        '
        Me.btAUTOtext.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btAUTOtext.ForeColor = System.Drawing.Color.DarkRed
        Me.btAUTOtext.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAUTOtext.Location = New System.Drawing.Point(29, 51)
        Me.btAUTOtext.Name = "btAUTOtext"
        Me.btAUTOtext.Size = New System.Drawing.Size(358, 45)
        Me.btAUTOtext.TabIndex = 10
        Me.btAUTOtext.Text = "       Nuevo presupuesto AUTOMÁTICO (gratuitos)"
        Me.btAUTOtext.UseVisualStyleBackColor = True
        '
        'btAUTO
        '
        Me.btAUTO.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btAUTO.ForeColor = System.Drawing.Color.DarkRed
        Me.btAUTO.Image = CType(resources.GetObject("btAUTO.Image"), System.Drawing.Image)
        Me.btAUTO.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAUTO.Location = New System.Drawing.Point(44, 60)
        Me.btAUTO.Name = "btAUTO"
        Me.btAUTO.Size = New System.Drawing.Size(25, 25)
        Me.btAUTO.TabIndex = 9
        Me.btAUTO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btAUTO.UseVisualStyleBackColor = True
        '
        'btBASEText
        '
        Me.btBASEText.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btBASEText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btBASEText.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btBASEText.Location = New System.Drawing.Point(29, 153)
        Me.btBASEText.Name = "btBASEText"
        Me.btBASEText.Size = New System.Drawing.Size(358, 45)
        Me.btBASEText.TabIndex = 39
        Me.btBASEText.Text = "Nueva BASE de PRECIOS"
        Me.btBASEText.UseVisualStyleBackColor = True
        '
        'btBASE
        '
        Me.btBASE.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btBASE.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btBASE.Image = CType(resources.GetObject("btBASE.Image"), System.Drawing.Image)
        Me.btBASE.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btBASE.Location = New System.Drawing.Point(45, 163)
        Me.btBASE.Name = "btBASE"
        Me.btBASE.Size = New System.Drawing.Size(25, 25)
        Me.btBASE.TabIndex = 40
        Me.btBASE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btBASE.UseVisualStyleBackColor = True
        '
        'frmNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(404, 219)
        Me.Controls.Add(Me.btBASE)
        Me.Controls.Add(Me.btBASEText)
        Me.Controls.Add(Me.btNUEVO)
        Me.Controls.Add(Me.btNUEVOtext)
        Me.Controls.Add(Me.btAUTO)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btAUTOtext)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleccione el tipo de presupuesto"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btNUEVOtext As System.Windows.Forms.Button
    Friend WithEvents btNUEVO As System.Windows.Forms.Button
    Friend WithEvents btAUTOtext As System.Windows.Forms.Button
    Friend WithEvents btAUTO As System.Windows.Forms.Button
    Friend WithEvents btBASEText As System.Windows.Forms.Button
    Friend WithEvents btBASE As System.Windows.Forms.Button
End Class
