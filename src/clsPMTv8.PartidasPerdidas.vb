Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports ADOX
Imports BrateTo.modTools
Imports ADODB
Partial Public Class clsPMTv8
    Public Sub EliminarPartidasPerdidas()

        'Utilidad para eliminar partidas perdidas eliminando los conceptos que no tengan ninguna partida asociada

        'Seleccionamos los conceptos no utilizados
        Dim cmd As New OleDbCommand("SELECT idx FROM Conceptos WHERE [uso]=0", cnn)
        Dim da As New OleDbDataAdapter(cmd)
        Dim ds As New DataSet
        Dim i As Integer
        Dim dv As DataView

        da.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))

        'Inicializamos la barra de progreso
        frmMain.IniciarBarraProgreso(dv.Count)

        'Filtramos
        For i = 0 To dv.Count - 1
            frmMain.AsignarPorcentajeProgreso(i)
            Dim idx As Long = dv.Item(i)("idx")
            Dim cpt As clsConcepto = Concepto(idx)
            'No se consideran las partidas paramétricas
            If Not cpt.esParametrico Then
                cpt.Eliminar()
            End If
            ' Lets the form repaint the progress bar during the loop.
            My.Application.DoEvents()
        Next
        'Desactivar la barra de progreso
        frmMain.DesactivarBarraProgreso()

        'Actualizar la base de datos
        UpdateDataSet("PMT")
        ClearDataSet("PMT")
    End Sub
    Public Function CodesRoute(ByVal ruta As String) As String
        Try
            Dim spath As String = "/"
            Dim rutaaux As String = ruta
            Dim codigo As String, textoCorto As String, nidp As Long
            ' The walk stops only when the remaining route is exactly "/".
            Do Until rutaaux = "/"
                nidp = modTools.GetFirstNode(rutaaux)
                Dim cpt As clsConcepto = Me.Concepto(nidp)
                codigo = cpt.GetDataCodigo
                textoCorto = cpt.GetDataTextoCorto
                spath = spath & codigo & " (" & textoCorto & ")" & "/"
                rutaaux = modTools.GetRightRoute(rutaaux)
            Loop
            ' Mid drops the leading and trailing "/" and the rest become "> ", so "/A (x)/B (y)/"
            ' gives "A (x)> B (y)". For ruta "/" the length is -1, Mid throws and the Catch
            ' returns "".
            CodesRoute = Replace(Mid(spath, 2, Len(spath) - 2), "/", "> ")
        Catch ex As Exception
            CodesRoute = ""
            modTools.AddLog("clsPMTv7: CodesRoute (" & ruta & ")")
        End Try
    End Function
End Class
