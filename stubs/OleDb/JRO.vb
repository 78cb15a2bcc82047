' Stands in for JRO (Jet and Replication Objects), used only to compact a Jet database. Here the
' SQLite database is written compacted to the destination with VACUUM INTO.
Imports Mono.Data.Sqlite

Namespace Global.JRO

    Public Class JetEngine

        ''' <summary>Writes the source database, compacted, to the destination, which must not exist.</summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim origen As String = Global.System.Data.OleDb.JetSql.RutaArchivo(SourceConnection)
            Dim destino As String = Global.System.Data.OleDb.JetSql.RutaArchivo(Destconnection)
            If Not IO.File.Exists(origen) Then Throw New Global.System.Data.OleDb.OleDbException("Could not find file '" & origen & "'.", Nothing)
            If IO.File.Exists(destino) Then Throw New Global.System.Data.OleDb.OleDbException("Database already exists.", Nothing)
            Using cnn As New SqliteConnection("Data Source=" & origen & ";Version=3")
                cnn.Open()
                Using cmd As New SqliteCommand("VACUUM INTO @destino", cnn)
                    cmd.Parameters.Add(New SqliteParameter("@destino", destino))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
