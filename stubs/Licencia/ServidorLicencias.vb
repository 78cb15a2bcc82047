' Stand-in for the maker's licence server, which can't be had here. The program asks it at the
' start (modKernel.IniciarPrograma) and every ten minutes (frmMain.Timer4) whether this
' installation may run, and tells it when the session ends. This stand-in always refuses: it
' answers EXEC_SIM, the server's refusal that leaves the stored key in place.
Namespace Global.BrateTo
    Public Module modAcceso
        Public Function GetAcceso() As String
            Return "EXEC_SIM"
        End Function

        Public Sub CloseAcceso()
        End Sub
    End Module
End Namespace
