' Attaches a web resource to the concept in the FlexGrid row currently selected in frmGrid1. The
' file is either downloaded into an attachments folder keyed by that row's "hijo" value, or the
' URL itself is stored. Loading disables frmMain's cut/copy/paste menu items and calls
' DesactivarEntorno; closing undoes both and refocuses the grid, so the two handlers must stay
' paired. The URL box and the name and extension combos are filled from the clipboard, either on
' load or through the paste button. Both attach buttons then add the attachment, refresh frmAA and
' close the form.
Imports ADODB

Public Class frmDownloadURL

    Private Sub frmDownloadURL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        frmMain.mnuEditCut.Enabled = True
        frmMain.mnuEditCopy.Enabled = True
        frmMain.mnuEditPaste.Enabled = True
        ActivarEntorno()
        frmGrid1.FlexGrid.Focus()
    End Sub

    Private Sub frmDownloadURL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmMain.mnuEditCut.Enabled = False
        frmMain.mnuEditCopy.Enabled = False
        frmMain.mnuEditPaste.Enabled = False

        Dim nombreArchivo As String

        Dim Concepto As clsConcepto
        Dim Codigo As String
        Dim hijo As Long

        ' The concept is looked up from the grid's current row, so the row must not change while
        ' the form is open; its code becomes the first suggested file name.
        hijo = frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "hijo")
        Concepto = pmt.Concepto(hijo)
        Codigo = Concepto.GetDataCodigo

        cbNombre.Items.Add(Codigo)

        cbExtension.Items.Add(".doc")
        cbExtension.Items.Add(".pdf")
        cbExtension.Items.Add(".xls")
        cbExtension.Items.Add(".jpg")
        cbExtension.Items.Add(".gif")

        ProgressBar1.Visible = False

        Me.MdiParent = frmMain
        DesactivarEntorno()

        If Clipboard.ContainsText Then
            Dim texto As String = Clipboard.GetText
            ' Only clipboard text starting with "http" or "www" is taken here; other text leaves
            ' the URL box empty, and the placeholder prompt appears only when the clipboard holds
            ' no text.
            If texto.StartsWith("http") Or texto.StartsWith("www") Then
                tbURL.Text = texto

                Dim direccion As String = texto.Split("?"c, "#"c)(0)
                nombreArchivo = direccion.Substring(direccion.LastIndexOf("/") + 1)
                cbNombre.Text = nombreArchivo

                Dim i As Integer = 0
                Dim extension As String
                Dim existe As Boolean = False
                ' Linear search so the name is not listed twice, for example when it equals the
                ' concept code already added.
                While i < cbNombre.Items.Count
                    If cbNombre.Items(i).ToString() = nombreArchivo Then
                        existe = True
                        Exit While
                    End If
                    i += 1
                End While
                If Not existe Then
                    cbNombre.Items.Add(nombreArchivo)
                End If

                If nombreArchivo.Contains(".") Then
                    extension = nombreArchivo.Substring(nombreArchivo.LastIndexOf("."))
                Else
                    extension = ".jpg"
                End If
                cbExtension.Text = extension
            End If
        Else
            tbURL.Text = "Pegue aquí la URL correspondiente"
        End If
    End Sub

    Private Sub btDescargar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDescargar.Click
        Try
            Dim url As String = tbURL.Text
            ' Only the exact placeholder text counts as "no URL"; any edit to it is sent on as a
            ' URL.
            If url = "Pegue aquí la URL correspondiente" Then Exit Sub
            Dim hijo As Long = frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "hijo")
            Dim Concepto As clsConcepto = pmt.Concepto(hijo)

            Dim nombre As String = cbNombre.Text
            Dim titulo As String = tbTitulo.Text
            ' A name containing a dot anywhere is used unchanged; otherwise the chosen extension
            ' is appended, so "informe" with ".pdf" becomes "informe.pdf".
            If Not nombre.Contains(".") Then
                If Not cbExtension.Text.Contains(".") Then
                    MessageBox.Show("Eliga una extensión para el archivo")
                    Exit Sub
                End If
                nombre &= cbExtension.Text
            End If

            ' With hijo 42 the file lands at rutaAdjuntos\42\informe.pdf; GetFileInfo only
            ' supplies the folder part so CrearCarpeta can create it before anything is written.
            Dim ruta As String = pmt.rutaAdjuntos & "\" & hijo & "\" & nombre
            CrearCarpeta(My.Computer.FileSystem.GetFileInfo(ruta).DirectoryName)

            If Not DescargarArchivo(url, ruta) Then
                MessageBox.Show("Error al descargar archivo")
                Exit Sub
            End If

            ' The local path is stored with an empty URL, the reverse of btAdjuntarURL_Click.
            Concepto.AñadirArchivoAdjunto(hijo, ruta, 0, titulo, "")

            frmAA.ActualizarAdjuntos(nombre)

            Me.Close()
        Catch ex As Exception
            AddLog("frmDownloadURL.btDescargar_Click: " & ex.Message)
            MessageBox.Show("Se produjo un error al ejecutar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the load handler, no "http"/"www" check is made and the derived name is not added to
    ''' the combo's list.
    ''' </summary>
    Private Sub btPegar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPegar.Click
        If Clipboard.ContainsText Then

            Dim extension As String
            Dim texto As String = Clipboard.GetText

            tbURL.Text = texto

            Dim direccion As String = texto.Split("?"c, "#"c)(0)
            Dim nombreArchivo As String = direccion.Substring(direccion.LastIndexOf("/") + 1)
            cbNombre.Text = nombreArchivo

            If nombreArchivo.Contains(".") Then
                extension = nombreArchivo.Substring(nombreArchivo.LastIndexOf("."))
            Else
                extension = ".jpg"
            End If
            cbExtension.Text = extension
        End If
    End Sub

    Private Sub cbExtension_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbExtension.SelectedIndexChanged
        Dim nombreArchivo As String = cbNombre.Text
        Dim extension As String = cbExtension.Text
        ' Swaps the suffix after the last dot: "foto.png" with ".pdf" becomes "foto.pdf",
        ' "informe" becomes "informe.pdf", and a name already ending in the extension is left
        ' alone.
        If Not nombreArchivo.EndsWith(extension) Then
            If nombreArchivo.Contains(".") Then
                nombreArchivo = nombreArchivo.Substring(0, nombreArchivo.LastIndexOf(".")) & extension
            Else
                nombreArchivo &= extension
            End If
            cbNombre.Text = nombreArchivo
        End If
    End Sub

    Private Function DescargarArchivo(ByVal url As String, ByVal ruta_destino As String) As Boolean
        Try
            ' In VB a string equals Nothing when it is empty too, so an empty URL or path returns
            ' False.
            If url = Nothing Or ruta_destino = Nothing Then
                Return False
            End If
            ' A file already at the destination path is replaced once the download completes.
            ProgressBar1.Visible = True

            Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(url)
            Dim resp As System.Net.WebResponse
            ' A failed request returns False without logging, unlike errors caught by the outer
            ' handler.
            Try
                resp = req.GetResponse
            Catch ex As Exception
                Return False
            End Try

            ' ContentLength is -1 when the server does not send it; the bar then stays at 0 until
            ' it is set to full after the move.
            Dim total As Long = resp.ContentLength
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 0

            Using resp
                Using stream As System.IO.Stream = resp.GetResponseStream
                    ' Writing to a ".part" sibling means the final path only ever receives a
                    ' complete download.
                    Using output As System.IO.Stream = System.IO.File.Create(ruta_destino & ".part")
                        Dim datosArray(8191) As Byte
                        Dim leidos As Integer
                        Dim recibidos As Long = 0
                        Do
                            leidos = stream.Read(datosArray, 0, datosArray.Length)
                            If leidos <= 0 Then Exit Do
                            output.Write(datosArray, 0, leidos)
                            recibidos += leidos
                            If total > 0 Then
                                ' Percentage in integer arithmetic: 50000 of 200000 bytes gives
                                ' 25; Math.Min caps it at 100 if more bytes arrive than declared.
                                ProgressBar1.Value = CInt(Math.Min(recibidos, total) * 100 \ total)
                            End If
                            ' DoEvents lets the progress bar repaint during this synchronous loop,
                            ' which also lets the form handle other clicks meanwhile.
                            Application.DoEvents()
                        Loop
                    End Using
                End Using
            End Using
            ' File.Move throws if the destination exists, so the old file must be deleted first.
            If ExisteArchivo(ruta_destino) Then
                EliminarArchivo(ruta_destino)
            End If
            System.IO.File.Move(ruta_destino & ".part", ruta_destino)
            ProgressBar1.Value = ProgressBar1.Maximum

            Return True
        Catch ex As Exception
            AddLog("modInternet.DescargarArchivo: " & ex.Message)
            Return False
        End Try
    End Function

    Private Sub btAdjuntarURL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAdjuntarURL.Click
        Try
            Dim url As String = tbURL.Text
            If url = "Pegue aquí la URL correspondiente" Then Exit Sub
            Dim hijo As Long = frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "hijo")
            Dim Concepto As clsConcepto = pmt.Concepto(hijo)

            Dim titulo As String = tbTitulo.Text

            ' Only the URL is recorded; no file is downloaded and the path is left empty.
            Concepto.AñadirArchivoAdjunto(hijo, "", 0, titulo, url)

            frmAA.ActualizarAdjuntos(url)

            Me.Close()
        Catch ex As Exception
            AddLog("frmDownloadURL.btAdjuntarURL_Click: " & ex.Message)
            MessageBox.Show("Se produjo un error al ejecutar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
End Class
