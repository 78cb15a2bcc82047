' Stand-in for the maker's web servers (www.budgetdata.example, www.downloads.example, www.vendor.example, ...).
' A small local HTTP server, its own console program (ServidorWeb.vbproj), not compiled into BrateTo (SERVIDORWEB
' is only defined by ServidorWeb.vbproj). It listens on 127.0.0.1 only and serves <carpeta>/<host>/<ruta>:
' proxy-style requests (absolute URI in the request line, as Mono's HttpWebRequest sends them when http_proxy is
' set) and plain ones (host from the Host header, or the first path segment when asked as 127.0.0.1/localhost).
' A POST (modTDB's gen_auto) is written to the console and, if given, to the log file, then answered like a GET.
' Mono's HttpListener only takes any host with a "*" prefix, which binds every interface: hence a TcpListener.
' Use: mono ServidorWeb.exe <carpeta> [puerto=8089] [registro_posts]
#If SERVIDORWEB Then
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module modServidorWeb

    Private carpeta As String
    Private registro As String = ""

    Public Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("Uso: ServidorWeb.exe <carpeta> [puerto=8089] [registro_posts]")
            Return 1
        End If
        carpeta = Path.GetFullPath(args(0)).TrimEnd("/"c) & "/"
        Dim puerto As Integer = 8089
        If args.Length > 1 Then puerto = CInt(args(1))
        If args.Length > 2 Then registro = Path.GetFullPath(args(2))

        Dim servidor As New TcpListener(IPAddress.Loopback, puerto)
        servidor.Start()
        Console.WriteLine("ServidorWeb: http://127.0.0.1:" & puerto & "/ sirve " & carpeta)
        While True
            Dim cliente As TcpClient = servidor.AcceptTcpClient()
            Threading.ThreadPool.QueueUserWorkItem(AddressOf Atender, cliente)
        End While
        Return 0
    End Function

    ''' <summary>
    ''' Answers one request from the file carpeta/host/ruta (404 when missing), then closes the connection.
    ''' </summary>
    Private Sub Atender(ByVal estado As Object)
        Dim cliente As TcpClient = estado
        Try
            Using flujo As NetworkStream = cliente.GetStream()
                ' Request line and headers
                Dim linea As String = LeerLinea(flujo)
                If linea = "" Then Exit Sub
                Dim partes() As String = linea.Split(" "c)
                Dim metodo As String = partes(0).ToUpper
                Dim destino As String = partes(1)
                Dim host As String = ""
                Dim longitud As Integer = 0
                Do
                    linea = LeerLinea(flujo)
                    If linea = "" Then Exit Do
                    Dim p As Integer = linea.IndexOf(":")
                    If p > 0 Then
                        Dim nombre As String = linea.Substring(0, p).Trim.ToLower
                        Dim valor As String = linea.Substring(p + 1).Trim
                        If nombre = "host" Then host = valor
                        If nombre = "content-length" Then longitud = CInt(valor)
                    End If
                Loop
                Dim cuerpo(longitud - 1) As Byte
                Dim leidos As Integer = 0
                While leidos < longitud
                    Dim n As Integer = flujo.Read(cuerpo, leidos, longitud - leidos)
                    If n <= 0 Then Exit While
                    leidos += n
                End While

                ' Proxy-style: the absolute URI names the host
                If destino.ToLower.StartsWith("http://") Then
                    Dim uri As New Uri(destino)
                    host = uri.Host
                    destino = uri.PathAndQuery
                End If
                If host.Contains(":") Then host = host.Substring(0, host.IndexOf(":"))
                host = host.ToLower
                If host = "127.0.0.1" Or host = "localhost" Then host = ""
                If destino.Contains("?") Then destino = destino.Substring(0, destino.IndexOf("?"))
                Dim ruta As String = Uri.UnescapeDataString(destino).Replace("\", "/").TrimStart("/"c)
                Dim archivo As String = Path.GetFullPath(Path.Combine(carpeta, Path.Combine(host, ruta)))

                If metodo = "POST" Then
                    Dim texto As String = Now.ToString("s") & " POST " & host & "/" & ruta & " " & Encoding.UTF8.GetString(cuerpo)
                    Console.WriteLine(texto)
                    If registro <> "" Then SyncLock carpeta : File.AppendAllText(registro, texto & Environment.NewLine) : End SyncLock
                End If

                Dim estado_http As String
                Dim tipo As String
                Dim datos() As Byte
                If archivo.StartsWith(carpeta) AndAlso File.Exists(archivo) Then
                    estado_http = "200 OK"
                    tipo = TipoContenido(archivo)
                    datos = File.ReadAllBytes(archivo)
                Else
                    estado_http = "404 Not Found"
                    tipo = "text/plain; charset=utf-8"
                    datos = Encoding.UTF8.GetBytes("No encontrado: " & host & "/" & ruta)
                End If
                Console.WriteLine(metodo & " " & host & "/" & ruta & " -> " & estado_http)

                Dim cabecera As String = "HTTP/1.1 " & estado_http & vbCrLf & _
                    "Content-Type: " & tipo & vbCrLf & _
                    "Content-Length: " & datos.Length & vbCrLf & _
                    "Connection: close" & vbCrLf & vbCrLf
                Dim bytes_cabecera() As Byte = Encoding.ASCII.GetBytes(cabecera)
                flujo.Write(bytes_cabecera, 0, bytes_cabecera.Length)
                If metodo <> "HEAD" Then flujo.Write(datos, 0, datos.Length)
                flujo.Flush()
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("ServidorWeb.Atender: " & ex.Message)
        Finally
            cliente.Close()
        End Try
    End Sub

    ''' <summary>
    ''' One header line, without its CR LF ("" at the blank line that ends the headers).
    ''' </summary>
    Private Function LeerLinea(ByVal flujo As Stream) As String
        Dim linea As New StringBuilder
        Do
            Dim b As Integer = flujo.ReadByte()
            If b < 0 Or b = 10 Then Exit Do
            If b <> 13 Then linea.Append(ChrW(b))
        Loop
        Return linea.ToString
    End Function

    Private Function TipoContenido(ByVal archivo As String) As String
        Select Case Path.GetExtension(archivo).ToLower
            Case ".xml" : Return "text/xml"
            Case ".txt", "" : Return "text/plain"
            Case ".htm", ".html" : Return "text/html"
            Case ".pdf" : Return "application/pdf"
            Case ".jpg", ".jpeg" : Return "image/jpeg"
            Case ".png" : Return "image/png"
            Case Else : Return "application/octet-stream"
        End Select
    End Function

End Module
#End If
