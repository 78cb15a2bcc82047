' Stands in for ADODB (ActiveX Data Objects). The program only declares Recordset variables and
' never uses them, so the type is all there is, and closes the connection ADOX.Catalog.Create leaves.
Namespace Global.ADODB

    Public Class Recordset
    End Class

    ''' <summary>The SQLite file is not held open after Create, so Close has nothing to release.</summary>
    Public Class Connection
        Public Sub Close()
        End Sub
    End Class

End Namespace
