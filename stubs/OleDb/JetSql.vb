' Part of the stand-in for the Jet 4.0 OLE DB provider: turns the Jet SQL that the program sends
' into SQLite SQL, and gives SQLite Jet's LIKE (ANSI-92 wildcards % _ and [..] classes, case
' ignored). Only the Jet forms the program uses are translated:
'   DELETE * FROM t              -> DELETE FROM t
'   SELECT TOP n ...             -> SELECT ... LIMIT n
'   LEN(x)                       -> LENGTH(x)
'   2AND, 2OR (number, keyword)  -> 2 AND, 2 OR (Jet reads the number, then the keyword)
'   "text" string literals       -> 'text'
'   ? placeholders               -> @p1, @p2... (bound by position)
'   COUNTER [PRIMARY KEY]        -> INTEGER [PRIMARY KEY AUTOINCREMENT]
'   TEXT/LONGTEXT/MEMO columns   -> the same, COLLATE NOCASE (Jet compares text ignoring case)
'   CREATE INDEX 'name' ON t(..) -> CREATE INDEX [t_name] ON t(..) (Jet index names are per table)
'   ALTER TABLE t ADD [COLUMN] a, b      -> one ALTER TABLE t ADD COLUMN per column
'   ALTER TABLE t DROP [COLUMN] c        -> ALTER TABLE t DROP COLUMN c
'   ALTER TABLE t ADD PRIMARY KEY(c)     -> the table is rebuilt with the key
'   SELECT * INTO t FROM s ...           -> CREATE TABLE t (the columns of s, no keys) + INSERT
'   CREATE TABLE, real/currency columns  -> + triggers storing a text such as '12,5' as the number
'                                           it reads in the current culture (JETNUM), as Jet does
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Module JetSql

        Private Const Marca As Char = ChrW(1)
        Private registradas As Boolean

        Friend Sub RegistrarFunciones()
            If registradas Then Return
            registradas = True
            SqliteFunction.RegisterFunction(GetType(JetLike))
            SqliteFunction.RegisterFunction(GetType(JetNum))
        End Sub

        ''' <summary>The "Data Source" of a Jet connection string, as a path SQLite can open.</summary>
        Friend Function RutaArchivo(ByVal cadena As String) As String
            For Each parte As String In If(cadena, "").Split(";"c)
                Dim i As Integer = parte.IndexOf("="c)
                If i > 0 AndAlso parte.Substring(0, i).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Dim ruta As String = parte.Substring(i + 1).Trim().Trim(""""c)
                    If IO.Path.DirectorySeparatorChar = "/"c Then ruta = ruta.Replace("\"c, "/"c)
                    Return ruta
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' The SQLite statements for one Jet statement. The connection is read for the forms that
        ''' need the table's columns (SELECT INTO, ADD PRIMARY KEY).
        ''' </summary>
        Friend Function Traducir(ByVal sql As String, ByVal cnn As SqliteConnection) As List(Of String)
            Dim literales As New List(Of String)
            Dim m As String = Enmascarar(sql, literales).Trim()
            While m.EndsWith(";")
                m = m.Substring(0, m.Length - 1).TrimEnd()
            End While
            Dim op As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
            Dim res As New List(Of String)
            Dim g As Match

            m = Regex.Replace(m, "^DELETE\s+\*\s+FROM\b", "DELETE FROM", op)
            m = Regex.Replace(m, "\bLEN\s*\(", "LENGTH(", op)
            m = Regex.Replace(m, "(?<![\w.])(\d+(\.\d+)?)(?=(AND|OR)\b)", "$1 ", op)
            g = Regex.Match(m, "^SELECT\s+TOP\s+(\d+)\s+(.*)$", op)
            If g.Success Then m = "SELECT " & g.Groups(2).Value & " LIMIT " & g.Groups(1).Value

            If Regex.IsMatch(m, "^(CREATE\s+TABLE|ALTER\s+TABLE)\b", op) Then
                m = Regex.Replace(m, "\bCOUNTER\s+PRIMARY\s+KEY\b", "INTEGER PRIMARY KEY AUTOINCREMENT", op)
                m = Regex.Replace(m, "\bCOUNTER\b", "INTEGER", op)
                m = Regex.Replace(m, "(?<=\s)(LONGTEXT|MEMO|TEXT)\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", op)
            End If

            g = Regex.Match(m, "^CREATE\s+(UNIQUE\s+)?INDEX\s+(\S+)\s+ON\s+\[?(\w+)\]?\s*(\(.*)$", op)
            If g.Success Then
                Dim nombre As String = Desenmascarar(g.Groups(2).Value, literales).Trim("'"c, "["c, "]"c, """"c)
                m = "CREATE " & g.Groups(1).Value & "INDEX [" & g.Groups(3).Value & "_" & nombre & "] ON [" & g.Groups(3).Value & "]" & g.Groups(4).Value
            End If

            g = Regex.Match(m, "^ALTER\s+TABLE\s+(\[?\w+\]?)\s+DROP\s+(COLUMN\s+)?(.*)$", op)
            If g.Success Then m = "ALTER TABLE " & g.Groups(1).Value & " DROP COLUMN " & g.Groups(3).Value

            g = Regex.Match(m, "^ALTER\s+TABLE\s+\[?(\w+)\]?\s+ADD\s+PRIMARY\s+KEY\s*\((.*)\)$", op)
            If g.Success Then
                res.AddRange(ConClave(g.Groups(1).Value, g.Groups(2).Value, cnn))
                Return res
            End If

            g = Regex.Match(m, "^ALTER\s+TABLE\s+(\[?\w+\]?)\s+ADD\s+(COLUMN\s+)?(.*)$", op)
            If g.Success Then
                For Each columna As String In PartirComas(g.Groups(3).Value)
                    res.Add(Desenmascarar("ALTER TABLE " & g.Groups(1).Value & " ADD COLUMN " & columna.Trim(), literales))
                Next
                Return res
            End If

            g = Regex.Match(m, "^SELECT\s+\*\s+INTO\s+\[?(\w+)\]?\s+FROM\s+\[?(\w+)\]?(.*)$", op)
            If g.Success Then
                Dim defs As New List(Of String)
                For Each c As String() In Columnas(g.Groups(2).Value, cnn)
                    defs.Add(Definicion(c(0), c(1)))
                Next
                res.Add("CREATE TABLE [" & g.Groups(1).Value & "] (" & String.Join(", ", defs) & ")")
                res.Add(Desenmascarar("INSERT INTO [" & g.Groups(1).Value & "] SELECT * FROM [" & g.Groups(2).Value & "]" & g.Groups(3).Value, literales))
                Return res
            End If

            res.Add(Desenmascarar(m, literales))
            g = Regex.Match(m, "^CREATE\s+TABLE\s+\[?(\w+)\]?\s*\((.*)\)$", op)
            If g.Success Then
                ' Jet stores a number given as text ('12,5') in a real or currency column as the number
                ' it reads in the current culture; SQLite would keep the text: triggers convert it.
                Dim nums As New List(Of String)
                For Each c As String In PartirComas(g.Groups(2).Value)
                    Dim d As Match = Regex.Match(c.Trim(), "^\[?(\w+)\]?\s+(DOUBLE|SINGLE|FLOAT|REAL|CURRENCY|MONEY|DECIMAL|NUMERIC)\b", op)
                    If d.Success Then nums.Add("[" & d.Groups(1).Value & "]")
                Next
                For Each suceso As String In If(nums.Count = 0, {}, {"INSERT", "UPDATE"})
                    res.Add("CREATE TRIGGER [" & g.Groups(1).Value & "_jetnum_" & suceso & "] AFTER " & suceso & " ON [" & g.Groups(1).Value & "] WHEN " &
                            String.Join(" OR ", nums.Select(Function(n) "typeof(NEW." & n & ")='text'")) & " BEGIN UPDATE [" & g.Groups(1).Value & "] SET " &
                            String.Join(", ", nums.Select(Function(n) n & "=JETNUM(" & n & ")")) & " WHERE rowid=NEW.rowid; END")
                Next
            End If
            Return res
        End Function

        ''' <summary>
        ''' Puts a mark for each string literal ('..' or Jet's "..") and numbers the '?' outside them.
        ''' </summary>
        Private Function Enmascarar(ByVal sql As String, ByVal literales As List(Of String)) As String
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            Dim n As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                If c = "'"c OrElse c = """"c Then
                    Dim contenido As New StringBuilder
                    Dim j As Integer = i + 1
                    While j < sql.Length
                        If sql(j) = c Then
                            If j + 1 < sql.Length AndAlso sql(j + 1) = c Then
                                contenido.Append(c)
                                j += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        contenido.Append(sql(j))
                        j += 1
                    End While
                    literales.Add("'" & contenido.ToString().Replace("'", "''") & "'")
                    sb.Append(Marca).Append(literales.Count - 1).Append(Marca)
                    i = j + 1
                ElseIf c = "["c Then
                    Dim j As Integer = sql.IndexOf("]"c, i)
                    If j < 0 Then j = sql.Length - 1
                    sb.Append(sql, i, j - i + 1)
                    i = j + 1
                ElseIf c = "?"c Then
                    n += 1
                    sb.Append("@p").Append(n)
                    i += 1
                Else
                    sb.Append(c)
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

        Private Function Desenmascarar(ByVal m As String, ByVal literales As List(Of String)) As String
            Return Regex.Replace(m, Marca & "(\d+)" & Marca, Function(x) literales(CInt(x.Groups(1).Value)))
        End Function

        Private Function PartirComas(ByVal texto As String) As List(Of String)
            Dim partes As New List(Of String)
            Dim nivel As Integer = 0
            Dim inicio As Integer = 0
            For i As Integer = 0 To texto.Length - 1
                Select Case texto(i)
                    Case "("c : nivel += 1
                    Case ")"c : nivel -= 1
                    Case ","c
                        If nivel = 0 Then
                            partes.Add(texto.Substring(inicio, i - inicio))
                            inicio = i + 1
                        End If
                End Select
            Next
            partes.Add(texto.Substring(inicio))
            Return partes
        End Function

        ''' <summary>Name and declared type of each column of the table (PRAGMA table_info).</summary>
        Private Function Columnas(ByVal tabla As String, ByVal cnn As SqliteConnection) As List(Of String())
            Dim lista As New List(Of String())
            Using cmd As New SqliteCommand("PRAGMA table_info([" & tabla & "])", cnn)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        lista.Add(New String() {r("name").ToString(), r("type").ToString()})
                    End While
                End Using
            End Using
            If lista.Count = 0 Then Throw New OleDbException("The Microsoft Jet database engine cannot find the input table or query '" & tabla & "'.", Nothing)
            Return lista
        End Function

        Private Function Definicion(ByVal nombre As String, ByVal tipo As String) As String
            Dim d As String = "[" & nombre & "] " & tipo
            If Regex.IsMatch(tipo, "^(LONGTEXT|MEMO|TEXT)\b", RegexOptions.IgnoreCase) Then d &= " COLLATE NOCASE"
            Return d
        End Function

        ''' <summary>
        ''' SQLite can't add a key to a table: it is made again from its own CREATE text with the
        ''' key added, the rows copied, and its indexes made again.
        ''' </summary>
        Private Function ConClave(ByVal tabla As String, ByVal clave As String, ByVal cnn As SqliteConnection) As List(Of String)
            Dim res As New List(Of String)
            Dim crear As String = Nothing
            Dim indices As New List(Of String)
            Using cmd As New SqliteCommand("SELECT type, sql FROM sqlite_master WHERE tbl_name=@t COLLATE NOCASE AND sql IS NOT NULL", cnn)
                cmd.Parameters.Add(New SqliteParameter("@t", tabla))
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        If r.GetString(0) = "table" Then crear = r.GetString(1) Else indices.Add(r.GetString(1))
                    End While
                End Using
            End Using
            If crear Is Nothing Then Throw New OleDbException("Cannot find table '" & tabla & "'.", Nothing)
            Dim temporal As String = tabla & "_jetclave"
            crear = Regex.Replace(crear, "^\s*CREATE\s+TABLE\s+(\[[^\]]*\]|""[^""]*""|[^\s(]+)\s*\(", "CREATE TABLE [" & temporal & "] (", RegexOptions.IgnoreCase)
            crear = crear.TrimEnd()
            crear = crear.Substring(0, crear.Length - 1) & ", PRIMARY KEY(" & clave & "))"
            res.Add(crear)
            res.Add("INSERT INTO [" & temporal & "] SELECT * FROM [" & tabla & "]")
            res.Add("DROP TABLE [" & tabla & "]")
            res.Add("ALTER TABLE [" & temporal & "] RENAME TO [" & tabla & "]")
            res.AddRange(indices)
            Return res
        End Function

    End Module

    ''' <summary>A text that reads as a number in the current culture ("12,5"), as that number; else as it is.</summary>
    <SqliteFunction(Name:="JETNUM", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetNum
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim d As Double
            If TypeOf args(0) Is String AndAlso Double.TryParse(CStr(args(0)), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture, d) Then Return d
            Return args(0)
        End Function
    End Class

    ''' <summary>Jet's LIKE: X LIKE Y calls like(Y, X).</summary>
    <SqliteFunction(Name:="like", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetLike
        Inherits SqliteFunction

        Private Shared patrones As New Dictionary(Of String, Regex)

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) OrElse args(1) Is Nothing OrElse IsDBNull(args(1)) Then Return DBNull.Value
            Dim patron As String = Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture)
            Dim re As Regex = Nothing
            SyncLock patrones
                If Not patrones.TryGetValue(patron, re) Then
                    re = New Regex(ARegex(patron), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
                    patrones(patron) = re
                End If
            End SyncLock
            Return If(re.IsMatch(Convert.ToString(args(1), Globalization.CultureInfo.InvariantCulture)), 1L, 0L)
        End Function

        Private Shared Function ARegex(ByVal patron As String) As String
            Dim sb As New StringBuilder("^")
            Dim i As Integer = 0
            While i < patron.Length
                Dim c As Char = patron(i)
                Select Case c
                    Case "%"c : sb.Append(".*")
                    Case "_"c : sb.Append(".")
                    Case "["c
                        Dim j As Integer = patron.IndexOf("]"c, i + 1)
                        If j < 0 Then
                            sb.Append(Regex.Escape(c))
                        Else
                            Dim clase As String = patron.Substring(i + 1, j - i - 1)
                            Dim negada As Boolean = clase.StartsWith("!")
                            If negada Then clase = clase.Substring(1)
                            Dim cs As New StringBuilder
                            For Each k As Char In clase
                                If k = "-"c Then cs.Append("-") Else cs.Append(Regex.Escape(k.ToString()).Replace("]", "\]"))
                            Next
                            sb.Append("[").Append(If(negada, "^", "")).Append(cs.ToString()).Append("]")
                            i = j
                        End If
                    Case Else
                        sb.Append(Regex.Escape(c.ToString()))
                End Select
                i += 1
            End While
            Return sb.Append("$").ToString()
        End Function
    End Class

End Namespace
