' Stands in for ADOX (Microsoft ADO Extensions for DDL), used only to create an empty Jet
' database file. Here the file is an empty SQLite database, opened afterwards through the
' System.Data.OleDb stand-in.
Imports Mono.Data.Sqlite

Namespace Global.ADOX

    Public Class Catalog

        Public Property ActiveConnection As New Global.ADODB.Connection

        ''' <summary>Creates the empty database at the connection string's Data Source.</summary>
        Public Function Create(ByVal ConnectString As String) As Object
            Dim ruta As String = Global.System.Data.OleDb.JetSql.RutaArchivo(ConnectString)
            If ruta = "" Then Throw New ArgumentException("Data Source missing in the connection string.")
            If IO.File.Exists(ruta) Then Throw New Global.System.Data.OleDb.OleDbException("Database already exists.", Nothing)
            SqliteConnection.CreateFile(ruta)
            Return Nothing
        End Function

    End Class

End Namespace
