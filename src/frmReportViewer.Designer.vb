<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportViewer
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportViewer))
        Me.CrystalReportViewer1 = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.report_document = New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Me.btCerrar = New System.Windows.Forms.Button
        Me.btExportar = New System.Windows.Forms.Button
        Me.btImprimir = New System.Windows.Forms.Button
        Me.mnuExportOptions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuExportPDF = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportWord = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExportHTML = New System.Windows.Forms.ToolStripMenuItem
        Me.rd_export = New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Me.btVolver = New System.Windows.Forms.Button
        Me.mnuExportOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'CrystalReportViewer1
        '
        Me.CrystalReportViewer1.ActiveViewIndex = -1
        Me.CrystalReportViewer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CrystalReportViewer1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.CrystalReportViewer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrystalReportViewer1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CrystalReportViewer1.Location = New System.Drawing.Point(0, 0)
        Me.CrystalReportViewer1.Name = "CrystalReportViewer1"
        Me.CrystalReportViewer1.ShowCloseButton = False
        Me.CrystalReportViewer1.ShowExportButton = False
        Me.CrystalReportViewer1.ShowParameterPanelButton = False
        Me.CrystalReportViewer1.ShowPrintButton = False
        Me.CrystalReportViewer1.ShowRefreshButton = False
        Me.CrystalReportViewer1.Size = New System.Drawing.Size(691, 299)
        Me.CrystalReportViewer1.TabIndex = 0
        Me.CrystalReportViewer1.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        '
        'btCerrar
        '
        Me.btCerrar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCerrar.Image = CType(resources.GetObject("btCerrar.Image"), System.Drawing.Image)
        Me.btCerrar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btCerrar.Location = New System.Drawing.Point(625, 3)
        Me.btCerrar.Name = "btCerrar"
        Me.btCerrar.Size = New System.Drawing.Size(62, 26)
        Me.btCerrar.TabIndex = 1
        Me.btCerrar.Text = "Cerrar"
        Me.btCerrar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btCerrar.UseVisualStyleBackColor = True
        '
        'btExportar
        '
        Me.btExportar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btExportar.Image = CType(resources.GetObject("btExportar.Image"), System.Drawing.Image)
        Me.btExportar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btExportar.Location = New System.Drawing.Point(539, 3)
        Me.btExportar.Name = "btExportar"
        Me.btExportar.Size = New System.Drawing.Size(80, 26)
        Me.btExportar.TabIndex = 2
        Me.btExportar.Text = "Exportar"
        Me.btExportar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btExportar.UseVisualStyleBackColor = True
        '
        'btImprimir
        '
        Me.btImprimir.BackColor = System.Drawing.Color.Transparent
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.Image = CType(resources.GetObject("btImprimir.Image"), System.Drawing.Image)
        Me.btImprimir.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btImprimir.Location = New System.Drawing.Point(459, 3)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(80, 26)
        Me.btImprimir.TabIndex = 3
        Me.btImprimir.Text = "Imprimir "
        Me.btImprimir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btImprimir.UseVisualStyleBackColor = False
        '
        'mnuExportOptions
        '
        Me.mnuExportOptions.AutoSize = False
        Me.mnuExportOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportPDF, Me.mnuExportExcel, Me.mnuExportWord, Me.mnuExportHTML})
        Me.mnuExportOptions.Name = "mnuExportOptions"
        Me.mnuExportOptions.ShowImageMargin = False
        Me.mnuExportOptions.Size = New System.Drawing.Size(50, 92)
        '
        'mnuExportPDF
        '
        Me.mnuExportPDF.Name = "mnuExportPDF"
        Me.mnuExportPDF.Size = New System.Drawing.Size(82, 22)
        Me.mnuExportPDF.Text = "PDF"
        '
        'mnuExportExcel
        '
        Me.mnuExportExcel.Name = "mnuExportExcel"
        Me.mnuExportExcel.Size = New System.Drawing.Size(82, 22)
        Me.mnuExportExcel.Text = "Excel"
        '
        'mnuExportWord
        '
        Me.mnuExportWord.Name = "mnuExportWord"
        Me.mnuExportWord.Size = New System.Drawing.Size(82, 22)
        Me.mnuExportWord.Text = "Word"
        '
        'mnuExportHTML
        '
        Me.mnuExportHTML.Name = "mnuExportHTML"
        Me.mnuExportHTML.Size = New System.Drawing.Size(82, 22)
        Me.mnuExportHTML.Text = "HTML"
        '
        'btVolver
        '
        Me.btVolver.BackColor = System.Drawing.Color.Transparent
        Me.btVolver.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btVolver.Image = CType(resources.GetObject("btVolver.Image"), System.Drawing.Image)
        Me.btVolver.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btVolver.Location = New System.Drawing.Point(387, 3)
        Me.btVolver.Name = "btVolver"
        Me.btVolver.Size = New System.Drawing.Size(66, 26)
        Me.btVolver.TabIndex = 4
        Me.btVolver.Text = "Volver"
        Me.btVolver.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btVolver.UseVisualStyleBackColor = False
        '
        'frmReportViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(691, 299)
        Me.ControlBox = False
        Me.Controls.Add(Me.btVolver)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.btExportar)
        Me.Controls.Add(Me.btCerrar)
        Me.Controls.Add(Me.CrystalReportViewer1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmReportViewer"
        Me.Text = "Vista previa"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.mnuExportOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CrystalReportViewer1 As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents report_document As CrystalDecisions.CrystalReports.Engine.ReportDocument
    Friend WithEvents btCerrar As System.Windows.Forms.Button
    Friend WithEvents btExportar As System.Windows.Forms.Button
    Friend WithEvents btImprimir As System.Windows.Forms.Button
    Friend WithEvents mnuExportOptions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuExportPDF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportWord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportHTML As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rd_export As CrystalDecisions.CrystalReports.Engine.ReportDocument
    Friend WithEvents btVolver As System.Windows.Forms.Button
End Class
