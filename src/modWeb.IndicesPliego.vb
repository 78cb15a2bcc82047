' Exports the project's specification content as a folder tree of HTML index pages and copied
' attachment files under pmt.rutaDirectorio. It walks the concept tree from concept 0: each direct
' child becomes a chapter folder. For a chapter with subchapters, each subchapter gets its own
' folder and one HTML page listing the attachments of every item beneath it. For a chapter without
' subchapters, its items' attachments are only copied into the chapter folder. Attachment rows
' come from the Adjuntos table through pmt.cnn, while frmMain shows progress and a final summary
' that lists the items with no attachments.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid
Imports System.IO

Partial Module modWeb

    ''' <summary>
    ''' The result is only files on disk plus a closing message. The whole tree is processed in one
    ''' pass inside a single Try, so a failure on any item stops the export, leaving the files
    ''' written so far in place.
    ''' </summary>
    Public Sub CrearIndices_Pliego()
        Try

            ' STRHTML holds one page at a time and is rebuilt for each subchapter. historial
            ' gathers one line per item that was queried and had no attachment rows.
            Dim STRHTML, rutaRaizPliego, codigoCapitulo, codigoSubcapitulo, codigoPartida, rutaCapitulo, rutaAdjunto, historial, SQLStr As String
            Dim i, j, numArchivosAdjuntos As Integer
            Dim idCapitulo, idSubcapitulo, idPartida As Long

            Dim conceptoCapitulo, conceptoSubcapitulo, ConceptoIteracion As clsConcepto
            Dim descomposicionPadre, descompCapitulo, descomposicionIteracion As clsDescomposicion
            Dim dv_adjuntos As DataView
            Dim htmlFile As System.IO.FileStream
            Dim writer As System.IO.StreamWriter

            ' With an empty historial the closing message reads just "Generación finalizada ",
            ' which means every queried item had at least one attachment.
            historial = ""

            'Creamos el directorio raiz donde se generaran los documentos
            rutaRaizPliego = pmt.rutaDirectorio & "\Contenido pliego\"

            ' An existing export folder stops the run before anything is changed, so new files are
            ' never mixed with an older export. The cursor and progress bar have not been touched
            ' yet, so nothing needs restoring.
            If ExisteCarpeta(rutaRaizPliego) Then
                MessageBox.Show("Antes de realizar una nueva generación elimine la carpeta 'Contenido' anterior", "NORNEDOR", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                CrearCarpeta(rutaRaizPliego)
            End If

            'El raton reloj de arena
            frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

            'ProgressBar
            frmMain.ActivarBarraProgreso()

            ' Concept 0 is the root. Its children, in data_view row order, are taken as the
            ' chapters.
            descomposicionPadre = pmt.Concepto(0).Descomposicion

            For i = 0 To descomposicionPadre.numeroHijos - 1

                ' Each decomposition row's "hijo" column holds the child concept id that is then
                ' looked up in pmt.Concepto.
                idCapitulo = descomposicionPadre.data_view.Item(i)("hijo")
                conceptoCapitulo = pmt.Concepto(idCapitulo)
                codigoCapitulo = conceptoCapitulo.GetDataCodigo
                ' txtInfo shows the current position, growing from the chapter code to
                ' chapter.subchapter.item codes as the loops descend.
                frmMain.txtInfo.Text = codigoCapitulo

                Dim textoCapitulo As String = conceptoCapitulo.GetDataTextoCorto

                descompCapitulo = conceptoCapitulo.Descomposicion

                'Creamos el directorio del capitulo
                rutaCapitulo = rutaRaizPliego & codigoCapitulo & "\"

                ' The chapter folder is created even when the chapter has no children, so every
                ' chapter appears in the tree.
                CrearCarpeta(rutaCapitulo)

                '*************************************************
                'Si contiene subcapítulos
                If conceptoCapitulo.contieneSubcapitulos Then

                    'RECORREMOS LOS SUBCAPITULOS

                    For j = 0 To descompCapitulo.numeroHijos - 1

                        idSubcapitulo = descompCapitulo.data_view.Item(j)("hijo")
                        conceptoSubcapitulo = pmt.Concepto(idSubcapitulo)
                        codigoSubcapitulo = conceptoSubcapitulo.GetDataCodigo
                        frmMain.txtInfo.Text = codigoCapitulo & "." & codigoSubcapitulo

                        Dim textoSubCapitulo As String = conceptoSubcapitulo.GetDataTextoCorto

                        ' Example: with chapter code "01" and subchapter code "02", the page is
                        ' "...\Contenido pliego\01\02\02.html".
                        Dim rutaHtml As String = rutaCapitulo & codigoSubcapitulo & "\" & codigoSubcapitulo & ".html"
                        CrearCarpeta(rutaCapitulo & codigoSubcapitulo & "\")

                        ' The markup uses placeholders, with [»] for a tab, ['] for a double quote
                        ' and [=] for a line break. These are swapped for real characters in one
                        ' pass before writing, so quotes need no doubling inside the literals.
                        STRHTML = ""
                        STRHTML = STRHTML & "<!DOCTYPE html>[=]"
                        STRHTML = STRHTML & "<html>[=]"
                        STRHTML = STRHTML & "<head>[=]"
                        STRHTML = STRHTML & "[»]<meta http-equiv=[']content-type['] content=[']text/html;charset=iso-8859-1[']>[=]"

                        STRHTML = STRHTML & "[»]<title>Pliego de Condiciones - " & codigoSubcapitulo & " " & textoSubCapitulo & "</title>[=]"
                        STRHTML = STRHTML & "</head>[=]"
                        ' The page sits three levels below pmt.rutaDirectorio (subchapter,
                        ' chapter, "Contenido pliego"), so "../../../img" expects an img folder
                        ' beside the export folder.
                        STRHTML = STRHTML & "<body style=[']color:black;background-image:url('../../../img/bgPREOC.jpg');width:1024px;margin-left:auto;margin-right:auto[']>[=]"

                        STRHTML = STRHTML & "<br>[=]"


                        ' The black band links the chapter code and text to "../", the chapter
                        ' folder. Both anchors change both ids' colours on hover, so the pair
                        ' highlights together.
                        STRHTML = STRHTML & "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
                        STRHTML = STRHTML & "[»]<tr><td style=[']width:75px;text-align:center[']>[=]"
                        STRHTML = STRHTML & "[»][»][»]<a id=[']cod_a['] href=[']../['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]onmouseover=[']cod_a.style.color='yellow';cod_b.style.color='yellow'['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]onmouseout=[']cod_a.style.color='white';cod_b.style.color='white'[']>[=]"
                        STRHTML = STRHTML & "[»][»][»][»]" & codigoCapitulo & "</a></td>[=]"

                        STRHTML = STRHTML & "[»][»]<td style=[']text-align:left[']>[=]"
                        STRHTML = STRHTML & "[»][»][»]<a id=[']cod_b['] href=[']../['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]onmouseover=[']cod_a.style.color='yellow';cod_b.style.color='yellow'['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]onmouseout=[']cod_a.style.color='white';cod_b.style.color='white'[']>[=]"
                        STRHTML = STRHTML & "[»][»][»][»]" & textoCapitulo & "</a></td></tr></table>[=]<br>[=]"

                        ' The green band does the same for the subchapter, linking to "./", the
                        ' folder holding this page.
                        STRHTML = STRHTML & "[»]<table style=[']margin-left:auto;margin-right:auto;width:90%;padding:3px;border-spacing:0px[']>[=]"
                        STRHTML = STRHTML & "[»]<tr><td style=[']background:green;width:50px;text-align:center[']>[=]"
                        STRHTML = STRHTML & "[»][»][»]<a id=[']cod0_a['] href=[']./['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]onmouseover=[']cod0_a.style.color='yellow';cod0_b.style.color='yellow'['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]onmouseout=[']cod0_a.style.color='white';cod0_b.style.color='white'[']>[=]"
                        STRHTML = STRHTML & "[»][»][»][»]" & codigoSubcapitulo & "</a></td>[=]"


                        STRHTML = STRHTML & "[»][»]<td style=[']background:green;text-align:left[']>[=]"
                        STRHTML = STRHTML & "[»][»][»]<a id=[']cod0_b['] href=[']./['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]onmouseover=[']cod0_a.style.color='yellow';cod0_b.style.color='yellow'['][=]"
                        STRHTML = STRHTML & "[»][»][»][»]onmouseout=[']cod0_a.style.color='white';cod0_b.style.color='white'[']>[=]"
                        STRHTML = STRHTML & "[»][»][»][»]" & textoSubCapitulo & "</a></td></tr></table>[=]"

                        ' This table is left open on purpose. Item rows are appended inside the
                        ' loop, and the table is closed after the loop.
                        STRHTML = STRHTML & "<table style=[']margin-left:auto;margin-right:auto;width:95%;padding:3px;border-spacing:0px[']>[=]"


                        '*************************************************
                        'RECORREMOS LAS PARTIDAS

                        descomposicionIteracion = conceptoSubcapitulo.Descomposicion
                        For x = 0 To descomposicionIteracion.numeroHijos - 1

                            idPartida = descomposicionIteracion.data_view.Item(x)("hijo")
                            ConceptoIteracion = pmt.Concepto(idPartida)
                            codigoPartida = ConceptoIteracion.GetDataCodigo()
                            frmMain.txtInfo.Text = codigoCapitulo & "." & codigoSubcapitulo & "." & codigoPartida
                            Dim txtPartida As String = ConceptoIteracion.GetDataTextoCorto()
                            rutaAdjunto = pmt.rutaAdjuntos & "\" & idPartida


                            ' Items whose code contains "@" skip the query and count as having no
                            ' attachments, yet they are not recorded in historial.
                            If codigoPartida.Contains("@") Then
                                numArchivosAdjuntos = 0
                                dv_adjuntos = Nothing

                            Else
                                ' idPartida is a Long, so it goes into the query as a bare number.
                                ' Ordering by posicion sets the row order on the page.
                                SQLStr = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idPartida & " ORDER BY [posicion];"
                                Dim cmd As OleDbCommand = New OleDbCommand(SQLStr, pmt.cnn)
                                Dim da As OleDb.OleDbDataAdapter = New OleDbDataAdapter(cmd)
                                Dim ds As DataSet = New DataSet
                                da.Fill(ds, "Adjuntos")

                                dv_adjuntos = New DataView(ds.Tables("Adjuntos"))
                                numArchivosAdjuntos = dv_adjuntos.Count
                                ' Each entry starts with a line break, so every item shows on its
                                ' own line in the closing message.
                                If numArchivosAdjuntos = 0 Then historial &= vbCrLf & "El concepto " & codigoPartida & " no tiene archivos adjuntos"
                            End If

                            ' One row is written per attachment, so an item with three attachments
                            ' appears three times, each row linking to its own file.
                            If numArchivosAdjuntos > 0 Then

                                'Genera una tabla con los enlaces a los archivos adjuntos

                                For k = 0 To dv_adjuntos.Count - 1
                                    Dim nombreArchivo As String = dv_adjuntos(k)("nombre_archivo")
                                    Dim idItem As Long = dv_adjuntos(k)("id_referencia")
                                    Dim titulo As String = dv_adjuntos(k)("titulo")


                                    'Si el adjunto no es un vinculo
                                    If titulo <> "#" Then

                                        'Copiar archivos en directorio
                                        Dim rutaArchivoFuente As String = pmt.rutaAdjuntos & "\" & idItem & "\" & nombreArchivo

                                        ' The source folder is named after id_referencia, not the
                                        ' item id, so an attachment can come from another
                                        ' concept's folder. The copy lands beside the page so the
                                        ' relative href on the row resolves.
                                        CopiarArchivo(rutaArchivoFuente, rutaCapitulo & "\" & codigoSubcapitulo & "\" & nombreArchivo)
                                    End If

                                    STRHTML = STRHTML & "[»]<tr>[=]"

                                    ' These two empty cells only indent the attachment rows under
                                    ' the subchapter band.
                                    STRHTML = STRHTML & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    STRHTML = STRHTML & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"

                                    STRHTML = STRHTML & "[»][»]<td style=[']width:25px;text-align:center[']>[=]"
                                    STRHTML = STRHTML & "[»][»][»]<a href=[']" & nombreArchivo & "[']>[=]"
                                    STRHTML = STRHTML & "[»][»][»][»]<img style=[']width:16px['] border=[']0['] src=[']../../../img/DOCfile16.gif[']/></a></td>[=]"

                                    STRHTML = STRHTML & "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                    STRHTML = STRHTML & "[»][»]<td style=[']width:75px;font-family:arial;font-size:13px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                                    ' Underscores are stripped only for display; for example,
                                    ' "A_01" shows as "A01".
                                    STRHTML = STRHTML & "[»][»][»]" & codigoPartida.Replace("_", "") & "</td>[=]"
                                    STRHTML = STRHTML & "[»][»]<td style=[']font-family:arial;font-size:13px;text-align:left[']>[=]"
                                    STRHTML = STRHTML & "[»][»][»]" & txtPartida & "</td></tr>[=]"

                                Next

                            End If

                            ' DoEvents lets the window repaint txtInfo and the progress bar
                            ' between items during this long synchronous loop.
                            System.Windows.Forms.Application.DoEvents()
                        Next

                        STRHTML = STRHTML & "</table>[=]"


                        ' The "Atrás" link goes back through browser history rather than to a
                        ' fixed page, so it returns to wherever the reader came from.
                        STRHTML = STRHTML & "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"
                        STRHTML = STRHTML & "[»]<tr><td style=[']text-align:right[']>[=]"
                        STRHTML = STRHTML & "[»][»]<a style=[']text-align:right;font-family:arial;font-size:13px;color:red;font-weight:bold;text-decoration:none['][=]"
                        STRHTML = STRHTML & "[»][»][»]onmouseover=[']atras.style.color='#5577AA'['][=]"
                        STRHTML = STRHTML & "[»][»][»]onmouseout=[']atras.style.color='red'['][=]"
                        STRHTML = STRHTML & "[»][»][»]id=[']atras['] href=[']JavaScript:history.go(-1)[']>Atrás</a>[=]"
                        STRHTML = STRHTML & "[»][»]</td></tr></table>[=]"

                        STRHTML = STRHTML & "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
                        STRHTML = STRHTML & "[»]<tr><td>&nbsp;</td></tr></table>[=]"

                        STRHTML = STRHTML & "</body></html>[=]"

                        ' Example: "[»]<tr>[=]" becomes a tab, then "<tr>", then CRLF.
                        ' Placeholders left unreplaced would show up as literal text in the page.
                        STRHTML = STRHTML.Replace("[»]", vbTab).Replace("[']", """").Replace("[=]", vbCrLf).Replace("[ ]", "&nbsp;")

                        ' Opening with Create and closing at once leaves an empty file, which the
                        ' Open below then writes into from the start.
                        htmlFile = New System.IO.FileStream(rutaHtml, FileMode.Create, FileAccess.Write)
                        htmlFile.Close()

                        'Crear el html
                        htmlFile = New System.IO.FileStream(rutaHtml, FileMode.Open, FileAccess.Write)
                        ' Code page 1252 is the Windows ANSI code page. The meta tag declares
                        ' iso-8859-1, so change both together if either changes.
                        writer = New System.IO.StreamWriter(htmlFile, System.Text.Encoding.GetEncoding(1252))
                        ' The whole page is written in one call, and closing the writer flushes it
                        ' before the stream is closed.
                        writer.Write(STRHTML)

                        writer.Close()
                        htmlFile.Close()

                        System.Windows.Forms.Application.DoEvents()

                    Next

                Else
                    '*************************************************
                    'No contiene subcapitulos


                    For j = 0 To descompCapitulo.numeroHijos - 1

                        ' Without subchapters, the chapter's children are treated directly as
                        ' items, and only their attachment files are exported.
                        idPartida = descompCapitulo.data_view.Item(j)("hijo")
                        ConceptoIteracion = pmt.Concepto(idPartida)
                        codigoPartida = ConceptoIteracion.GetDataCodigo()
                        frmMain.txtInfo.Text = codigoCapitulo & "." & codigoPartida
                        Dim txtPartida As String = ConceptoIteracion.GetDataTextoCorto()
                        rutaAdjunto = pmt.rutaAdjuntos & "\" & idPartida

                        ' This uses the same "@" rule and query as the subchapter branch, so both
                        ' branches report missing attachments the same way.
                        If codigoPartida.Contains("@") Then
                            numArchivosAdjuntos = 0
                            dv_adjuntos = Nothing

                        Else
                            SQLStr = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idPartida & " ORDER BY [posicion];"
                            Dim cmd As OleDbCommand = New OleDbCommand(SQLStr, pmt.cnn)
                            Dim da As OleDb.OleDbDataAdapter = New OleDbDataAdapter(cmd)
                            Dim ds As DataSet = New DataSet
                            da.Fill(ds, "Adjuntos")
                            dv_adjuntos = New DataView(ds.Tables("Adjuntos"))
                            numArchivosAdjuntos = dv_adjuntos.Count
                            If numArchivosAdjuntos = 0 Then historial &= vbCrLf & "El concepto " & codigoPartida & " no tiene archivos adjuntos"
                        End If

                        If numArchivosAdjuntos > 0 Then

                            For k = 0 To dv_adjuntos.Count - 1
                                Dim nombreArchivo As String = dv_adjuntos(k)("nombre_archivo")
                                Dim idItem As Long = dv_adjuntos(k)("id_referencia")
                                Dim titulo As String = dv_adjuntos(k)("titulo")

                                'Si el adjunto no es un vinculo
                                If titulo <> "#" Then

                                    'Copiar archivos en directorio
                                    Dim rutaArchivoFuente As String = pmt.rutaAdjuntos & "\" & idItem & "\" & nombreArchivo

                                    ' Files go straight into the chapter folder with no HTML page,
                                    ' and link entries ("#") leave no trace here at all.
                                    CopiarArchivo(rutaArchivoFuente, rutaCapitulo & "\" & nombreArchivo)

                                End If


                            Next

                        End If

                        System.Windows.Forms.Application.DoEvents()

                    Next

                End If

                ' This DoEvents runs once per chapter, after all of its subchapters or items are
                ' done.
                System.Windows.Forms.Application.DoEvents()

            Next

            ' The UI is restored here on success and again in the Catch on failure, so the wait
            ' cursor and progress bar are reset on both paths.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' The historial lines are appended after the finish text, so the user sees which items
            ' had no attachments.
            MessageBox.Show("Generación finalizada " & historial, "NORNEDOR", MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)

        Catch ex As Exception
            ' Any exception ends the whole export; the message is logged and shown, and the final
            ' summary is not shown.
            AddLog("modWeb.CrearIndices_Pliego: " & ex.Message)
            ' This mirrors the success-path cleanup, because the steps after the loop never run
            ' once an exception is thrown.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Error en la generación: " & ex.Message, "NORNEDOR", MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try

    End Sub


End Module
