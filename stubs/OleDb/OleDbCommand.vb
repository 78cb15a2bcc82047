' Stands in for System.Data.OleDb.OleDbCommand, OleDbParameter, OleDbParameterCollection and
' OleDbType of the Jet 4.0 provider. The Jet SQL text is translated to SQLite (JetSql) and run
' through Mono.Data.Sqlite; the '?' placeholders take the parameters by position, as in Jet.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        Empty = 0
        SmallInt = 2
        [Integer] = 3
        [Single] = 4
        [Double] = 5
        Currency = 6
        [Date] = 7
        BSTR = 8
        [Boolean] = 11
        [Variant] = 12
        [Decimal] = 14
        TinyInt = 16
        BigInt = 20
        [Char] = 129
        WChar = 130
        Numeric = 131
        VarChar = 200
        LongVarChar = 201
        VarWChar = 202
        LongVarWChar = 203
        Binary = 128
        VarBinary = 204
        LongVarBinary = 205
    End Enum

    Public Class OleDbCommand
        Inherits DbCommand

        Private texto As String = ""
        Private conexion As OleDbConnection
        Private transaccion As OleDbTransaction
        Private parametros As New OleDbParameterCollection
        Private origen As UpdateRowSource = UpdateRowSource.Both
        Private espera As Integer = 30
        Private ultimo As SqliteCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String)
            texto = cmdText
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            texto = cmdText
            conexion = connection
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return texto
            End Get
            Set(ByVal value As String)
                texto = If(value, "")
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return espera
            End Get
            Set(ByVal value As Integer)
                espera = value
            End Set
        End Property

        ''' <summary>
        ''' Always gives Text and the setter drops its value, so StoredProcedure or TableDirect is
        ''' never honoured, whereas System.Data.OleDb's OleDbCommand keeps the set type and uses it.
        ''' </summary>
        Public Overrides Property CommandType As CommandType
            Get
                Return CommandType.Text
            End Get
            Set(ByVal value As CommandType)
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return origen
            End Get
            Set(ByVal value As UpdateRowSource)
                origen = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return conexion
            End Get
            Set(ByVal value As DbConnection)
                conexion = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return transaccion
            End Get
            Set(ByVal value As OleDbTransaction)
                transaccion = value
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return transaccion
            End Get
            Set(ByVal value As DbTransaction)
                transaccion = DirectCast(value, OleDbTransaction)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return parametros
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return parametros
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        ''' <summary>
        ''' Empty, so a running command is never stopped, whereas OleDbCommand.Cancel asks the
        ''' provider to cancel it.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Empty: each Execute call translates the text and builds its SQLite commands anew,
        ''' whereas OleDbCommand.Prepare creates a prepared version on the data source.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        ''' <summary>
        ''' Builds the SQLite commands for the text. The numbered placeholders (@p1...) that the
        ''' translation gave to the '?' take the parameters in their order.
        ''' </summary>
        Private Function Preparar() As List(Of SqliteCommand)
            If conexion Is Nothing OrElse conexion.sqlite Is Nothing Then
                Throw New InvalidOperationException("ExecuteNonQuery: Connection property has not been initialized or is not open.")
            End If
            Dim lista As New List(Of SqliteCommand)
            Dim sentencias As List(Of String)
            Try
                sentencias = JetSql.Traducir(texto, conexion.sqlite)
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
            For Each s As String In sentencias
                Dim cmd As New SqliteCommand(s, conexion.sqlite)
                If transaccion IsNot Nothing Then cmd.Transaction = transaccion.sqlite
                cmd.CommandTimeout = espera
                For i As Integer = 0 To parametros.Count - 1
                    Dim nombre As String = "@p" & (i + 1)
                    If s.Contains(nombre) Then
                        cmd.Parameters.Add(New SqliteParameter(nombre, parametros(i).ValorJet()))
                    End If
                Next
                lista.Add(cmd)
            Next
            Return lista
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Dim total As Integer = 0
            For Each cmd As SqliteCommand In Preparar()
                Try
                    total += Math.Max(cmd.ExecuteNonQuery(), 0)
                Catch ex As SqliteException
                    Throw New OleDbException(ex.Message, ex)
                Finally
                    cmd.Dispose()
                End Try
            Next
            Return total
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Dim resultado As Object = Nothing
            For Each cmd As SqliteCommand In Preparar()
                Try
                    resultado = cmd.ExecuteScalar()
                Catch ex As SqliteException
                    Throw New OleDbException(ex.Message, ex)
                Finally
                    cmd.Dispose()
                End Try
            Next
            Return resultado
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Dim lista As List(Of SqliteCommand) = Preparar()
            ' Only a SELECT returns rows; statements before it (none in practice) run first.
            For i As Integer = 0 To lista.Count - 2
                lista(i).ExecuteNonQuery()
                lista(i).Dispose()
            Next
            If ultimo IsNot Nothing Then ultimo.Dispose()
            ultimo = lista(lista.Count - 1)
            Try
                Return ultimo.ExecuteReader(behavior)
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso ultimo IsNot Nothing Then
                ultimo.Dispose()
                ultimo = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class OleDbParameter
        Inherits DbParameter

        Private tipo As OleDbType = OleDbType.Empty
        Private nombre As String = ""
        Private origen As String = ""

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Leaves OleDbType at Empty, so ValorJet passes the value on unconverted, whereas the real
        ''' constructor infers OleDbType from the value's type.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal value As Object)
            nombre = name
            Me.Value = value
        End Sub

        Public Sub New(ByVal name As String, ByVal dataType As OleDbType)
            nombre = name
            tipo = dataType
        End Sub

        Public Property OleDbType As OleDbType
            Get
                Return tipo
            End Get
            Set(ByVal value As OleDbType)
                tipo = value
            End Set
        End Property

        ''' <summary>
        ''' Here DbType is a separate value, Object by default, that never follows OleDbType,
        ''' whereas in System.Data.OleDb setting either one sets the other.
        ''' </summary>
        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Property ParameterName As String
            Get
                Return nombre
            End Get
            Set(ByVal value As String)
                nombre = If(value, "")
            End Set
        End Property

        Public Overrides Property SourceColumn As String
            Get
                Return origen
            End Get
            Set(ByVal value As String)
                origen = If(value, "")
            End Set
        End Property

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub

        ''' <summary>The value as Jet would store it for the declared OleDbType.</summary>
        Friend Function ValorJet() As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
            Select Case tipo
                Case OleDbType.Integer
                    Return CInt(Value)
                Case OleDbType.SmallInt
                    Return CShort(Value)
                Case OleDbType.BigInt
                    Return CLng(Value)
                Case OleDbType.Double
                    Return CDbl(Value)
                Case OleDbType.Boolean
                    Return CBool(Value)
                Case OleDbType.Char, OleDbType.WChar, OleDbType.VarChar, OleDbType.VarWChar,
                     OleDbType.LongVarChar, OleDbType.LongVarWChar, OleDbType.BSTR
                    Return CStr(Value)
            End Select
            Return Value
        End Function
    End Class

    Public Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private lista As New List(Of OleDbParameter)

        ''' <summary>
        ''' Takes Nothing and the same parameter twice without complaint, whereas
        ''' OleDbParameterCollection.Add throws ArgumentNullException or ArgumentException in those
        ''' cases.
        ''' </summary>
        Public Overloads Function Add(ByVal value As OleDbParameter) As OleDbParameter
            lista.Add(value)
            Return value
        End Function

        Public Overloads Function Add(ByVal parameterName As String, ByVal dataType As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, dataType))
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, value))
        End Function

        Public Overloads Overrides Function Add(ByVal value As Object) As Integer
            lista.Add(DirectCast(value, OleDbParameter))
            Return lista.Count - 1
        End Function

        Default Public Shadows Property Item(ByVal index As Integer) As OleDbParameter
            Get
                Return lista(index)
            End Get
            Set(ByVal value As OleDbParameter)
                lista(index) = value
            End Set
        End Property

        Default Public Shadows Property Item(ByVal parameterName As String) As OleDbParameter
            Get
                Return lista(IndexOf(parameterName))
            End Get
            Set(ByVal value As OleDbParameter)
                lista(IndexOf(parameterName)) = value
            End Set
        End Property

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return lista.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return lista
            End Get
        End Property

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            lista.Clear()
        End Sub

        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return lista.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            DirectCast(lista, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return lista.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return lista(index)
        End Function

        Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Return lista(IndexOf(parameterName))
        End Function

        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Return lista.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return lista.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            lista.Insert(index, DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            lista.Remove(DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            lista.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            lista.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            lista(index) = DirectCast(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            lista(IndexOf(parameterName)) = DirectCast(value, OleDbParameter)
        End Sub
    End Class

End Namespace
