' Stand-in for the Crystal Reports engine and viewer (CrystalDecisions.Windows.Forms): a plain viewer control that
' shows the report's tables as text (read-only), exports them through ReportDocument.ExportToDisk and prints
' that text through a PrintDocument. It has no toolbar or panels: the Show*Button and ToolPanelView settings are kept.
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource

Namespace Global.CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None
        GroupTree
        ParameterPanel
    End Enum

    Public Class CrystalReportViewer
        Inherits Global.System.Windows.Forms.UserControl

        Private WithEvents txtInforme As New Global.System.Windows.Forms.TextBox
        Private origen As Object
        Private tamaño_letra As Single = 9
        Private lineas_impresion() As String
        Private linea_impresion As Integer

        Public Property ActiveViewIndex As Integer = -1
        Public Property ShowCloseButton As Boolean = True
        Public Property ShowExportButton As Boolean = True
        Public Property ShowParameterPanelButton As Boolean = True
        Public Property ShowPrintButton As Boolean = True
        Public Property ShowRefreshButton As Boolean = True
        Public Property ToolPanelView As ToolPanelViewType = ToolPanelViewType.GroupTree

        Public Sub New()
            txtInforme.Multiline = True
            txtInforme.ReadOnly = True
            txtInforme.WordWrap = False
            txtInforme.ScrollBars = Global.System.Windows.Forms.ScrollBars.Both
            txtInforme.BackColor = Color.White
            txtInforme.Font = New Font(FontFamily.GenericMonospace, tamaño_letra)
            txtInforme.Dock = Global.System.Windows.Forms.DockStyle.Fill
            Controls.Add(txtInforme)
        End Sub

        ''' <summary>
        ''' The report shown: a ReportDocument (anything that gives IReportSource's text).
        ''' </summary>
        Public Property ReportSource As Object
            Get
                Return origen
            End Get
            Set(ByVal value As Object)
                ' Only an IReportSource or Nothing is taken here, so a path to an .rpt file
                ' throws. The Crystal Reports viewer also accepts such a path and loads the report
                ' from it.
                If value IsNot Nothing AndAlso Not TypeOf value Is IReportSource Then
                    Throw New ArgumentException("Origen de informe no admitido")
                End If
                origen = value
                If origen Is Nothing Then
                    txtInforme.Text = ""
                    ActiveViewIndex = -1
                Else
                    txtInforme.Text = CType(origen, IReportSource).TextoInforme().Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
                    ActiveViewIndex = 0
                End If
            End Set
        End Property

        Public Sub ShowFirstPage()
            txtInforme.SelectionStart = 0
            txtInforme.SelectionLength = 0
            txtInforme.ScrollToCaret()
        End Sub

        Public Sub ShowLastPage()
            txtInforme.SelectionStart = txtInforme.TextLength
            txtInforme.SelectionLength = 0
            txtInforme.ScrollToCaret()
        End Sub

        ''' <summary>
        ''' A percentage (25 or more); 1 (page width) and 2 (whole page) go back to the normal size.
        ''' </summary>
        Public Sub Zoom(ByVal zoomLevel As Integer)
            Dim tamaño As Single = tamaño_letra
            If zoomLevel >= 25 Then tamaño = tamaño_letra * zoomLevel / 100
            txtInforme.Font = New Font(FontFamily.GenericMonospace, tamaño)
        End Sub

        ''' <summary>
        ''' Asks for a file and writes the report there in the format its extension names.
        ''' </summary>
        Public Sub ExportReport()
            If origen Is Nothing Then Exit Sub
            Using dialogo As New Global.System.Windows.Forms.SaveFileDialog
                dialogo.Filter = "Archivo PDF (*.pdf)|*.pdf|Archivo HTML 4.0 (*.htm)|*.htm|Archivo Word (*.rtf)|*.rtf|Archivo Excel (*.xls)|*.xls"
                If dialogo.ShowDialog() <> Global.System.Windows.Forms.DialogResult.OK Then Exit Sub
                Dim formatos() As ExportFormatType = {ExportFormatType.PortableDocFormat, ExportFormatType.HTML40, ExportFormatType.RichText, ExportFormatType.Excel}
                CType(origen, Global.CrystalDecisions.CrystalReports.Engine.ReportDocument).ExportToDisk(formatos(dialogo.FilterIndex - 1), dialogo.FileName)
            End Using
        End Sub

        ''' <summary>
        ''' Prints the text shown, with the report's page margins, after the print dialog.
        ''' </summary>
        Public Sub PrintReport()
            If origen Is Nothing Then Exit Sub
            Try
                Using documento As New PrintDocument, dialogo As New Global.System.Windows.Forms.PrintDialog
                    Dim m As PageMargins = CType(origen, IReportSource).Margenes
                    ' twips (1/1440 in) to hundredths of an inch
                    If m.leftMargin + m.rightMargin + m.topMargin + m.bottomMargin > 0 Then
                        documento.DefaultPageSettings.Margins = New Margins(m.leftMargin \ 14, m.rightMargin \ 14, m.topMargin \ 14, m.bottomMargin \ 14)
                    End If
                    AddHandler documento.PrintPage, AddressOf ImprimirPagina
                    dialogo.Document = documento
                    If dialogo.ShowDialog() <> Global.System.Windows.Forms.DialogResult.OK Then Exit Sub
                    lineas_impresion = txtInforme.Text.Split(New String() {vbCrLf}, StringSplitOptions.None)
                    linea_impresion = 0
                    documento.Print()
                End Using
            Catch ex As Exception
                Global.System.Windows.Forms.MessageBox.Show("Error al imprimir: " & ex.Message, "NORNEDOR")
            End Try
        End Sub

        Private Sub ImprimirPagina(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Using letra As New Font(FontFamily.GenericMonospace, 8)
                Dim y As Single = e.MarginBounds.Top
                Dim alto As Single = letra.GetHeight(e.Graphics)
                While linea_impresion < lineas_impresion.Length AndAlso y + alto <= e.MarginBounds.Bottom
                    e.Graphics.DrawString(lineas_impresion(linea_impresion).Replace(vbTab, "  "), letra, Brushes.Black, e.MarginBounds.Left, y)
                    y += alto
                    linea_impresion += 1
                End While
            End Using
            e.HasMorePages = linea_impresion < lineas_impresion.Length
        End Sub

    End Class

End Namespace
