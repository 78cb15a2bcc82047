' Lets the main window take files or web links dropped onto it, routing each drop by whether the
' budget grid form is open. Local .bc3 files are imported into the open budget. .pmt, .pm7 and
' .pm8 files start another minimized copy of the program with /w. Other files are pasted through
' the clipboard, and with no budget open the file is opened as a budget. Dropped http or https
' text ending in .bc3 is first saved locally by DescargarArchivo and then imported or opened the
' same way.
Imports C1.Win.C1FlexGrid


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub frmMain_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Try
            Dim files() As Object
            Dim files2 As Collections.Specialized.StringCollection
            Dim file As String
            Dim extension As String
            Dim i As Integer

            files2 = New Collections.Specialized.StringCollection()

            If e.Data.GetDataPresent("FileDrop") Then
                'si estamos arrastrando archivos locales...
                files = CType(e.Data.GetData("FileDrop"), String())
                ' Only the first dropped file chooses the route; the rest are used only in the
                ' clipboard branch.
                file = files(0).ToString
                If isOpen("frmGrid1") Then
                    'si el presupuesto esta abierto
                    extension = My.Computer.FileSystem.GetFileInfo(file).Extension.ToLowerInvariant()
                    If extension = ".bc3" Then
                        ' The flag stays True only while the import runs, and the Catch below
                        ' clears it again if the import throws.
                        agregando_bc3 = True
                        ImportarPresupuestoBC3(file)
                        agregando_bc3 = False
                    ElseIf extension = ".pmt" Or extension = ".pm7" Or extension = ".pm8" Then
                        ' Chr(34) wraps the path in quotes so a path containing spaces reaches the
                        ' new process as one argument.
                        Shell(Application.ExecutablePath & " /w " & Chr(34) & file & Chr(34), AppWinStyle.MinimizedFocus)
                    Else
                        If isOpen("frmPropsAA") Then frmPropsAA.Close()

                        For i = 0 To files.Length - 1
                            files2.Add(files(i))
                        Next
                        ' Every dropped file, not just the first, replaces the clipboard contents
                        ' as a file-drop list, which the paste button then picks up.
                        Clipboard.SetFileDropList(files2)
                        frmAA.btAA_Pegar.PerformClick()
                    End If
                Else
                    AbrirPresupuesto(file)
                End If

            Else
                'para los archivos web
                Dim dataString As String
                dataString = e.Data.GetData(System.Windows.Forms.DataFormats.Text).ToString()
                If dataString.Contains("http://") Or dataString.Contains("https://") Then

                    If dataString.ToLowerInvariant().EndsWith(".bc3") Then
                        Dim filename As String
                        Dim urlfichero As String
                        ' Takes the text after the last slash, so a link ending in "/dir/obra.bc3"
                        ' gives "obra.bc3".
                        filename = System.IO.Path.GetFileName(dataString.Substring(dataString.LastIndexOf("/") + 1))
                        If isOpen("frmGrid1") Then
                            'si el presupuesto esta abierto
                            agregando_bc3 = True
                            urlfichero = My.Application.Info.DirectoryPath & "\Temp\descargas\" & filename
                            DescargarArchivo(dataString, urlfichero)
                            ImportarPresupuestoBC3(urlfichero)
                            agregando_bc3 = False
                            ' NuevoCambio is called after a downloaded import but not after a
                            ' local .bc3 import.
                            NuevoCambio("")
                        Else
                            urlfichero = My.Application.Info.DirectoryPath & "\Presupuestos\" & filename
                            DescargarArchivo(dataString, urlfichero)
                            AbrirPresupuesto(urlfichero)
                        End If
                    Else
                        If isOpen("frmGrid1") Then

                        Else
                            MessageBox.Show("Para adjuntar archivos abra primero el presupuesto destino.")
                        End If
                    End If


                End If

            End If


        Catch ex As Exception
            ' Restores the progress bar, environment, cursor and import flag so a failed drop
            ' leaves the window usable.
            DesactivarBarraProgreso()
            ActivarEntorno()
            Cursor = Cursors.Default
            agregando_bc3 = False
            AddLog("frmMain.DragDrop: " & ex.Message)
            MessageBox.Show("Se produjo un error durante la operación. Consulte al servicio técnico.")
        End Try

    End Sub


    ''' <summary>
    ''' Returns False without a request when an argument is empty; when no response is received
    ''' the error is passed on to the caller. True once the whole stream has been written.
    ''' </summary>
    Private Function DescargarArchivo(url As String, ruta_destino As String) As Boolean
        ' DoEvents lets the wait cursor appear before the blocking request starts.
        Cursor = Cursors.WaitCursor
        My.Application.DoEvents()

        Dim filename As String

        ' The destination folder is created before the arguments are checked.
        filename = My.Computer.FileSystem.GetParentPath(ruta_destino)
        CrearCarpeta(filename)

        If url = Nothing Or ruta_destino = Nothing Then
            Cursor = Cursors.Default
            Return False
        End If

        'si ya existe lo borramos para sobrescribirlo
        If ExisteArchivo(ruta_destino) Then
            EliminarArchivo(ruta_destino)
        End If

        Dim fichWeb As System.Net.WebRequest
        Dim response As System.Net.WebResponse
        Dim streamFichWeb As System.IO.Stream
        ' Upper bound 81919 makes an 81920-byte buffer.
        Dim bytesFichWeb(81919) As Byte
        Dim leidosFichWeb As Integer

        fichWeb = System.Net.WebRequest.Create(url)

        Try
            response = fichWeb.GetResponse()
        Catch ex As Exception
            Cursor = Cursors.Default
            Throw
        End Try

        streamFichWeb = response.GetResponseStream()

        Try
            Using acaDestino As System.IO.Stream = System.IO.File.Create(ruta_destino)
                ' Read returns 0 only at the end of the stream, and each pass writes just the
                ' bytes actually read, so a short last chunk is not padded.
                leidosFichWeb = streamFichWeb.Read(bytesFichWeb, 0, bytesFichWeb.Length)
                Do While leidosFichWeb > 0
                    acaDestino.Write(bytesFichWeb, 0, leidosFichWeb)
                    ' Pumping messages after each chunk keeps the window responsive during a long
                    ' download.
                    Application.DoEvents()
                    leidosFichWeb = streamFichWeb.Read(bytesFichWeb, 0, bytesFichWeb.Length)
                Loop
            End Using
        Finally
            ' Runs even if creating or writing the file fails, so the web stream and response are
            ' always closed; Using closes the file.
            streamFichWeb.Close()
            response.Close()
        End Try

        Cursor = Cursors.Default
        Return True

    End Function

    Private Sub frmMain_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Shows the Link effect for any drag, whatever data it carries.
        e.Effect = DragDropEffects.Link
    End Sub

End Class
