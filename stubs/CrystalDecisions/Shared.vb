' Stand-in for the Crystal Reports engine and viewer (CrystalDecisions.Shared): the export formats and page
' margins frmReportViewer and frmReportCO pass to the stand-in ReportDocument.

Namespace Global.CrystalDecisions.Shared

    ''' <summary>
    ''' Formats ExportToDisk takes. HTML40 is written as HTML tables, the others as tab-separated text.
    ''' </summary>
    Public Enum ExportFormatType
        PortableDocFormat
        HTML40
        RichText
        Excel
    End Enum

    ''' <summary>
    ''' Page margins in twips (1/1440 inch).
    ''' </summary>
    Public Structure PageMargins
        Public topMargin As Integer
        Public bottomMargin As Integer
        Public leftMargin As Integer
        Public rightMargin As Integer
    End Structure

End Namespace

Namespace Global.CrystalDecisions.ReportSource

    ''' <summary>
    ''' What the stand-in viewer shows: the text of a report's tables.
    ''' </summary>
    Public Interface IReportSource
        Function TextoInforme() As String
        ReadOnly Property Margenes As Global.CrystalDecisions.[Shared].PageMargins
    End Interface

End Namespace
