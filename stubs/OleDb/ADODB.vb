' Stands in for ADODB (ActiveX Data Objects). The program only declares Recordset variables and
' never uses them, so the type is all there is.
Namespace Global.ADODB

    Public Class Recordset
    End Class

End Namespace
