' Stand-in for the MSXML2 (Microsoft XML 6.0) COM object XMLHTTP60, as modTDB uses it to post to the maker's
' server: open, setRequestHeader, send, status, responseText. It hands the request on to System.Net.HttpWebRequest
' (so the http_proxy setting applies), synchronously.
Imports System.IO
Imports System.Net
Imports System.Text

Namespace Global.MSXML2

    ''' <summary>
    ''' Stands in for MSXML2's XMLHTTP60 by keeping what open and setRequestHeader receive in fields
    ''' and doing the whole exchange inside send through HttpWebRequest, which fills status and
    ''' responseText. Unlike the COM object, it ignores varAsync: send always blocks until the
    ''' answer has been read. With the real object, an omitted or True varAsync makes send return at
    ''' once.
    ''' </summary>
    Public Interface XMLHTTP60
        Sub open(ByVal bstrMethod As String, ByVal bstrUrl As String, Optional ByVal varAsync As Object = Nothing, _
                 Optional ByVal bstrUser As Object = Nothing, Optional ByVal bstrPassword As Object = Nothing)
        Sub setRequestHeader(ByVal bstrHeader As String, ByVal bstrValue As String)
        Sub send(Optional ByVal varBody As Object = Nothing)
        ReadOnly Property status As Integer
        ReadOnly Property responseText As String
    End Interface

    Public Class XMLHTTP60Class
        Implements XMLHTTP60

        Private metodo As String
        Private url As String
        Private usuario As String
        Private clave As String
        Private cabeceras As New List(Of KeyValuePair(Of String, String))
        Private estado As Integer
        Private texto As String = ""

        Public Sub open(ByVal bstrMethod As String, ByVal bstrUrl As String, Optional ByVal varAsync As Object = Nothing, _
                        Optional ByVal bstrUser As Object = Nothing, Optional ByVal bstrPassword As Object = Nothing) Implements XMLHTTP60.open
            metodo = bstrMethod.ToUpper
            url = bstrUrl
            usuario = If(bstrUser Is Nothing, Nothing, CStr(bstrUser))
            clave = If(bstrPassword Is Nothing, Nothing, CStr(bstrPassword))
            cabeceras.Clear()
            estado = 0
            texto = ""
        End Sub

        Public Sub setRequestHeader(ByVal bstrHeader As String, ByVal bstrValue As String) Implements XMLHTTP60.setRequestHeader
            cabeceras.Add(New KeyValuePair(Of String, String)(bstrHeader, bstrValue))
        End Sub

        ''' <summary>
        ''' Sends the request and waits for the answer. An HTTP error status is no exception: status and
        ''' responseText carry it, as the COM object does.
        ''' </summary>
        Public Sub send(Optional ByVal varBody As Object = Nothing) Implements XMLHTTP60.send
            If url Is Nothing Then Throw New InvalidOperationException("send antes de open")
            Dim peticion As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            peticion.Method = metodo
            If usuario IsNot Nothing Then peticion.Credentials = New NetworkCredential(usuario, clave)
            For Each c As KeyValuePair(Of String, String) In cabeceras
                Select Case c.Key.ToLower
                    Case "content-type" : peticion.ContentType = c.Value
                    Case "accept" : peticion.Accept = c.Value
                    Case "user-agent" : peticion.UserAgent = c.Value
                    Case "referer" : peticion.Referer = c.Value
                    Case Else : peticion.Headers(c.Key) = c.Value
                End Select
            Next
            If varBody IsNot Nothing AndAlso metodo <> "GET" AndAlso metodo <> "HEAD" Then
                Dim cuerpo() As Byte
                If TypeOf varBody Is Byte() Then
                    cuerpo = CType(varBody, Byte())
                Else
                    cuerpo = Encoding.UTF8.GetBytes(CStr(varBody))
                End If
                peticion.ContentLength = cuerpo.Length
                Using s As Stream = peticion.GetRequestStream()
                    s.Write(cuerpo, 0, cuerpo.Length)
                End Using
            End If
            Dim respuesta As HttpWebResponse
            Try
                respuesta = CType(peticion.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                respuesta = CType(ex.Response, HttpWebResponse)
            End Try
            Using respuesta
                estado = CInt(respuesta.StatusCode)
                Dim codificacion As Encoding = Encoding.UTF8
                Try
                    If respuesta.ContentType.ToLower.Contains("charset=") Then codificacion = Encoding.GetEncoding(respuesta.CharacterSet)
                Catch ex As ArgumentException
                End Try
                Using lector As New StreamReader(respuesta.GetResponseStream(), codificacion)
                    texto = lector.ReadToEnd()
                End Using
            End Using
        End Sub

        Public ReadOnly Property status As Integer Implements XMLHTTP60.status
            Get
                Return estado
            End Get
        End Property

        Public ReadOnly Property responseText As String Implements XMLHTTP60.responseText
            Get
                Return texto
            End Get
        End Property

    End Class

End Namespace
