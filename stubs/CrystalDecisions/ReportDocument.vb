' Stand-in for the Crystal Reports engine and viewer (CrystalDecisions.CrystalReports.Engine): a plain report
' document that keeps the data it is given and renders its tables as they are. The .rpt layout named by Load is
' not read (a missing file is no error): there is no layout, so a table is a DataTable handed to SetDataSource,
' and report objects and sections are kept by name only for the size and position tweaks the code makes.
' ExportToDisk writes the tables (an HTML table each for HTML40, tab-separated text for the other formats).
Imports System.IO
Imports System.Text
Imports CrystalDecisions.Shared

Namespace Global.CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Inherits System.ComponentModel.Component
        Implements CrystalDecisions.ReportSource.IReportSource

        Private archivo As String = ""
        Private cargado As Boolean
        Private datos_propios As Boolean
        Private base_datos As New Database
        Private definicion As New ReportDefinition
        Private opciones As New PrintOptions
        Private subinformes As New Dictionary(Of String, ReportDocument)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Takes the layout's path. The stand-in reads no layout, so the file need not exist.
        ''' </summary>
        Public Sub Load(ByVal filename As String)
            archivo = filename
            cargado = True
        End Sub

        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return cargado
            End Get
        End Property

        ''' <summary>
        ''' Takes a copy of each table of a DataSet (or of one DataTable) as the report's tables.
        ''' </summary>
        Public Sub SetDataSource(ByVal dataSet As Object)
            base_datos = New Database
            If TypeOf dataSet Is DataSet Then
                For Each t As DataTable In CType(dataSet, DataSet).Tables
                    base_datos.Tables.Agregar(New Table(t.TableName, t.Copy()))
                Next
            ElseIf TypeOf dataSet Is DataTable Then
                base_datos.Tables.Agregar(New Table(CType(dataSet, DataTable).TableName, CType(dataSet, DataTable).Copy()))
            Else
                Throw New ArgumentException("Origen de datos no admitido")
            End If
            datos_propios = True
        End Sub

        ''' <summary>
        ''' A layout names its tables; without one, a document given no data has one unnamed table that
        ''' stands for them until its Location is pointed at an XML data file.
        ''' </summary>
        Public ReadOnly Property Database As Database
            Get
                If Not datos_propios AndAlso base_datos.Tables.Count = 0 Then base_datos.Tables.Agregar(New Table("", New DataTable))
                Return base_datos
            End Get
        End Property

        ''' <summary>
        ''' The stand-in has no layout to check the data against: it only requires a loaded report.
        ''' </summary>
        Public Sub VerifyDatabase()
            If Not cargado Then Throw New InvalidOperationException("Informe no cargado")
        End Sub

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Return definicion
            End Get
        End Property

        Public ReadOnly Property PrintOptions As PrintOptions
            Get
                Return opciones
            End Get
        End Property

        ''' <summary>
        ''' A subreport sees its parent's tables until it is given data of its own; only then is it
        ''' rendered, after the parent's tables.
        ''' </summary>
        Public Function OpenSubreport(ByVal subreportName As String) As ReportDocument
            If Not subinformes.ContainsKey(subreportName) Then
                Dim sub_informe As New ReportDocument
                sub_informe.Load(subreportName)
                For i As Integer = 0 To base_datos.Tables.Count - 1
                    sub_informe.base_datos.Tables.Agregar(New Table(base_datos.Tables.Item(i).Name, base_datos.Tables.Item(i).Datos))
                Next
                subinformes.Add(subreportName, sub_informe)
            End If
            Return subinformes(subreportName)
        End Function

        Public Sub ExportToDisk(ByVal formatType As ExportFormatType, ByVal fileName As String)
            If formatType = ExportFormatType.HTML40 Then
                Dim html As New StringBuilder
                html.AppendLine("<html><head><meta charset=""utf-8""><title>" & Net.WebUtility.HtmlEncode(Path.GetFileNameWithoutExtension(archivo)) & "</title></head><body>")
                EscribirHTML(html)
                html.AppendLine("</body></html>")
                File.WriteAllText(fileName, html.ToString, Encoding.UTF8)
            Else
                File.WriteAllText(fileName, TextoInforme(), Encoding.UTF8)
            End If
        End Sub

        ''' <summary>
        ''' The tables as text: a line with the table's name, one with its columns, one per row (tab-separated).
        ''' </summary>
        Public Function TextoInforme() As String Implements CrystalDecisions.ReportSource.IReportSource.TextoInforme
            Dim texto As New StringBuilder
            For i As Integer = 0 To base_datos.Tables.Count - 1
                Dim t As DataTable = base_datos.Tables.Item(i).Datos
                texto.AppendLine("[" & base_datos.Tables.Item(i).Name & "]")
                Dim columnas As New List(Of String)
                For Each c As DataColumn In t.Columns
                    columnas.Add(c.ColumnName)
                Next
                texto.AppendLine(String.Join(vbTab, columnas))
                For Each fila As DataRow In t.Rows
                    If fila.RowState = DataRowState.Deleted Then Continue For
                    Dim valores As New List(Of String)
                    For Each v As Object In fila.ItemArray
                        valores.Add(Valor(v))
                    Next
                    texto.AppendLine(String.Join(vbTab, valores))
                Next
                texto.AppendLine()
            Next
            For Each s As KeyValuePair(Of String, ReportDocument) In subinformes
                If s.Value.datos_propios Then
                    texto.AppendLine("== " & s.Key & " ==")
                    texto.Append(s.Value.TextoInforme())
                End If
            Next
            Return texto.ToString
        End Function

        Private Sub EscribirHTML(ByVal html As StringBuilder)
            For i As Integer = 0 To base_datos.Tables.Count - 1
                Dim t As DataTable = base_datos.Tables.Item(i).Datos
                html.AppendLine("<h3>" & Net.WebUtility.HtmlEncode(base_datos.Tables.Item(i).Name) & "</h3>")
                html.Append("<table border=""1""><tr>")
                For Each c As DataColumn In t.Columns
                    html.Append("<th>" & Net.WebUtility.HtmlEncode(c.ColumnName) & "</th>")
                Next
                html.AppendLine("</tr>")
                For Each fila As DataRow In t.Rows
                    If fila.RowState = DataRowState.Deleted Then Continue For
                    html.Append("<tr>")
                    For Each v As Object In fila.ItemArray
                        html.Append("<td>" & Net.WebUtility.HtmlEncode(Valor(v)) & "</td>")
                    Next
                    html.AppendLine("</tr>")
                Next
                html.AppendLine("</table>")
            Next
            For Each s As KeyValuePair(Of String, ReportDocument) In subinformes
                If s.Value.datos_propios Then
                    html.AppendLine("<h2>" & Net.WebUtility.HtmlEncode(s.Key) & "</h2>")
                    s.Value.EscribirHTML(html)
                End If
            Next
        End Sub

        Private Shared Function Valor(ByVal v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Return Convert.ToString(v).Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " ")
        End Function

        Public ReadOnly Property Margenes As PageMargins Implements CrystalDecisions.ReportSource.IReportSource.Margenes
            Get
                Return opciones.Margenes
            End Get
        End Property

    End Class

    Public Class Database
        Private tablas As New Tables

        Public ReadOnly Property Tables As Tables
            Get
                Return tablas
            End Get
        End Property
    End Class

    Public Class Tables
        Private lista As New List(Of Table)

        Public ReadOnly Property Count As Integer
            Get
                Return lista.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Table
            Get
                Return lista(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal tableName As String) As Table
            Get
                For Each t As Table In lista
                    If String.Compare(t.Name, tableName, True) = 0 Then Return t
                Next
                Throw New ArgumentException("La tabla " & tableName & " no está en el informe")
            End Get
        End Property

        Friend Sub Agregar(ByVal t As Table)
            t.Propietario = Me
            lista.Add(t)
        End Sub

        ''' <summary>
        ''' Fills the tables from an XML data file (DataSet.WriteXml): each table of the file fills the
        ''' table of that name, or is added; the unnamed table of a document without layout goes.
        ''' </summary>
        Friend Sub LeerXml(ByVal ruta As String)
            Dim ds As New DataSet
            ds.ReadXml(ruta)
            lista.RemoveAll(Function(t) t.Name = "")
            For Each dt As DataTable In ds.Tables
                Dim t As Table = lista.Find(Function(x) String.Compare(x.Name, dt.TableName, True) = 0)
                If t Is Nothing Then Agregar(New Table(dt.TableName, dt)) Else t.SetDataSource(dt)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One table of the report: a name and the DataTable that fills it.
    ''' </summary>
    Public Class Table
        Private nombre As String
        Friend Datos As DataTable
        Private ubicacion As String = ""
        Private campos As Fields
        Friend Propietario As Tables

        Friend Sub New(ByVal nombre As String, ByVal datos As DataTable)
            Me.nombre = nombre
            Me.Datos = datos
            campos = New Fields(datos)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return nombre
            End Get
        End Property

        ''' <summary>
        ''' Where the table's data lives. An XML data file is read into the report's tables; other
        ''' locations are kept only.
        ''' </summary>
        Public Property Location As String
            Get
                Return ubicacion
            End Get
            Set(ByVal value As String)
                ubicacion = value
                If value.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(value) AndAlso Propietario IsNot Nothing Then Propietario.LeerXml(value)
            End Set
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return campos
            End Get
        End Property

        ''' <summary>
        ''' Fills this table (it keeps its name) with a copy of another DataTable; Nothing leaves it without rows.
        ''' </summary>
        Public Sub SetDataSource(ByVal val As Object)
            Datos = If(val Is Nothing, Datos.Clone(), CType(val, DataTable).Copy())
            campos = New Fields(Datos)
        End Sub
    End Class

    ''' <summary>
    ''' The fields of a table: its DataTable's columns.
    ''' </summary>
    Public Class Fields
        Implements IDisposable

        Private columnas As DataColumnCollection

        Friend Sub New(ByVal datos As DataTable)
            columnas = datos.Columns
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            columnas = Nothing
        End Sub
    End Class

    Public Class ReportDefinition
        Private objetos As New ReportObjects
        Private secciones As New Sections

        Public ReadOnly Property ReportObjects As ReportObjects
            Get
                Return objetos
            End Get
        End Property

        Public ReadOnly Property Sections As Sections
            Get
                Return secciones
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Report objects by name. Without a layout an object is made the first time its name is asked for.
    ''' </summary>
    Public Class ReportObjects
        Private lista As New List(Of ReportObject)

        Public ReadOnly Property Count As Integer
            Get
                Return lista.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ReportObject
            Get
                Return lista(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As ReportObject
            Get
                For Each o As ReportObject In lista
                    If String.Compare(o.Name, name, True) = 0 Then Return o
                Next
                Dim nuevo As New ReportObject(name)
                lista.Add(nuevo)
                Return nuevo
            End Get
        End Property
    End Class

    Public Class ReportObject
        Private nombre As String
        Public Property Height As Integer
        Public Property Width As Integer
        Public Property Left As Integer
        Public Property Top As Integer

        Friend Sub New(ByVal nombre As String)
            Me.nombre = nombre
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return nombre
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Sections by position or name. Without a layout a section is made the first time its name is asked for.
    ''' </summary>
    Public Class Sections
        Private lista As New List(Of Section)

        Public ReadOnly Property Count As Integer
            Get
                Return lista.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Section
            Get
                Return lista(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Section
            Get
                For Each s As Section In lista
                    If String.Compare(s.Name, name, True) = 0 Then Return s
                Next
                Dim nueva As New Section(name)
                lista.Add(nueva)
                Return nueva
            End Get
        End Property
    End Class

    Public Class Section
        Private nombre As String
        Private objetos As New ReportObjects
        Public Property Height As Integer

        Friend Sub New(ByVal nombre As String)
            Me.nombre = nombre
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return nombre
            End Get
        End Property

        Public ReadOnly Property ReportObjects As ReportObjects
            Get
                Return objetos
            End Get
        End Property
    End Class

    Public Class PrintOptions
        Friend Margenes As PageMargins

        Public Sub ApplyPageMargins(ByVal margins As PageMargins)
            Margenes = margins
        End Sub
    End Class

End Namespace
