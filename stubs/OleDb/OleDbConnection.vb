' Stands in for System.Data.OleDb.OleDbConnection, OleDbTransaction and OleDbException with the
' Jet 4.0 provider (Provider=Microsoft.Jet.OLEDB.4.0), which Mono does not implement. The
' database file named by "Data Source" is opened with SQLite through Mono.Data.Sqlite; the rest
' of the connection string (provider, password...) is read and ignored.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits DbConnection

        Private cadena As String = ""
        Friend sqlite As SqliteConnection

        Shared Sub New()
            JetSql.RegistrarFunciones()
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            cadena = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return cadena
            End Get
            Set(ByVal value As String)
                cadena = If(value, "")
            End Set
        End Property

        ''' <summary>The file named by "Data Source", with Windows separators turned to '/'.</summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return JetSql.RutaArchivo(cadena)
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return DataSource
            End Get
        End Property

        ''' <summary>
        ''' A fixed version string, returned even while the connection is closed; the real
        ''' OleDbConnection gets it from the provider and throws InvalidOperationException when
        ''' closed.
        ''' </summary>
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If sqlite Is Nothing Then Return ConnectionState.Closed
                Return sqlite.State
            End Get
        End Property

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            Dim ruta As String = DataSource
            If ruta = "" OrElse Not IO.File.Exists(ruta) Then
                Throw New OleDbException("Could not find file '" & ruta & "'.", Nothing)
            End If
            sqlite = New SqliteConnection("Data Source=" & ruta & ";Version=3;Synchronous=Off")
            Try
                sqlite.Open()
            Catch ex As SqliteException
                sqlite = Nothing
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Sub

        Public Overrides Sub Close()
            If sqlite IsNot Nothing Then
                sqlite.Close()
                sqlite.Dispose()
                sqlite = Nothing
            End If
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return DirectCast(BeginDbTransaction(IsolationLevel.ReadCommitted), OleDbTransaction)
        End Function

        ''' <summary>
        ''' The requested isolation level is ignored, and every transaction reports ReadCommitted;
        ''' the real OleDbConnection passes the level to the provider.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            If sqlite Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
            Return New OleDbTransaction(Me, sqlite.BeginTransaction())
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class OleDbTransaction
        Inherits DbTransaction

        Private conexion As OleDbConnection
        Friend sqlite As SqliteTransaction

        Friend Sub New(ByVal cnn As OleDbConnection, ByVal trans As SqliteTransaction)
            conexion = cnn
            sqlite = trans
        End Sub

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return conexion
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return IsolationLevel.ReadCommitted
            End Get
        End Property

        Public Overrides Sub Commit()
            sqlite.Commit()
        End Sub

        Public Overrides Sub Rollback()
            sqlite.Rollback()
        End Sub
    End Class

    Public Class OleDbException
        Inherits DbException

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

End Namespace
