' Builds a static HTML index of the normative content under rutaDirectorio\Contenido normativa,
' with one page per child of the root concept pmt.Concepto(0). It first calls
' CrearIndices_NormativaCompleto. It refuses to run if the output folder already exists, then
' walks each chapter's children and adds a row per child. A child gets one of four row types: a
' green header for a "_" reference to a chapter, a delegated subfamily page for NNTE and NOVE, a
' leaf row with attachment icons, or a green header followed by rows for its own elements.
' Attachment files are copied from pmt.rutaAdjuntos into the chapter folders. Pages are built with
' placeholder tokens, replaced just before each page is written in code page 1252. Warnings
' collect in logNormativa and are shown in the final message.
Imports System.Data.OleDb
Imports System.IO
Partial Module modWeb

    ''' <summary>
    ''' Runs the whole generation in one pass and reports through frmMain's progress bar, its
    ''' txtInfo box and message boxes, so it expects frmMain to be loaded.
    ''' </summary>
    Sub CrearIndices_Normativa()

        ' Any exception ends the whole run at the Catch below. Pages and copied files written
        ' before the failure stay on disk, and the existence check then blocks a rerun until the
        ' folder is deleted.
        Try

            ' Holds the HTML of the current chapter page only. It is reset for each chapter and
            ' written out at the end of that chapter's iteration.
            Dim str As String
            Dim path_contenido As String
            ' Not reset per chapter. It is reassigned only for codes without "_" and is then
            ' extended with a subfolder name when a concept has more than four attachments, so for
            ' "_" codes it keeps whatever value an earlier row left.
            Dim carpetaNormativa As String = ""
            ' Collects warnings and errors from every chapter, and is also passed to
            ' CrearIndices_NormativaSubfamilia. Its text is appended to the final "Generación
            ' finalizada" message.
            Dim logNormativa As String = ""
            ' Reused for every attachment row in both the leaf branch and the element branch.
            Dim nombre_adjunto As String
            Dim path_desde As String

            '1. Tendremos la información de todos los archivos...
            CrearIndices_NormativaCompleto()

            'Cargamos información normativa completa
            path_contenido = pmt.rutaDirectorio & "\Contenido normativa\"

            'Si ya hay algunos archivos, no permitimos que se regeneren (para no perder nada)
            If ExisteCarpeta(path_contenido) Then
                ' Regeneration is blocked while the output folder exists, so a new run can never
                ' overwrite or mix with files from an earlier one; the user has to delete the
                ' folder by hand.
                MessageBox.Show("Antes de realizar una nueva generación elimine la carpeta 'Contenido' anterior", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Returns before any folder is created or any file is copied.
                Exit Sub
            End If

            ' Created only after the existence check, so the check above really does reflect a
            ' previous run.
            CrearCarpeta(path_contenido)

            ' BARRA DE PROGRESO
            Dim p As Integer
            ' The root concept's decomposition lists the chapters. Each child becomes one folder
            ' and one HTML page.
            Dim decomposicion_PMT As clsDescomposicion = pmt.Concepto(0).Descomposicion()
            With frmMain
                .Cursor = Cursors.WaitCursor
                ' The bar's range is the chapter count and its position is the chapter index p, so
                ' it advances once per page and not per row.
                .IniciarBarraProgreso(decomposicion_PMT.numeroHijos())
                For p = 0 To decomposicion_PMT.numeroHijos - 1
                    .AsignarPorcentajeProgreso(p)
                    ' Each row of the decomposition's data_view keeps the child concept id in the
                    ' "hijo" column, which is then resolved through pmt.Concepto(Long).
                    Dim id_concepto_NNTE As Long = decomposicion_PMT.data_view(p)("hijo")
                    Dim clsconcepto_NNTE As clsConcepto = pmt.Concepto(id_concepto_NNTE)
                    Dim CodigoNNTE As String = clsconcepto_NNTE.GetDataCodigo()
                    frmMain.txtInfo.Text = CodigoNNTE
                    ' Lets the form repaint so txtInfo shows the current code; without it the
                    ' window would freeze until the run ends.
                    My.Application.DoEvents()
                    Dim descriptor_corto_NNTE As String = clsconcepto_NNTE.GetDataTextoCorto 'Obtiene el nombre en castellano normalizado

                    '---------------------------------------------------------------------------------------------------------------------------------------
                    'Generamos el archivo html de cada capítulo (NNTE)
                    '---------------------------------------------------------------------------------------------------------------------------------------
                    CrearCarpeta(path_contenido & CodigoNNTE)
                    ' The page lives inside its own chapter folder. For example, a chapter code
                    ' NEFE gives ...\Contenido normativa\NEFE\NEFE.html, which is why the relative
                    ' links below use ../ to reach sibling chapters and ../../ to reach the root.
                    Dim path_html As String = path_contenido & CodigoNNTE & "\" & CodigoNNTE & ".html"

                    ' Tokens are used instead of raw characters: [=] is a line break, [»] a tab
                    ' and ['] a double quote, all replaced in one pass after the page is complete,
                    ' so VB literals never need doubled quotes.
                    str = ""
                    ' The page has no style sheet, so every element below carries its own inline
                    ' style.
                    str = str & "<!DOCTYPE html>[=]"
                    str = str & "<html>[=]"
                    str = str & "<head>[=]"
                    ' The declared charset has to match the bytes written further down in
                    ' code page 1252, the Windows ANSI code page. Change the two together.
                    str = str & "[»]<meta http-equiv=[']content-type['] content=[']text/html;charset=iso-8859-1[']>[=]"
                    ' The title combines the chapter code and its short text from
                    ' GetDataTextoCorto.
                    str = str & "[»]<title>Normativa - " & CodigoNNTE & " " & descriptor_corto_NNTE & "</title>[=]"
                    str = str & "</head>[=]"
                    ' The ../../img path climbs from the chapter folder past Contenido normativa,
                    ' so the background and all icons are read from an img folder beside it in
                    ' rutaDirectorio.
                    str = str & "<body style=[']color:black;background-image:url('../../img/bgPREOC.jpg');width:1024px;margin-left:auto;margin-right:auto[']>[=]"
                    str = str & "<br>[=]"
                    ' Chapter banner: a blue bar with the code and the description, both linking
                    ' to ./, the chapter's own folder.
                    str = str & "[»]<table style=[']margin-left:auto;margin-right:auto;width:90%;background:#114477[']>[=]"
                    str = str & "[»]<tr><td style=[']width:75px;text-align:center[']>[=]"
                    ' The two anchors of a pair get the ids cod<id>_a and cod<id>_b. The inline
                    ' handlers reference both ids as globals, so hovering either one recolours the
                    ' whole pair; the same pattern repeats in every linked row below.
                    str = str & "[»][»][»]<a id=[']cod" & id_concepto_NNTE & "_a['] href=[']./['][=]"
                    str = str & "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                    ' The id must be the same in the handlers and in both anchor ids, otherwise
                    ' the hover script refers to an element that does not exist.
                    str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto_NNTE & "_a.style.color='yellow';cod" & id_concepto_NNTE & "_b.style.color='yellow'['][=]"
                    str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto_NNTE & "_a.style.color='white';cod" & id_concepto_NNTE & "_b.style.color='white'[']>[=]"
                    ' The code cell closes here; the description cell follows in the same row.
                    str = str & "[»][»][»][»]" & CodigoNNTE & "</a></td>[=]"
                    str = str & "[»][»]<td style=[']text-align:left[']>[=]"
                    str = str & "[»][»][»]<a id=[']cod" & id_concepto_NNTE & "_b['] href=[']./['][=]"
                    str = str & "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                    str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto_NNTE & "_a.style.color='yellow';cod" & id_concepto_NNTE & "_b.style.color='yellow'['][=]"
                    str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto_NNTE & "_a.style.color='white';cod" & id_concepto_NNTE & "_b.style.color='white'[']>[=]"
                    ' Closes the banner table; the rows for the chapter's children are appended
                    ' after it.
                    str = str & "[»][»][»][»]" & descriptor_corto_NNTE & "</a></td></tr></table>[=]<br>[=]"

                    '---------------------------------------------------------------------------------------------------------------------------------------
                    'Obtenemos la información de todos los archivos relativos al correspondiente NNTE
                    '---------------------------------------------------------------------------------------------------------------------------------------
                    Dim decomposicion_NNTE As clsDescomposicion = clsconcepto_NNTE.Descomposicion

                    ' q walks the chapter's direct children in the order of the decomposition
                    ' view, which is the order of the rows on the page.
                    Dim q As Integer
                    For q = 0 To decomposicion_NNTE.numeroHijos - 1

                        ' Same "hijo" lookup as for chapters, one level down.
                        Dim id_concepto_codigo As Long = decomposicion_NNTE.data_view(q)("hijo")
                        Dim clsconcepto_codigoConcepto As clsConcepto = pmt.Concepto(id_concepto_codigo)
                        Dim codigoConcepto As String = clsconcepto_codigoConcepto.GetDataCodigo()
                        ' Shows CHAPTER.CODE so the user can see which child is being processed.
                        frmMain.txtInfo.Text = CodigoNNTE & "." & codigoConcepto
                        My.Application.DoEvents()
                        ' The short text is used as the description cell of the row built for this
                        ' child.
                        Dim descriptor_corto_concepto As String = clsconcepto_codigoConcepto.GetDataTextoCorto 'Obtiene el nombre en castellano normalizado

                        '-------------------------------------------------------------------------------------------------------------------------------------------
                        '   Insertamos un salto
                        '-------------------------------------------------------------------------------------------------------------------------------------------
                        If clsconcepto_NNTE.contieneSubcapitulos() And CodigoNNTE <> "NNTE" Then str = str & "<BR>[=]"

                        '-------------------------------------------------------------------------------------------------------------------------------------------
                        '   Generamos la tabla con los hijos de la capítulo CodigoNNTE
                        '-------------------------------------------------------------------------------------------------------------------------------------------
                        Dim id_concepto As Long = id_concepto_codigo

                        ' An underscore marks a reference to another concept, and only the part
                        ' before the first "_" is kept as the code; for example ABCD_2 becomes
                        ' ABCD. A code without "_" keeps tieneSubcapitulo False and is used
                        ' unchanged.
                        Dim tieneSubcapitulo As Boolean = codigoConcepto.Contains("_")
                        If tieneSubcapitulo Then
                            ' From here on codigoConcepto is the stripped code, and it is used for
                            ' lookups, links and display.
                            codigoConcepto = codigoConcepto.Substring(0, codigoConcepto.IndexOf("_"))
                        End If

                        ' Looked up by code through the String overload. The result is used only
                        ' in the header test below.
                        Dim clsConcepto_sincapitulo As clsConcepto = pmt.Concepto(codigoConcepto)

                        'CABECERAS:
                        If tieneSubcapitulo And clsConcepto_sincapitulo.esCapitulo Then
                            ' A "_" reference to a concept that is itself a chapter becomes a
                            ' green header whose links go to ../<code>/<code>.html, the other
                            ' chapter's page in the sibling folder.
                            str = str & "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                            str = str & "[»]<tr style=[']height:22px[']>[=]"
                            str = str & "[»][»]<td style=[']width:75px;background:green;text-align:center;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                            ' The href is relative to the current chapter folder, so ../ moves to
                            ' the Contenido normativa level.
                            str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_a['] href=[']../" & codigoConcepto & "/" & codigoConcepto & ".html['][=]"
                            str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto & "_a.style.color='yellow';cod" & id_concepto & "_b.style.color='yellow'['][=]"
                            str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto & "_a.style.color='white';cod" & id_concepto & "_b.style.color='white'['][=]"
                            str = str & "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            ' Unlike the other cells, no [=] follows here, so the next td starts
                            ' on the same output line.
                            str = str & "[»][»][»][»]" & codigoConcepto & "</a></td>"
                            str = str & "[»][»]<td style=[']background:green;text-align:left;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                            ' The second anchor repeats the same target so both the code cell and
                            ' the description cell are clickable.
                            str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_b['] href=[']../" & codigoConcepto & "/" & codigoConcepto & ".html['][=]"
                            str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto & "_a.style.color='yellow';cod" & id_concepto & "_b.style.color='yellow'['][=]"
                            str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto & "_a.style.color='white';cod" & id_concepto & "_b.style.color='white'['][=]"
                            str = str & "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            ' Each header is its own 85% table, so consecutive children stack as
                            ' separate blocks.
                            str = str & "[»][»][»][»]" & descriptor_corto_concepto & "</a></td></tr></table>[=]"
                            '-------------------------------------------------------------------------------------------------------------------------------------------
                        ElseIf CodigoNNTE = "NNTE" Or CodigoNNTE = "NOVE" Then
                            '-------------------------------------------------------------------------------------------------------------------------------------------
                            ' El capítulo NNTE genera la subfamilia de cada concepto y presenta su enlace

                            CrearIndices_NormativaSubfamilia(CodigoNNTE, descriptor_corto_NNTE, path_contenido & CodigoNNTE & "\", codigoConcepto, logNormativa)

                            ' For the NNTE and NOVE chapters, each child links to
                            ' <code>/<code>.html inside the chapter folder. That is where the
                            ' subfamily call just above was given path_contenido & CodigoNNTE &
                            ' "\" as its base.
                            str = str & "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                            str = str & "[»]<tr>[=]"
                            ' This style is plain, without the green background: #003366 text that
                            ' turns red on hover.
                            str = str & "[»][»]<TD style=[']width:75px;text-align:center;font-family:arial;font-size:13px;color:#003366;font-weight:bold;text-decoration:none[']>[=]"
                            ' The link path is relative to the chapter page, so it stays inside
                            ' the chapter folder.
                            str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_a['] href=[']" & codigoConcepto & "/" & codigoConcepto & ".html['][=]"
                            str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto & "_a.style.color='red';cod" & id_concepto & "_b.style.color='red'['][=]"
                            str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto & "_a.style.color='#003366';cod" & id_concepto & "_b.style.color='#003366'['][=]"
                            str = str & "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:#003366;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            str = str & "[»][»][»][»]" & codigoConcepto & "</a></td>"
                            str = str & "[»][»]<td style=[']text-align:left;font-family:arial;font-size:13px;color:#003366;font-weight:bold;text-decoration:none[']>[=]"
                            ' The second anchor mirrors the first, as in the header rows.
                            str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_b['] href=[']" & codigoConcepto & "/" & codigoConcepto & ".html['][=]"
                            str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto & "_a.style.color='red';cod" & id_concepto & "_b.style.color='red'['][=]"
                            str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto & "_a.style.color='#003366';cod" & id_concepto & "_b.style.color='#003366'['][=]"
                            str = str & "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:#003366;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            ' The row's table is closed here, so this branch adds nothing else for
                            ' this child.
                            str = str & "[»][»][»][»]" & descriptor_corto_concepto & "</a></td></tr></table>[=]"

                        Else

                            '-------------------------------------------------------------------------------------------------------------------------------------------
                            '-------------------------------------------------------------------------------------------------------------------------------------------
                            '-------------------------------------------------------------------------------------------------------------------------------------------
                            '   Generamos conceptos (subcapítulos o hijos directos del NNTE)
                            '-------------------------------------------------------------------------------------------------------------------------------------------
                            '-------------------------------------------------------------------------------------------------------------------------------------------
                            '-------------------------------------------------------------------------------------------------------------------------------------------
                            Dim decomposicion_codigo As clsDescomposicion = clsconcepto_codigoConcepto.Descomposicion
                            ' A child without children of its own gets one leaf row with
                            ' attachment icons. A child with children gets a green header followed
                            ' by one row per element, built in the Else branch.
                            If decomposicion_codigo.numeroHijos = 0 Then

                                ' Every leaf row gets its own 95% table, which the branches at the
                                ' end of this block close.
                                str = str & "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"
                                ' The "info" field fills the last, bold column of the row.
                                Dim normativa_este_concepto As String = clsconcepto_codigoConcepto.GetDataString("info") 'Obtiene el campo normativa
                                If tieneSubcapitulo Then
                                    ' For a "_" reference, attachments are read from the base
                                    ' concept's "idx" value instead of the child's own id, because
                                    ' the query below filters on id_concepto.
                                    id_concepto = pmt.Concepto(codigoConcepto).GetDataLong("idx")
                                End If

                                ' Declared inside the loop, so each row starts with fresh query
                                ' objects.
                                Dim clsCmd As OleDbCommand
                                Dim clsAdp As OleDbDataAdapter
                                Dim clsDs As DataSet
                                Dim strQuery As String
                                Dim dvAdjuntos As DataView
                                Dim registros As Integer

                                ' Codes containing "@" are never queried: they become a text-only
                                ' heading row, with registros 0 and no view.
                                If Not codigoConcepto.Contains("@") Then
                                    ' The id is a Long, so the concatenated filter is numeric.
                                    ' ORDER BY posicion sets the left-to-right order of the icons.
                                    strQuery = ("SELECT * FROM Adjuntos WHERE [id_concepto]=" & id_concepto & " ORDER BY [posicion];")
                                    ' The query runs on the shared connection pmt.cnn.
                                    clsCmd = New OleDbCommand(strQuery, pmt.cnn)
                                    clsAdp = New OleDbDataAdapter(clsCmd)
                                    clsDs = New DataSet

                                    ' DataAdapter.Fill opens pmt.cnn when it is closed and closes
                                    ' it again, so the connection is left in the state it had
                                    ' before the call.
                                    clsAdp.Fill(clsDs, "Adjuntos")
                                    dvAdjuntos = New DataView(clsDs.Tables("Adjuntos"))
                                    registros = dvAdjuntos.Count
                                    ' A row with no attachments is still emitted. The warning only
                                    ' goes to the final report.
                                    If registros = 0 Then logNormativa &= vbCrLf & "El concepto " & codigoConcepto & " no tiene archivos adjuntos"
                                Else
                                    ' The view stays Nothing here, so every loop over dvAdjuntos
                                    ' below sits behind a registros > 0 or registros > 4 test.
                                    registros = 0
                                    dvAdjuntos = Nothing
                                End If

                                ' Ordinary codes copy files into the chapter folder itself; "_"
                                ' codes keep the folder value left by an earlier row.
                                If Not tieneSubcapitulo Then carpetaNormativa = path_contenido & CodigoNNTE
                                Dim hijos As Integer

                                ' The row opened here is closed by one of the three display
                                ' branches further down.
                                str = str & "[»]<tr>"
                                ' Pads the icon area so every row has exactly four cells before
                                ' the bullet. For example, registros 1 gives hijos 3, 2 and 1,
                                ' which is three empty cells plus one icon cell. Registros 0 gives
                                ' four empty cells, and four or more gives none.
                                For hijos = 3 To registros Step -1
                                    str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                Next
                                ' With more than four attachments no icons are shown. Four empty
                                ' cells keep the column layout, the files go into a subfolder
                                ' named after the concept, and the row's text links to that
                                ' subfolder.
                                If registros > 4 Then
                                    str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    ' For example, chapter NEFE and concept X give ...\Contenido
                                    ' normativa\NEFE\X. The value stays extended for later rows
                                    ' until it is reassigned.
                                    carpetaNormativa = carpetaNormativa & "\" & codigoConcepto
                                    Dim i As Integer, id_concepto_adjuntado As Long, tipoAdjunto As String, urlArchivo As String
                                    ' Copies every attachment row; none of them is rendered as an
                                    ' icon in this branch.
                                    For i = 0 To dvAdjuntos.Count - 1
                                        nombre_adjunto = dvAdjuntos(i)("nombre_archivo")
                                        id_concepto_adjuntado = dvAdjuntos(i)("id_referencia")
                                        tipoAdjunto = dvAdjuntos(i)("titulo")
                                        ' Attachment rows whose titulo is "#" are not copied.
                                        If tipoAdjunto <> "#" Then
                                            ' The source folder is named after id_referencia
                                            ' rather than the concept id, so one stored file can
                                            ' be listed under several concepts.
                                            path_desde = pmt.rutaAdjuntos & "\" & id_concepto_adjuntado & "\" & nombre_adjunto
                                            CopiarArchivo(path_desde, carpetaNormativa & "\" & nombre_adjunto)
                                        End If
                                    Next

                                ElseIf registros > 0 Then ' MENOS DE 5 ADJUNTOS.
                                    ' Case with one to four attachments: one icon cell per
                                    ' attachment, together with the padding above.
                                    Dim i As Integer, id_concepto_adjuntado As Long, tipoAdjunto As String, urlArchivo As String
                                    For i = 0 To dvAdjuntos.Count - 1

                                        nombre_adjunto = dvAdjuntos(i)("nombre_archivo")
                                        id_concepto_adjuntado = dvAdjuntos(i)("id_referencia")
                                        path_desde = pmt.rutaAdjuntos & "\" & id_concepto_adjuntado & "\" & nombre_adjunto

                                        ' Only ordinary codes copy here. A "_" reference links
                                        ' into the base concept's chapter folder instead, so
                                        ' nothing is copied for it.
                                        If Not tieneSubcapitulo Then
                                            ' The upper-cased file name is expected to start with
                                            ' the concept code, compared as stored, so the test
                                            ' passes only for codes that are already upper case. A
                                            ' mismatch adds a warning, except in the NEFE chapter.
                                            If Not nombre_adjunto.ToUpper.StartsWith(codigoConcepto) Then
                                                If Not CodigoNNTE = "NEFE" Then
                                                    logNormativa &= vbCrLf & "AVISO: " &
                                                        "posible error en " & codigoConcepto
                                                End If
                                            End If
                                            ' The file is copied into the chapter folder set
                                            ' above, which is the folder the relative href below
                                            ' points to.
                                            CopiarArchivo(path_desde, carpetaNormativa & "\" & nombre_adjunto)
                                        End If

                                        ' One centred 25px cell per attachment holds its link and
                                        ' icon.
                                        str = str & "[»][»]<td style=[']width:25px;text-align:center[']>[=]"
                                        ' Extension tests compare the name in lower case, so a
                                        ' name such as X.PDF is recognised too.
                                        If nombre_adjunto.ToLower().EndsWith(".pdf") Or nombre_adjunto.ToLower().EndsWith(".gif") Then
                                            ' PDF and GIF links get a target attribute, so they
                                            ' open in another window instead of replacing the
                                            ' index page.
                                            str = str & "[»][»][»]<a target=[']blank['] "
                                        Else
                                            str = str & "[»][»][»]<a "
                                        End If

                                        If tieneSubcapitulo Then
                                            If pmt.ExisteConcepto(codigoConcepto.Substring(0, 6)) Then
                                                str = str & "href=[']../" & codigoConcepto.Substring(0, 4) & "/" & codigoConcepto.Substring(0, 6) & "/" & nombre_adjunto & "[']>[=]"
                                            Else
                                                str = str & "href=[']../" & codigoConcepto.Substring(0, 4) & "/" & nombre_adjunto & "[']>[=]"
                                            End If
                                        Else
                                            ' Ordinary codes copied their file next to the page,
                                            ' so a bare file name is enough.
                                            str = str & "href=[']" & nombre_adjunto & "[']>[=]"
                                        End If

                                        ' The "http" test comes first, so a URL ending in .pdf
                                        ' still gets url.png. Every other test runs on the
                                        ' lower-cased name.
                                        If nombre_adjunto.StartsWith("http") Then
                                            urlArchivo = "url.png"
                                        ElseIf nombre_adjunto.ToLower().EndsWith(".doc") Or nombre_adjunto.ToLower().EndsWith(".rtf") Then
                                            urlArchivo = "DOCfile16.gif"
                                        ElseIf nombre_adjunto.ToLower().EndsWith(".xls") Or nombre_adjunto.ToLower().EndsWith(".xlsx") Then
                                            urlArchivo = "XLSfile16.gif"
                                        ElseIf nombre_adjunto.ToLower().EndsWith(".gif") Or nombre_adjunto.ToLower().EndsWith(".jpg") Then
                                            ' JPG files share the GIF icon.
                                            urlArchivo = "GIFfile16.gif"
                                        ElseIf nombre_adjunto.ToLower().EndsWith(".pdf") Then
                                            urlArchivo = "PDFfile16.gif"
                                        Else
                                            ' An unknown extension leaves the src pointing at the
                                            ' img folder itself and logs an error naming the
                                            ' concept and the file.
                                            urlArchivo = ""
                                            logNormativa &= vbCrLf & "Error: Extensión no reconocida (" & codigoConcepto & ")" & nombre_adjunto
                                        End If

                                        ' The file name doubles as the alt text, and the link
                                        ' opened above is closed together with the cell.
                                        str = str & "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & nombre_adjunto & "['] " & "src=[']../../img/" & urlArchivo & "[']/></a></td>[=]"
                                    Next
                                End If

                                ' Codes longer than eight characters keep their first eight and
                                ' lower-case the rest; for example, ABCDEFGHIJ becomes ABCDEFGHij.
                                ' Only the display and the folder link below use this form.
                                If codigoConcepto.Length > 8 Then
                                    codigoConcepto = codigoConcepto.Substring(0, 8) & codigoConcepto.Substring(8).ToLower
                                End If
                                ' An "@" code becomes an underlined heading that spans four
                                ' columns, uses the short text only and closes the table at once.
                                If codigoConcepto.Contains("@") Then
                                    str = str & "[»][»]<td colspan=[']4['] style=[']font-family:arial;font-size:11;text-decoration:underline;color:black;[']>"
                                    str = str & "[»][»][»]" & descriptor_corto_concepto & "</td></tr></table>[=]"

                                ElseIf registros > 4 Then
                                    ' The bullet is drawn with the symbol font, as in every data
                                    ' row.
                                    str = str & "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                    str = str & "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;text-decoration:none;color:black;[']>[=]"
                                    ' From the chapter page, ../../Contenido
                                    ' normativa/<chapter>/<code>/ points to the subfolder the
                                    ' attachments were copied into.
                                    str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_a['] href=[']../../Contenido normativa/" & CodigoNNTE & "/" & codigoConcepto & "/['][=]"
                                    str = str & "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                                    str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto & "_a.style.color='red';cod" & id_concepto & "_b.style.color='red'['][=]"
                                    str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto & "_a.style.color='blue';cod" & id_concepto & "_b.style.color='blue'[']>[=]"
                                    str = str & "[»][»][»]" & codigoConcepto & "</a></td>[=]"
                                    ' The description cell has a fixed 340px width, so the
                                    ' normativa column starts at the same place in every row.
                                    str = str & "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                                    str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_b['] href=[']../../Contenido normativa/" & CodigoNNTE & "/" & codigoConcepto & "/['][=]"
                                    str = str & "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                                    str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto & "_a.style.color='red';cod" & id_concepto & "_b.style.color='red'['][=]"
                                    str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto & "_a.style.color='blue';cod" & id_concepto & "_b.style.color='blue'[']>[=]"
                                    str = str & "[»][»][»]" & descriptor_corto_concepto & "</a></td>[=]"
                                    str = str & "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                                    ' The normativa text ends the row and closes this row's table.
                                    str = str & "[»][»][»]" & normativa_este_concepto & "</td></tr></table>[=]"
                                Else
                                    ' With four or fewer attachments the code and the description
                                    ' are plain text, because each icon already links to its own
                                    ' file.
                                    str = str & "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                    str = str & "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                                    str = str & "[»][»][»]" & codigoConcepto & "</td>[=]"
                                    str = str & "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                                    str = str & "[»][»][»]" & descriptor_corto_concepto & "</td>[=]"
                                    str = str & "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                                    ' Same layout as the branch above, without anchors.
                                    str = str & "[»][»][»]" & normativa_este_concepto & "</td></tr></table>[=]"
                                End If

                            Else
                                '-------------------------------------------------------------------------------------------------------------------------------------------
                                '-------------------------------------------------------------------------------------------------------------------------------------------
                                '   Generamos capítulos NNTE..._
                                '-------------------------------------------------------------------------------------------------------------------------------------------
                                '-------------------------------------------------------------------------------------------------------------------------------------------
                                str = str & "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                                ' Green header row for a concept that has its own elements, in the
                                ' same style as the chapter references above.
                                str = str & "[»]<tr style=[']height:22px[']>[=]"
                                ' The first cell holds the code; the second, opened further down,
                                ' holds the short text.
                                str = str & "[»][»]<td style=[']width:75px;background:green;text-align:center;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"

                                'Para discriminar códigos repetidos en capítulos NNTE... añadimos una # al código del concepto
                                '(ver EI90 en NNTE10).
                                Dim codigoCapituloNNTE As String
                                ' A "#" in the code tells repeated codes apart. The first four
                                ' characters name the chapter folder to link to, and if the code
                                ' without "#" is longer than four characters its subfolder is
                                ' added. For example, ABCD# gives ../ABCD/ and ABCD12# gives
                                ' ../ABCD/ABCD12/.
                                If codigoConcepto.Contains("#") Then
                                    codigoCapituloNNTE = codigoConcepto.Substring(0, 4)
                                    If codigoConcepto.Replace("#", "").Length > 4 Then
                                        ' The "#" is stripped before it goes into the path.
                                        str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_a['] href=[']../" & codigoCapituloNNTE & "/" & codigoConcepto.Replace("#", "") & "/['][=]"
                                    Else
                                        ' The code is the chapter itself, so the link goes to its
                                        ' folder.
                                        str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_a['] href=[']../" & codigoCapituloNNTE & "/['][=]"
                                    End If
                                Else
                                    ' Without "#" the link is a subfolder of the current chapter
                                    ' folder.
                                    str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_a['] href=[']" & codigoConcepto & "/['][=]"
                                End If
                                str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto & "_a.style.color='yellow';cod" & id_concepto & "_b.style.color='yellow'['][=]"
                                str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto & "_a.style.color='white';cod" & id_concepto & "_b.style.color='white'['][=]"
                                str = str & "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                                ' The displayed code never shows the "#".
                                str = str & "[»][»][»][»]" & codigoConcepto.Replace("#", "") & "</a></td>"
                                str = str & "[»][»]<td style=[']background:green;text-align:left;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"


                                ' Repeats the same link choice for the description anchor, so both
                                ' cells lead to the same place.
                                If codigoConcepto.Contains("#") Then
                                    codigoCapituloNNTE = codigoConcepto.Substring(0, 4)
                                    If codigoConcepto.Replace("#", "").Length > 4 Then
                                        str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_b['] href=[']../" & codigoCapituloNNTE & "/" & codigoConcepto.Replace("#", "") & "/['][=]"
                                    Else
                                        ' Same chapter-folder case as the code anchor.
                                        str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_b['] href=[']../" & codigoCapituloNNTE & "/['][=]"
                                    End If
                                Else
                                    ' Same relative subfolder as the code anchor.
                                    str = str & "[»][»][»]<a id=[']cod" & id_concepto & "_b['] href=[']" & codigoConcepto & "/['][=]"
                                End If
                                str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto & "_a.style.color='yellow';cod" & id_concepto & "_b.style.color='yellow'['][=]"
                                str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto & "_a.style.color='white';cod" & id_concepto & "_b.style.color='white'['][=]"
                                str = str & "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                                ' Closes the header table. The elements follow in their own table.
                                str = str & "[»][»][»][»]" & descriptor_corto_concepto & "</a></td></tr></table>[=]"

                                '---------------------------------------------------------------------------------------------------------------------------------------
                                'Para cada capítulo NNTE...xxx, hay conjuntos de elementos normativos que deben desarrollar al primer nivel
                                '---------------------------------------------------------------------------------------------------------------------------------------
                                str = str & "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"

                                '----------------------------------------------------------------------------------------
                                ' Los elementos normativos que dependan directamente del capítulo se introducen
                                ' con un concepto_X (equivalente a uno sin capo)
                                ' o, directamente, si tienen un equivalente no nominal sin capo --> 99#!XXYYNN..
                                ' Si se hace de ambas formas, habría doble introducción de información
                                ' Ambos implican --> idx --> El subárbol ha de depender directamente del capítulo

                                Dim n As Integer
                                ' Every element row goes into the single 95% table opened just
                                ' above, which is closed after this loop.
                                For n = 0 To decomposicion_codigo.numeroHijos - 1

                                    Dim id_concepto_elementoNormativo As Long
                                    Dim clsconcepto_elementonormativo As clsConcepto
                                    Dim codigo_elementonormativo As String

                                    ' Each element's id comes from the "hijo" column of this
                                    ' concept's decomposition.
                                    id_concepto_elementoNormativo = decomposicion_codigo.data_view(n)("hijo")
                                    clsconcepto_elementonormativo = pmt.Concepto(id_concepto_elementoNormativo)
                                    codigo_elementonormativo = clsconcepto_elementonormativo.GetDataCodigo()
                                    ' The status box shows CHAPTER.ELEMENT while each element is
                                    ' processed.
                                    frmMain.txtInfo.Text = CodigoNNTE & "." & codigo_elementonormativo
                                    My.Application.DoEvents()

                                    ' The element's short text and "info" field fill the
                                    ' description and normativa columns.
                                    Dim descriptor_corto_elementonormativo As String = clsconcepto_elementonormativo.GetDataTextoCorto
                                    Dim normativa_este_elementonormativo As String = clsconcepto_elementonormativo.GetDataString("info") 'Obtiene el campo normativa

                                    '------------------------------------------------------------------------------
                                    ' Si el elemento normativo no está cargado en el MTE, entonces su información
                                    ' se almacena en el árbol de adjuntos general (idx)
                                    ' Se busca ahí la información de los adjuntos necesarios

                                    Dim tieneSubcapitulo_elementoNormativo As Boolean = codigo_elementonormativo.Contains("_")
                                    ' Same "_" rule as at the leaf level: the code is cut at the
                                    ' first "_" and the base concept's "idx" value becomes the id
                                    ' whose attachments are read.
                                    If tieneSubcapitulo_elementoNormativo Then
                                        codigo_elementonormativo = codigo_elementonormativo.Substring(0, codigo_elementonormativo.IndexOf("_"))
                                        ' This reassignment also changes the id used in the anchor
                                        ' ids and hover handlers of this row.
                                        id_concepto_elementoNormativo = pmt.Concepto(codigo_elementonormativo).GetDataLong("idx")
                                    End If

                                    '------------------------------------------------------------------------------
                                    Dim clsCmd As OleDbCommand
                                    ' Declared per element, so every query starts fresh.
                                    Dim clsAdp As OleDbDataAdapter
                                    Dim clsDs As DataSet
                                    Dim strQuery As String
                                    Dim dvAdjuntos As DataView
                                    Dim registros As Integer
                                    ' "@" elements skip the query and render as heading rows.
                                    If Not codigo_elementonormativo.Contains("@") Then
                                        ' Same numeric, posicion-ordered query as for leaf rows.
                                        strQuery = ("SELECT * FROM Adjuntos WHERE [id_concepto]=" & id_concepto_elementoNormativo & " ORDER BY [posicion];")
                                        clsCmd = New OleDbCommand(strQuery, pmt.cnn)
                                        clsAdp = New OleDbDataAdapter(clsCmd)
                                        clsDs = New DataSet

                                        ' Fill manages the connection's open state as above.
                                        clsAdp.Fill(clsDs, "Adjuntos")

                                        dvAdjuntos = New DataView(clsDs.Tables("Adjuntos"))
                                        registros = dvAdjuntos.Count
                                        ' An element with no attachments is logged and still
                                        ' rendered.
                                        If registros = 0 Then logNormativa &= vbCrLf & "El concepto " & codigo_elementonormativo & " no tiene archivos adjuntos"
                                    Else
                                        ' A Nothing view is never iterated, because both
                                        ' attachment loops need a positive count.
                                        registros = 0
                                        dvAdjuntos = Nothing
                                    End If

                                    ' Ordinary elements copy into chapter\concept. The folder is
                                    ' created for every such element, which makes sure it exists
                                    ' before the first copy.
                                    If Not tieneSubcapitulo_elementoNormativo Then
                                        carpetaNormativa = path_contenido & CodigoNNTE & "\" & codigoConcepto
                                        ' Created before any copy below uses carpetaNormativa.
                                        CrearCarpeta(carpetaNormativa)
                                    End If

                                    ' One row per element inside the shared table.
                                    str = str & "[»]<TR>"

                                    Dim i As Integer
                                    ' The same padding rule keeps four cells before the bullet.
                                    For i = 3 To registros Step -1
                                        str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    Next
                                    ' More than four attachments: four empty cells, and the files
                                    ' are copied into a further subfolder named after the element.
                                    If registros > 4 Then
                                        ' An extra repaint before a run of file copies that may be
                                        ' long.
                                        My.Application.DoEvents()
                                        str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                        str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                        str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                        str = str & "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                        ' For example, NEFE, X and element Y give ...\NEFE\X\Y.
                                        ' Elements with "_" extend whatever value is already set.
                                        carpetaNormativa = carpetaNormativa & "\" & codigo_elementonormativo
                                        Dim i2 As Integer, id_concepto_adjuntado As Long, tipoAdjunto As String, urlArchivo As String
                                        For i2 = 0 To dvAdjuntos.Count - 1
                                            nombre_adjunto = dvAdjuntos(i2)("nombre_archivo")
                                            id_concepto_adjuntado = dvAdjuntos(i2)("id_referencia")
                                            tipoAdjunto = dvAdjuntos(i2)("titulo")
                                            ' As at the leaf level, rows titled "#" are not
                                            ' copied.
                                            If tipoAdjunto <> "#" Then
                                                path_desde = pmt.rutaAdjuntos & "\" & id_concepto_adjuntado & "\" & nombre_adjunto
                                                CopiarArchivo(path_desde, carpetaNormativa & "\" & nombre_adjunto)
                                            End If
                                        Next


                                    ElseIf registros > 0 Then ' MENOS DE 5 ADJUNTOS.
                                        ' One to four attachments: one icon cell each.
                                        Dim i2 As Integer, id_concepto_adjuntado As Long, tipoAdjunto As String, urlArchivo As String
                                        For i2 = 0 To dvAdjuntos.Count - 1
                                            nombre_adjunto = dvAdjuntos(i2)("nombre_archivo")
                                            id_concepto_adjuntado = dvAdjuntos(i2)("id_referencia")
                                            path_desde = pmt.rutaAdjuntos & "\" & id_concepto_adjuntado & "\" & nombre_adjunto
                                            tipoAdjunto = dvAdjuntos(i2)("titulo")

                                            ' URLs and "_" elements are never copied: a URL is
                                            ' linked directly and a "_" element links into its
                                            ' base chapter.
                                            If Not tieneSubcapitulo_elementoNormativo And Not nombre_adjunto.StartsWith("http") Then
                                                CopiarArchivo(path_desde, carpetaNormativa & "\" & nombre_adjunto)
                                            End If
                                            str = str & "[»][»]<td style=[']width:25px;text-align:center[']>[=]"
                                            ' PDF and GIF links open in another window, as at the
                                            ' leaf level.
                                            If nombre_adjunto.ToLower().EndsWith(".pdf") Or nombre_adjunto.ToLower().EndsWith(".gif") Then
                                                str = str & "[»][»][»]<a target=[']blank['] "
                                            Else
                                                str = str & "[»][»][»]<a "
                                            End If
                                            If nombre_adjunto.StartsWith("http") Then
                                                str = str & "[»][»][»]<a target=[']_blank['] href=[']" & nombre_adjunto & "[']>[=]"
                                            Else
                                                ' The same ../chapter or ../chapter/sub choice as at
                                                ' the leaf level, based on the first four and six
                                                ' characters of the element code.
                                                If tieneSubcapitulo_elementoNormativo Then
                                                    ' Needs at least six characters in the element code;
                                                    ' a shorter code makes Substring throw and ends the
                                                    ' run through the Catch below.
                                                    If pmt.ExisteConcepto(codigo_elementonormativo.Substring(0, 6)) Then
                                                        str = str & "href=[']../" & codigo_elementonormativo.Substring(0, 4) & "/" & codigo_elementonormativo.Substring(0, 6) & "/" & nombre_adjunto & "[']>[=]"
                                                    Else
                                                        str = str & "href=[']../" & codigo_elementonormativo.Substring(0, 4) & "/" & nombre_adjunto & "[']>[=]"
                                                    End If
                                                Else
                                                    ' The files were copied into chapter\codigoConcepto
                                                    ' and the page is at chapter level, so the link
                                                    ' prefixes the concept folder.
                                                    str = str & "[»][»][»]<a href=[']" & codigoConcepto & "/" & nombre_adjunto & "[']>[=]"
                                                End If
                                            End If


                                            ' Same icon table as at the leaf level; the URL test
                                            ' must stay first.
                                            If nombre_adjunto.StartsWith("http") Then
                                                urlArchivo = "url.png"
                                            ElseIf nombre_adjunto.ToLower().EndsWith(".doc") Or nombre_adjunto.ToLower().EndsWith(".rtf") Then
                                                urlArchivo = "DOCfile16.gif"
                                            ElseIf nombre_adjunto.ToLower().EndsWith(".xls") Or nombre_adjunto.ToLower().EndsWith(".xlsx") Then
                                                urlArchivo = "XLSfile16.gif"
                                            ElseIf nombre_adjunto.ToLower().EndsWith(".gif") Or nombre_adjunto.ToLower().EndsWith(".jpg") Then
                                                urlArchivo = "GIFfile16.gif"
                                            ElseIf nombre_adjunto.ToLower().EndsWith(".pdf") Then
                                                urlArchivo = "PDFfile16.gif"
                                            Else
                                                urlArchivo = ""
                                                ' The logged code is the parent concept's, not the
                                                ' element's.
                                                logNormativa &= vbCrLf & "Error: Extensión no reconocida (" & codigoConcepto & ")" & nombre_adjunto
                                            End If
                                            ' The icon and the link close together, as in the leaf
                                            ' rows.
                                            str = str & "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & nombre_adjunto & "['] " & "src=[']../../img/" & urlArchivo & "[']/></a></td>[=]"

                                        Next
                                    End If

                                    ' Same display rule as for concept codes: characters after the
                                    ' eighth are lower-cased.
                                    If codigo_elementonormativo.Length > 8 Then
                                        codigo_elementonormativo = codigo_elementonormativo.Substring(0, 8) & codigo_elementonormativo.Substring(8).ToLower
                                    End If
                                    ' Unlike a leaf "@" row, this closes only the row, because the
                                    ' element table stays open until the loop ends.
                                    If codigo_elementonormativo.Contains("@") Then
                                        str = str & "[»][»]<td colspan=[']4['] style=[']font-family:arial;font-size:11;text-decoration:underline;color:black;[']>"
                                        str = str & "[»][»][»]" & descriptor_corto_elementonormativo & "</td></tr>[=]"

                                    ElseIf registros > 4 Then
                                        ' The links point three levels down, to the element's own
                                        ' attachment folder.
                                        str = str & "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13[']>·</td>[=]"
                                        str = str & "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;text-decoration:none;color:black[']>[=]"
                                        ' The path combines the chapter, the parent concept and
                                        ' the element code.
                                        str = str & "[»][»][»]<a id=[']cod" & id_concepto_elementoNormativo & "_a['] href=[']../../Contenido normativa/" & CodigoNNTE & "/" & codigoConcepto & "/" & codigo_elementonormativo & "/['][=]"
                                        str = str & "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                                        str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto_elementoNormativo & "_a.style.color='red';cod" & id_concepto_elementoNormativo & "_b.style.color='red'['][=]"
                                        str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto_elementoNormativo & "_a.style.color='blue';cod" & id_concepto_elementoNormativo & "_b.style.color='blue'[']>[=]"
                                        str = str & "[»][»][»]" & codigo_elementonormativo & "</td>[=]"
                                        str = str & "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                                        str = str & "[»][»][»]<a id=[']cod" & id_concepto_elementoNormativo & "_b['] href=[']../../Contenido normativa/" & CodigoNNTE & "/" & codigoConcepto & "/" & codigo_elementonormativo & "/['][=]"
                                        str = str & "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                                        str = str & "[»][»][»][»]onmouseover=[']cod" & id_concepto_elementoNormativo & "_a.style.color='red';cod" & id_concepto_elementoNormativo & "_b.style.color='red'['][=]"
                                        str = str & "[»][»][»][»]onmouseout=[']cod" & id_concepto_elementoNormativo & "_a.style.color='blue';cod" & id_concepto_elementoNormativo & "_b.style.color='blue'[']>[=]"
                                        str = str & "[»][»][»]" & descriptor_corto_elementonormativo & "</td>[=]"
                                        str = str & "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                                        ' The normativa text closes the element row.
                                        str = str & "[»][»][»]" & normativa_este_elementonormativo & "</td></tr>[=]"
                                    Else

                                        ' Four or fewer attachments: plain text, with the icons
                                        ' carrying the links.
                                        str = str & "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                        str = str & "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                                        str = str & "[»][»][»]" & codigo_elementonormativo & "</td>[=]"
                                        str = str & "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                                        str = str & "[»][»][»]" & descriptor_corto_elementonormativo & "</td>[=]"
                                        str = str & "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                                        str = str & "[»][»][»]" & normativa_este_elementonormativo & "</td></tr>[=]"
                                    End If

                                Next
                                ' Closes the element table after the last element row.
                                str = str & "</table>[=]"
                            End If
                        End If
                    Next

                    '-------------------------------------------------------------------------------------
                    'TOTAL DE LA CABECERA
                    '-------------------------------------------------------------------------------------
                    str = str & "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"
                    ' Footer: a right-aligned "Atrás" link that goes back one step in the browser
                    ' history instead of pointing to a fixed page.
                    str = str & "[»]<tr><td style=[']text-align:right[']>[=]"
                    str = str & "[»][»]<a style=[']text-align:right;font-family:arial;font-size:13px;color:red;font-weight:bold;text-decoration:none['][=]"
                    str = str & "[»][»][»]onmouseover=[']atras.style.color='#5577AA'['][=]"
                    str = str & "[»][»][»]onmouseout=[']atras.style.color='red'['][=]"
                    ' The hover handlers above find this link through its id, atras.
                    str = str & "[»][»][»]id=[']atras['] href=[']JavaScript:history.go(-1)[']>Atrás</a>[=]"
                    str = str & "[»][»]</td></tr></table>[=]"

                    ' A black bar closes the page.
                    str = str & "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
                    str = str & "[»]<tr><td>&nbsp;</td></tr></table>[=]"

                    str = str & "</body></html>[=]"
                    ' Expands the tokens in a single pass over the finished page. The replacement
                    ' also reaches the concatenated descriptions and normativa text, so any token
                    ' sequence in those fields is converted too. "[ ]" becomes a non-breaking
                    ' space.
                    str = str.Replace("[»]", vbTab).Replace("[']", Chr(34)).Replace("[=]", vbCrLf).Replace("[ ]", "&nbsp;")


                    ' FICHERO HTML:
                    Dim fs As New System.IO.FileStream(path_html, IO.FileMode.Create, IO.FileAccess.Write) : fs.Close()
                    ' The FileStream opened with FileMode.Create on the line above empties or
                    ' creates the file, so reopening it for writing starts from an empty file.
                    fs = New System.IO.FileStream(path_html, IO.FileMode.Open, IO.FileAccess.Write)
                    ' Code page 1252 is the Windows ANSI code page, which the meta charset
                    ' of the page declares.
                    Dim sr As New IO.StreamWriter(fs, System.Text.Encoding.GetEncoding(1252))
                    ' The whole page is written in a single call.
                    sr.Write(str)
                    ' The writer is closed first, which flushes the encoded text before the stream
                    ' is closed.
                    sr.Close() : fs.Close()
                    ' Repaints after each page before moving on to the next chapter.
                    My.Application.DoEvents()

                Next
                ' Runs only after every chapter page has been written.
                .DesactivarBarraProgreso()
                .Cursor = Cursors.Default
                ' The collected log text follows the message; with no warnings, only the
                ' completion text is shown.
                MessageBox.Show("Generación finalizada " & logNormativa, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End With

        Catch ex As Exception
            ' Records the failure with the method name before resetting the form, so the error can
            ' be traced after the message box is closed.
            AddLog("modWeb.CrearIndices_Normativa: " & ex.Message)
            ' Restores the progress bar and the cursor, because the With block's own cleanup is
            ' skipped when an exception is thrown.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' Shows only the exception message. The folder is left in place, so a new run means
            ' deleting it first.
            MessageBox.Show("Error en la generación: " & ex.Message, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

End Module
