' Stands in for System.Data.OleDb.OleDbDataAdapter and OleDbCommandBuilder of the Jet 4.0
' provider. Fill and Update are ADO.NET's own (DbDataAdapter) over the OleDbCommand stand-in; the
' builder writes the INSERT/UPDATE/DELETE of a single-table SELECT with '?' placeholders and
' [bracketed] names, finding the rows by their primary key.
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Event RowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            Me.SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property

        Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        Inherits DbCommandBuilder

        Public Sub New()
            QuotePrefix = "["
            QuoteSuffix = "]"
            ' The rows are found by their key alone: the stored REAL/date texts of SQLite need not
            ' compare equal to the values read back.
            ConflictOption = ConflictOption.OverwriteChanges
        End Sub

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            Me.New()
            DataAdapter = adapter
        End Sub

        Public Shadows Property DataAdapter As OleDbDataAdapter
            Get
                Return DirectCast(MyBase.DataAdapter, OleDbDataAdapter)
            End Get
            Set(ByVal value As OleDbDataAdapter)
                MyBase.DataAdapter = value
            End Set
        End Property

        Public Overrides Function QuoteIdentifier(ByVal unquotedIdentifier As String) As String
            Return "[" & unquotedIdentifier & "]"
        End Function

        ' Jet hands a UNIQUE column as key information (the listings' Capitulos([codigo] UNIQUE));
        ' SQLite's schema gives none, so a table without a primary key is keyed by a one-column unique index.
        Protected Overrides Function GetSchemaTable(ByVal sourceCommand As DbCommand) As DataTable
            Dim t As DataTable = MyBase.GetSchemaTable(sourceCommand)
            If t.Rows.Count = 0 OrElse t.Select("IsKey = True").Length > 0 Then Return t
            Dim cnn As Mono.Data.Sqlite.SqliteConnection = DirectCast(sourceCommand.Connection, OleDbConnection).sqlite
            Dim indices As New DataTable, columnas As New DataTable
            Using da As New Mono.Data.Sqlite.SqliteDataAdapter("PRAGMA index_list([" & t.Rows(0)("BaseTableName").ToString & "])", cnn)
                da.Fill(indices)
            End Using
            For Each indice As DataRow In indices.Select("unique = 1")
                columnas.Clear()
                Using da As New Mono.Data.Sqlite.SqliteDataAdapter("PRAGMA index_info([" & indice("name").ToString & "])", cnn)
                    da.Fill(columnas)
                End Using
                If columnas.Rows.Count = 1 Then
                    For Each fila As DataRow In t.Select("BaseColumnName = '" & columnas.Rows(0)("name").ToString & "'")
                        fila("IsKey") = True
                        fila("IsUnique") = True
                    Next
                    Exit For
                End If
            Next
            Return t
        End Function

        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal row As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
        End Sub

        Protected Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return "p" & parameterOrdinal
        End Function

        Protected Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            Return "?"
        End Function

        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
            Dim da As OleDbDataAdapter = DirectCast(adapter, OleDbDataAdapter)
            If adapter Is MyBase.DataAdapter Then
                RemoveHandler da.RowUpdating, AddressOf AlActualizarFila
            Else
                AddHandler da.RowUpdating, AddressOf AlActualizarFila
            End If
        End Sub

        Private Sub AlActualizarFila(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
    End Class

End Namespace
