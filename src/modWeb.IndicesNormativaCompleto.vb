' Builds one static HTML index page, normativa_completo.html, that lists the concept tree as
' nested tables of links into the Contenido normativa folder. It writes the page head first, then
' walks the children of concept 0 as roots, their children as epígrafes, and in some branches a
' further level of subcapítulos and then concepts, reading each node through pmt.Concepto and its
' Descomposicion. For each listed concept it queries the Adjuntos table over pmt.cnn to draw
' attachment icons. Markup is written with bracket placeholders that are expanded before each
' write. Each root's block is appended to the file as soon as it is complete, and the closing tags
' come last, while frmMain shows progress and the current code.
Partial Module modWeb

    ''' <summary>
    ''' Walks the tree three or four levels deep, and the root's code picks the layout. NOVE stops
    ''' the walk. NNTE repeats its header above each epígrafe and adds a subcapítulo level. NOVA and
    ''' NOVB list no epígrafes. For every other root, each epígrafe becomes a capítulo link, a
    ''' single concept row, or a header followed by a concept list.
    ''' </summary>
    Public Sub CrearIndices_NormativaCompleto()
        Try

            ' Every link written below is relative, so it resolves against the folder that holds
            ' this file, both for img/ and for Contenido normativa/.
            Dim archivo As String = pmt.rutaDirectorio & "\normativa_completo.html"
            Dim texto As String = ""

            ' Markup uses placeholders that are expanded before each write: [»] becomes a tab, [']
            ' a double quote, [=] a CRLF line break and [ ] a non-breaking space. This keeps HTML
            ' quotes out of the VB string literals.
            texto &= "<!DOCTYPE html>[=]"
            texto &= "<html>[=]"
            texto &= "<head>[=]"
            texto &= "[»]<meta http-equiv=[']content-type['] content=[']text/html;charset=iso-8859-1[']>[=]"
            texto &= "[»]<title>Normativa</title>[=]"
            texto &= "</head>[=]"
            ' The body is centred at a fixed width of 1024 pixels, with a background image taken
            ' from the img folder next to the page.
            texto &= "<body style=[']color:black;background-image:url('img/bgPREOC.jpg');width:1024px;margin-left:auto;margin-right:auto[']>[=]"
            texto &= "<br>[=]"

            ' Expansion example: [»]<a id=[']x[']>[=] becomes a tab, then <a id="x">, then CRLF.
            ' The same four replacements are repeated before every write, so every fragment must
            ' be expanded before it reaches the file.
            texto = texto.Replace("[»]", vbTab).Replace("[']", """").Replace("[=]", vbCrLf).Replace("[ ]", "&nbsp;")

            ' FileMode.Create truncates any page left by an earlier run, and the stream is closed
            ' straight away. The file is then reopened for the head, and every later write opens
            ' it in Append mode, so the page grows root by root.
            Dim fs As New IO.FileStream(archivo, IO.FileMode.Create, IO.FileAccess.Write)
            fs.Close()

            fs = New IO.FileStream(archivo, IO.FileMode.Open, IO.FileAccess.Write)
            ' Code page 1252 is the Windows ANSI code page. The page declares iso-8859-1, so
            ' accented characters display correctly only when these two match.
            Dim sw As New IO.StreamWriter(fs, System.Text.Encoding.GetEncoding(1252))
            ' The head is written now, before the walk, so all the appends that follow land after
            ' it.
            sw.Write(texto)
            sw.Close()
            fs.Close()

            ' The children of the concept at index 0 are the roots. Each root's whole block is
            ' built in texto and appended before the next root starts.
            Dim dsHijo As clsDescomposicion = pmt.Concepto(0).Descomposicion()
            Dim codigo As String, codigo_raiz As String, codigo_capitulo As String
            Dim codigo_subcapitulo As String, texto_subcapitulo As String
            Dim codigo_concepto As String, texto_concepto As String, indice As String
            ' These variables are shared by all the nested loops and branches. adj_1 and dv are
            ' set afresh for each concept before they are read, and codigo keeps the current
            ' root's code for every path built inside that root.
            Dim cs As clsConcepto, esSubcapitulo As Boolean, esSubconcepto As Boolean
            Dim csCap As clsConcepto, csEpi As clsConcepto, csConc As clsConcepto, csSubcap As clsConcepto
            Dim dsEpi As clsDescomposicion, dsConc As clsDescomposicion, ds As clsDescomposicion
            ' data_view row values are Object, and they are assigned to these Long variables by
            ' implicit conversion.
            Dim dv As DataView, idx As Long, idConc As Long, idEpi As Long, idSubcap As Long
            Dim adj_nombre_archivo As String, adj_1 As Integer, adj_imagen As String

            frmMain.Cursor = Cursors.WaitCursor
            ' The bar is sized to the number of roots and advanced once per root, so a root with
            ' many descendants holds it at one position while that root is processed.
            frmMain.IniciarBarraProgreso(dsHijo.numeroHijos)

            For i As Integer = 0 To dsHijo.numeroHijos - 1

                ' texto is reset for each root and holds only the current root's markup until the
                ' append at the end of this iteration.
                texto = ""
                frmMain.AsignarPorcentajeProgreso(i)

                'recuperamos el idx del hijo
                idx = dsHijo.data_view(i)("hijo")

                'leemos el concepto
                csCap = pmt.Concepto(idx)

                'recuperamos el codigo
                codigo = csCap.GetDataCodigo()
                frmMain.txtInfo.Text = codigo
                ' DoEvents lets the form repaint the code shown in txtInfo while this long loop
                ' keeps the UI thread busy. It is called again at the deeper levels.
                Application.DoEvents()

                ' Despite its name, codigo_raiz gets the root's short text, which appears beside
                ' the code in the root header.
                codigo_raiz = csCap.GetDataTextoCorto

                ' A root coded NOVE ends the walk. Control jumps to Salir, so this root and every
                ' root after it are left out and only the closing tags are written. texto is still
                ' empty at this point, so no markup is dropped.
                If codigo = "NOVE" Then GoTo Salir
                ' NNTE skips the shared root header. Its header is written instead inside the NNTE
                ' branch, once above each of its epígrafes.
                If codigo = "NNTE" Then GoTo FIN_CAPITULO

                ' Root header: a dark blue table with the code in one cell and the short text in
                ' the other, and both link to the root's folder. The anchors get ids cod<idx>_a
                ' and cod<idx>_b, so for idx 12 they are cod12_a and cod12_b.
                texto &= "<br>[=]"
                texto &= "<table style=[']margin-left:auto;margin-right:auto;width:90%;background:#114477[']>[=]"
                texto &= "[»]<tr><td style=[']width:75px;text-align:center[']>[=]"
                texto &= "[»][»][»]<a id=[']cod" & idx & "_a['] href=[']Contenido normativa/" & codigo & "/['][=]"
                texto &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                ' Each handler names both anchors by id as bare names, so hovering over either one
                ' turns both yellow, and moving away turns both white again.
                texto &= "[»][»][»][»]onmouseover=[']cod" & idx & "_a.style.color='yellow';cod" & idx & "_b.style.color='yellow'['][=]"
                texto &= "[»][»][»][»]onmouseout=[']cod" & idx & "_a.style.color='white';cod" & idx & "_b.style.color='white'[']>[=]"
                texto &= "[»][»][»][»]" & codigo & "</a></td>[=]"
                texto &= "[»][»]<td style=[']text-align:left[']>[=]"
                texto &= "[»][»][»]<a id=[']cod" & idx & "_b['] href=[']Contenido normativa/" & codigo & "/['][=]"
                texto &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                texto &= "[»][»][»][»]onmouseover=[']cod" & idx & "_a.style.color='yellow';cod" & idx & "_b.style.color='yellow'['][=]"
                texto &= "[»][»][»][»]onmouseout=[']cod" & idx & "_a.style.color='white';cod" & idx & "_b.style.color='white'[']>[=]"
                texto &= "[»][»][»][»]" & codigo_raiz & "</a></td></tr></table>[=]"

' NNTE arrives here with no root header written.
FIN_CAPITULO:

                ' Second level: each child of the root is an epígrafe. Its code chooses one of
                ' three branches below, and a code with an underscore suffix is first cut down to
                ' its base.
                dsEpi = csCap.Descomposicion

                For j As Integer = 0 To dsEpi.numeroHijos - 1

                    'recuperamos el idx del epigrafe
                    idEpi = dsEpi.data_view(j)("hijo")

                    'leemos el del hijo 
                    csEpi = pmt.Concepto(idEpi)

                    'recuperamos su codigo
                    codigo_capitulo = csEpi.GetDataCodigo()
                    ' The status line shows the root and the epígrafe joined by a dot, for example
                    ' ROOT.EPI.
                    frmMain.txtInfo.Text = codigo & "." & codigo_capitulo
                    Application.DoEvents()

                    ' codigo_epigrafe also holds the short text, not the code. Next, a break
                    ' separates epígrafes under roots whose csCap reports subcapítulos; NNTE is
                    ' excluded because its branch writes its own break.
                    Dim codigo_epigrafe As String = csEpi.GetDataTextoCorto

                    'si el capitulo contiene subcapitulos dejamos un espacio 
                    If csCap.contieneSubcapitulos And codigo <> "NNTE" Then texto &= "<br>[=]"

                    ' An underscore marks a variant, and everything from the first underscore on
                    ' is dropped, so ABC12_3 becomes ABC12.
                    esSubcapitulo = codigo_capitulo.Contains("_")
                    If esSubcapitulo Then codigo_capitulo = codigo_capitulo.Substring(0, codigo_capitulo.IndexOf("_"))

                    ' csConc is the base concept looked up by the cut code, and it is used only
                    ' for the esCapitulo test. An underscored epígrafe whose base is a capítulo
                    ' takes the first branch: one green header row, with its own children not
                    ' listed.
                    csConc = pmt.Concepto(codigo_capitulo)

                    'comprobamos si es un subcapitulo
                    If esSubcapitulo And csConc.esCapitulo Then

                        'escribimos el codigo del capitulo
                        texto &= "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                        texto &= "[»]<tr style=[']height:22px[']>[=]"
                        texto &= "[»][»]<td style=[']width:75px;background:green;text-align:center;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                        ' This branch links to an .html file inside the base concept's folder
                        ' instead of to a folder. For base CAP1 the link is Contenido
                        ' normativa/CAP1/CAP1.html.
                        texto &= "[»][»][»]<a id=[']cod" & idEpi & "_a['] href=[']Contenido normativa/" & codigo_capitulo & "/" & codigo_capitulo & ".html['][=]"
                        texto &= "[»][»][»][»]onmouseover=[']cod" & idEpi & "_a.style.color='yellow';cod" & idEpi & "_b.style.color='yellow'['][=]"
                        texto &= "[»][»][»][»]onmouseout=[']cod" & idEpi & "_a.style.color='white';cod" & idEpi & "_b.style.color='white'['][=]"
                        texto &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                        texto &= "[»][»][»][»]" & codigo_capitulo & "</a></td>"

                        texto &= "[»][»]<td style=[']background:green;text-align:left;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                        texto &= "[»][»][»]<a id=[']cod" & idEpi & "_b['] href=[']Contenido normativa/" & codigo_capitulo & "/" & codigo_capitulo & ".html['][=]"
                        texto &= "[»][»][»][»]onmouseover=[']cod" & idEpi & "_a.style.color='yellow';cod" & idEpi & "_b.style.color='yellow'['][=]"
                        texto &= "[»][»][»][»]onmouseout=[']cod" & idEpi & "_a.style.color='white';cod" & idEpi & "_b.style.color='white'['][=]"
                        texto &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                        texto &= "[»][»][»][»]" & codigo_epigrafe & "</a></td></tr></table>[=]"

                    ElseIf codigo = "NNTE" Then

                        'escribimos el codigo del capitulo
                        texto &= "<br>[=]"
                        ' NNTE branch: above each epígrafe the root header is written again, then
                        ' the epígrafe header, then one block per subcapítulo, which gives a
                        ' four-level listing.
                        texto &= "<table style=[']margin-left:auto;margin-right:auto;width:90%;background:#114477[']>[=]"
                        texto &= "[»]<tr><td style=[']width:75px;text-align:center[']>[=]"
                        ' Because the root header repeats once per epígrafe, its ids add the
                        ' epígrafe position j. For idx 7 and j 2 they are cod7_2_a and cod7_2_b,
                        ' so the repeated headers never share an id.
                        texto &= "[»][»][»]<a id=[']cod" & idx & "_" & j & "_a['] href=[']Contenido normativa/" & codigo & "/['][=]"
                        texto &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                        texto &= "[»][»][»][»]onmouseover=[']cod" & idx & "_" & j & "_a.style.color='yellow';cod" & idx & "_" & j & "_b.style.color='yellow'['][=]"
                        texto &= "[»][»][»][»]onmouseout=[']cod" & idx & "_" & j & "_a.style.color='white';cod" & idx & "_" & j & "_b.style.color='white'[']>[=]"
                        texto &= "[»][»][»][»]" & codigo & "</a></td>[=]"

                        texto &= "[»][»]<td style=[']text-align:left[']>[=]"
                        texto &= "[»][»][»]<a id=[']cod" & idx & "_" & j & "_b['] href=[']Contenido normativa/" & codigo & "/['][=]"
                        texto &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                        texto &= "[»][»][»][»]onmouseover=[']cod" & idx & "_" & j & "_a.style.color='yellow';cod" & idx & "_" & j & "_b.style.color='yellow'['][=]"
                        texto &= "[»][»][»][»]onmouseout=[']cod" & idx & "_" & j & "_a.style.color='white';cod" & idx & "_" & j & "_b.style.color='white'[']>[=]"
                        texto &= "[»][»][»][»]" & codigo_raiz & "</a></td></tr></table>[=]"

                        'escribimos el codigo del epigrafe
                        texto &= "<table style=[']margin-left:auto;margin-right:auto;width:90%;background:#114477[']>[=]"
                        texto &= "[»]<tr><td style=[']width:75px;text-align:center[']>[=]"
                        ' The epígrafe header links one folder below the root, Contenido
                        ' normativa/NNTE/<epígrafe code>/.
                        texto &= "[»][»][»]<a id=[']cod" & idEpi & "_a['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/['][=]"
                        texto &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                        texto &= "[»][»][»][»]onmouseover=[']cod" & idEpi & "_a.style.color='yellow';cod" & idEpi & "_b.style.color='yellow'['][=]"
                        texto &= "[»][»][»][»]onmouseout=[']cod" & idEpi & "_a.style.color='white';cod" & idEpi & "_b.style.color='white'[']>[=]"
                        texto &= "[»][»][»][»]" & codigo_capitulo & "</A></TD>[=]"
                        texto &= "[»][»]<td style=[']text-align:left[']>[=]"
                        texto &= "[»][»][»]<a id=[']cod" & idEpi & "_b['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/['][=]"
                        texto &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                        texto &= "[»][»][»][»]onmouseover=[']cod" & idEpi & "_a.style.color='yellow';cod" & idEpi & "_b.style.color='yellow'['][=]"
                        texto &= "[»][»][»][»]onmouseout=[']cod" & idEpi & "_a.style.color='white';cod" & idEpi & "_b.style.color='white'[']>[=]"
                        ' The trailing break separates the epígrafe header from its first
                        ' subcapítulo.
                        texto &= "[»][»][»][»]" & codigo_epigrafe & "</a></td></tr></table>[=]<br>[=]"

                        ' Third level for NNTE: the epígrafe's children are subcapítulos, and each
                        ' one gets its own green header and its own concept table.
                        ds = csEpi.Descomposicion

                        For k As Integer = 0 To ds.numeroHijos - 1

                            'recuperamos el idx del subcapitulo
                            idSubcap = ds.data_view(k)("hijo")

                            'leemos el subcapitulo
                            csSubcap = pmt.Concepto(idSubcap)

                            codigo_subcapitulo = csSubcap.GetDataCodigo()
                            texto_subcapitulo = csSubcap.GetDataTextoCorto()

                            'escribimos el subcapitulo
                            texto &= "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                            ' The subcapítulo header reuses the green two-cell layout of the
                            ' capítulo row, with ids built from idSubcap.
                            texto &= "[»]<tr style=[']height:22px[']>[=]"
                            texto &= "[»][»]<td style=[']width:75px;background:green;text-align:center;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                            ' Subcapítulo links go three folders deep, root/epígrafe/subcapítulo,
                            ' for example Contenido normativa/NNTE/E1/S1/.
                            texto &= "[»][»][»]<a id=[']cod" & idSubcap & "_a['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/" & codigo_subcapitulo & "/['][=]"
                            texto &= "[»][»][»][»]onmouseover=[']cod" & idSubcap & "_a.style.color='yellow';cod" & idSubcap & "_b.style.color='yellow'['][=]"
                            texto &= "[»][»][»][»]onmouseout=[']cod" & idSubcap & "_a.style.color='white';cod" & idSubcap & "_b.style.color='white'['][=]"
                            texto &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            texto &= "[»][»][»][»]" & codigo_subcapitulo & "</a></td>"

                            texto &= "[»][»]<td style=[']background:green;text-align:left;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                            texto &= "[»][»][»]<a id=[']cod" & idSubcap & "_b['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/" & codigo_subcapitulo & "/['][=]"
                            texto &= "[»][»][»][»]onmouseover=[']cod" & idSubcap & "_a.style.color='yellow';cod" & idSubcap & "_b.style.color='yellow'['][=]"
                            texto &= "[»][»][»][»]onmouseout=[']cod" & idSubcap & "_a.style.color='white';cod" & idSubcap & "_b.style.color='white'['][=]"
                            texto &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            texto &= "[»][»][»][»]" & texto_subcapitulo & "</a></td></tr></table>[=]"

                            'escribimos los conceptos
                            texto &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"

                            ' Fourth level: each child of the subcapítulo becomes one row in the
                            ' 95% table opened just above.
                            dsConc = csSubcap.Descomposicion

                            For z As Integer = 0 To dsConc.numeroHijos - 1

                                'obtenemos el idx del hijo
                                idConc = dsConc.data_view(z)("hijo")

                                'leemos el concepto
                                cs = pmt.Concepto(idConc)

                                codigo_concepto = cs.GetDataCodigo()
                                texto_concepto = cs.GetDataTextoCorto()
                                ' indice is the concept's info string, shown in bold in the last
                                ' cell of a normal row.
                                indice = cs.GetDataString("info")

                                ' The underscore suffix is dropped from the code as before, but
                                ' idConc keeps the child's own idx, so this loop queries the
                                ' attachments of the underscored child itself.
                                esSubconcepto = codigo_concepto.Contains("_")
                                If esSubconcepto Then codigo_concepto = codigo_concepto.Substring(0, codigo_concepto.IndexOf("_"))

                                'obtenemos los adjuntos del concepto
                                If Not codigo_concepto.Contains("@") Then

                                    ' Attachments are fetched for the concept and sorted by
                                    ' posicion, so the icons appear in their stored order. idConc
                                    ' is a Long, so only a number is placed in the SQL text, and
                                    ' the query runs on the shared pmt.cnn connection.
                                    Dim strSQL_ADJUNTOS As String = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idConc & " ORDER BY [posicion];"
                                    Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL_ADJUNTOS, pmt.cnn)
                                    Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(cmd)
                                    Dim ds_ As DataSet = New DataSet()
                                    ' Fill loads the rows into a new DataSet under the table name
                                    ' Adjuntos, and the DataView reads them back from there.
                                    da.Fill(ds_, "Adjuntos")
                                    dv = New DataView(ds_.Tables("Adjuntos"))

                                    ' adj_1 decides the row layout below: fewer than four
                                    ' attachments means icons, and four or more means a linked
                                    ' code with no icons.
                                    adj_1 = dv.Count

                                Else

                                    ' Codes containing @ are section headings. No query is run,
                                    ' adj_1 is 0 and dv is cleared, and the row later becomes an
                                    ' underlined caption.
                                    adj_1 = 0
                                    dv = Nothing

                                End If

                                texto &= "[»]<tr>"
                                ' Each row has four 25-pixel attachment columns. With fewer than
                                ' four attachments, the loop counts down from 3 to adj_1 and
                                ' writes 4 - adj_1 empty cells, then one icon per attachment. For
                                ' adj_1 = 1, x runs 3, 2, 1, giving three blanks and one icon; for
                                ' adj_1 = 0 it gives four blanks.
                                If adj_1 < 4 Then

                                    For x As Integer = 3 To adj_1 Step -1
                                        texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    Next

                                    ' dv is read only when adj_1 > 0, which also covers the
                                    ' Nothing set for @ codes.
                                    If adj_1 > 0 Then
                                        For y As Integer = 0 To dv.Count - 1

                                            adj_nombre_archivo = dv(y)("nombre_archivo")

                                            texto &= "[»][»]<td style=[']width:25px;text-align:center[']>[=]"
                                            ' Names ending in .pdf or .gif, compared in lower
                                            ' case, get a target attribute on the link, so the
                                            ' file opens in another window.
                                            If adj_nombre_archivo.ToLower().EndsWith(".pdf") Or adj_nombre_archivo.ToLower().EndsWith(".gif") = True Then texto &= "[»][»][»]<a target=[']blank['] " Else texto &= "[»][»][»]<a "
                                            ' A name starting with http is an absolute address, so
                                            ' it is used as the href unchanged and opens in a new
                                            ' window.
                                            If adj_nombre_archivo.StartsWith("http") = True Then
                                                texto &= "target=[']_blank['] href=[']" & adj_nombre_archivo & "[']>[=]"
                                            ElseIf esSubconcepto Then
                                                ' A variant concept's files are found through its
                                                ' base. If pmt.ExisteConcepto accepts the first six
                                                ' characters, the path is first four/first six/file;
                                                ' otherwise it is first four/file. Base ABCD12 gives
                                                ' Contenido normativa/ABCD/ABCD12/name. Both
                                                ' Substring calls need at least six characters, and
                                                ' a shorter code throws, which ends the run through
                                                ' the Catch.
                                                If pmt.ExisteConcepto(codigo_concepto.Substring(0, 6)) Then
                                                    texto &= "href=[']Contenido normativa/" & codigo_concepto.Substring(0, 4) & "/" & codigo_concepto.Substring(0, 6) & "/" & adj_nombre_archivo & "[']>[=]"
                                                Else
                                                    texto &= "href=[']Contenido normativa/" & codigo_concepto.Substring(0, 4) & "/" & adj_nombre_archivo & "[']>[=]"
                                                End If
                                            Else
                                                ' Other attachments are in the subcapítulo's folder,
                                                ' for example Contenido normativa/NNTE/E1/S1/name.
                                                texto &= "href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/" & codigo_subcapitulo & "/" & adj_nombre_archivo & "[']>[=]"
                                            End If

                                            ' Extensions are compared in lower case, so a name such
                                            ' as FILE.PDF gets its icon too. The
                                            ' http test comes first, so a URL ending in .pdf still
                                            ' gets url.png.
                                            If adj_nombre_archivo.StartsWith("http") = True Then adj_imagen = "url.png" _
                                                Else If adj_nombre_archivo.ToLower().EndsWith(".doc") = True Or adj_nombre_archivo.ToLower().EndsWith(".rtf") = True Then adj_imagen = "DOCfile16.gif" _
                                                Else If adj_nombre_archivo.ToLower().EndsWith(".xls") = True Or adj_nombre_archivo.ToLower().EndsWith(".xlsx") = True Then adj_imagen = "XLSfile16.gif" _
                                                Else If adj_nombre_archivo.ToLower().EndsWith(".gif") = True Or adj_nombre_archivo.ToLower().EndsWith(".jpg") = True Then adj_imagen = "GIFfile16.gif" _
                                                Else If adj_nombre_archivo.ToLower().EndsWith(".pdf") = True Then adj_imagen = "PDFfile16.gif" Else adj_imagen = ""

                                            ' The icon is 16 pixels wide inside the link, and the
                                            ' file name also serves as its alt text.
                                            texto &= "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & adj_nombre_archivo & "['] src=[']img/" & adj_imagen & "[']/></a></td>[=]"

                                        Next
                                    End If

                                    ' Codes longer than eight characters keep the first eight as
                                    ' written and lower-case the rest, so ABCDEFGHIJ is shown as
                                    ' ABCDEFGHij. This runs after the attachment links are built,
                                    ' so those paths use the code as stored.
                                    If codigo_concepto.Length > 8 Then codigo_concepto = codigo_concepto.Substring(0, 8) & codigo_concepto.Substring(8).ToLower

                                    ' For @ headings, the text spans four columns after the four
                                    ' empty attachment cells, underlined, with no bullet, code or
                                    ' info.
                                    If codigo_concepto.Contains("@") Then

                                        texto &= "[»][»]<td colspan=[']4['] style=[']font-family:arial;font-size:11px;text-decoration:underline;color:black;[']>"
                                        texto &= "[»][»][»]" & texto_concepto & "</td></tr>[=]"

                                    Else

                                        ' A normal row has a bullet cell, the code in bold blue,
                                        ' the short text in a 340-pixel cell and the info text
                                        ' last. The code is plain text here, and only the icons
                                        ' are links.
                                        texto &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"

                                        texto &= "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                                        texto &= "[»][»][»]" & codigo_concepto & "</td>[=]"

                                        texto &= "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                                        texto &= "[»][»][»]" & texto_concepto & "</td>[=]"

                                        texto &= "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                                        texto &= "[»][»][»]" & indice & "</td></tr>[=]"

                                    End If

                                    ' Yields once per concept row, so the form stays responsive
                                    ' inside the innermost loop.
                                    Application.DoEvents()

                                Else

                                    ' With four or more attachments, no icons are written. The row
                                    ' gets four empty cells, and the code becomes a link to the
                                    ' concept's own folder, root/epígrafe/subcapítulo/code.
                                    texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"

                                    texto &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"

                                    texto &= "[»][»]<td style=[']width:85px[']>[=]"
                                    texto &= "[»][»][»]<a style=[']font-family:arial;font-size:11px;color:#003366;font-weight:bold;text-decoration:none['][=]"
                                    ' Here the anchor's id is the concept code itself, and the
                                    ' handlers refer to it by that name, turning it red on hover
                                    ' and back to dark blue afterwards.
                                    texto &= "[»][»][»][»]onmouseover=[']" & codigo_concepto & ".style.color='red'['][=]"
                                    texto &= "[»][»][»][»]onmouseout=[']" & codigo_concepto & ".style.color='#003366'['][=]"
                                    texto &= "[»][»][»][»]id=[']" & codigo_concepto & "['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/" & codigo_subcapitulo & "/" & codigo_concepto & "/[']>[=]"
                                    texto &= "[»][»][»]" & codigo_concepto & "</a></td>[=]"

                                    texto &= "[»][»]<td style=[']font-family:arial;font-size:13px;text-align:left[']>[=]"
                                    texto &= "[»][»][»]" & texto_concepto & "</td></tr>[=]"

                                End If

                            Next
                            ' Closes the concept table of this subcapítulo and adds a break before
                            ' the next one.
                            texto &= "</table>[=]<br>[=]"

                        Next

                    Else

                        ' Roots NOVA and NOVB list none of their epígrafes. The jump lands at
                        ' FIN_EPIGRAFE and goes on to the next epígrafe, so only the root header
                        ' and any breaks are written.
                        If codigo = "NOVA" Or codigo = "NOVB" Then GoTo FIN_EPIGRAFE

                        ds = csEpi.Descomposicion
                        ' An epígrafe with no children is drawn as a single concept row. One with
                        ' children takes the Else branch: a green header followed by its concept
                        ' list.
                        If ds.numeroHijos = 0 Then

                            ' The childless epígrafe gets its own 95% table holding that one row.
                            texto &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"

                            indice = csEpi.GetDataString("info")

                            ' For an underscored epígrafe, idEpi is switched to the base concept's
                            ' idx. The attachments then come from the base, and the hover ids in
                            ' the link row below use that idx too, because codigo_capitulo was
                            ' already cut to the base code.
                            esSubconcepto = esSubcapitulo
                            If esSubconcepto Then idEpi = pmt.Concepto(codigo_capitulo).GetDataLong("idx")

                            'optenemos los adjuntos del concepto
                            If Not codigo_capitulo.Contains("@") Then

                                ' Same attachment query as in the concept loops, but keyed on
                                ' idEpi.
                                Dim strSQL_ADJUNTOS As String = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idEpi & " ORDER BY [posicion];"
                                Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL_ADJUNTOS, pmt.cnn)
                                Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(cmd)
                                Dim ds_ As DataSet = New DataSet()
                                da.Fill(ds_, "Adjuntos")
                                dv = New DataView(ds_.Tables("Adjuntos"))

                                adj_1 = dv.Count

                            Else

                                adj_1 = 0
                                dv = Nothing

                            End If

                            texto &= "[»]<tr>"
                            If adj_1 < 4 Then

                                For x As Integer = 3 To adj_1 Step -1
                                    texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                Next

                                If adj_1 > 0 Then
                                    For y As Integer = 0 To dv.Count - 1

                                        adj_nombre_archivo = dv(y)("nombre_archivo")

                                        texto &= "[»][»]<td style=[']width:25px;text-align:center[']>[=]"
                                        If adj_nombre_archivo.ToLower().EndsWith(".pdf") Or adj_nombre_archivo.ToLower().EndsWith(".gif") = True Then texto &= "[»][»][»]<a target=[']blank['] " Else texto &= "[»][»][»]<a "
                                        If adj_nombre_archivo.StartsWith("http") = True Then
                                            texto &= "target=[']_blank['] href=[']" & adj_nombre_archivo & "[']>[=]"
                                        ElseIf esSubconcepto Then
                                            ' Variant epígrafes find their files through the base
                                            ' code exactly as variant concepts do, with the same
                                            ' six-character requirement.
                                            If pmt.ExisteConcepto(codigo_capitulo.Substring(0, 6)) Then
                                                texto &= "href=[']Contenido normativa/" & codigo_capitulo.Substring(0, 4) & "/" & codigo_capitulo.Substring(0, 6) & "/" & adj_nombre_archivo & "[']>[=]"
                                            Else
                                                texto &= "href=[']Contenido normativa/" & codigo_capitulo.Substring(0, 4) & "/" & adj_nombre_archivo & "[']>[=]"
                                            End If
                                        Else
                                            ' Attachments of a plain epígrafe are directly in the
                                            ' root's folder, Contenido normativa/<root>/name, one
                                            ' level higher than concept attachments.
                                            texto &= "href=[']Contenido normativa/" & codigo & "/" & adj_nombre_archivo & "[']>[=]"
                                        End If

                                        If adj_nombre_archivo.StartsWith("http") = True Then adj_imagen = "url.png" _
                                            Else If adj_nombre_archivo.ToLower().EndsWith(".doc") = True Or adj_nombre_archivo.ToLower().EndsWith(".rtf") = True Then adj_imagen = "DOCfile16.gif" _
                                            Else If adj_nombre_archivo.ToLower().EndsWith(".xls") = True Or adj_nombre_archivo.ToLower().EndsWith(".xlsx") = True Then adj_imagen = "XLSfile16.gif" _
                                            Else If adj_nombre_archivo.ToLower().EndsWith(".gif") = True Or adj_nombre_archivo.ToLower().EndsWith(".jpg") = True Then adj_imagen = "GIFfile16.gif" _
                                            Else If adj_nombre_archivo.ToLower().EndsWith(".pdf") = True Then adj_imagen = "PDFfile16.gif" Else adj_imagen = ""

                                        texto &= "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & adj_nombre_archivo & "['] src=[']img/" & adj_imagen & "[']/></a></td>[=]"

                                    Next
                                End If

                                ' Same display rule as for concept codes: beyond eight characters
                                ' the rest is lower-cased, after the links are built.
                                If codigo_capitulo.Length > 8 Then codigo_capitulo = codigo_capitulo.Substring(0, 8) & codigo_capitulo.Substring(8).ToLower

                                ' In this single-row layout, the table is closed inside each
                                ' branch, right after the row.
                                If codigo_capitulo.Contains("@") Then

                                    texto &= "[»][»]<td colspan=[']4['] style=[']font-family:arial;font-size:11px;text-decoration:underline;color:black;[']>"
                                    texto &= "[»][»][»]" & codigo_epigrafe & "</td></tr>[=]"
                                    texto &= "</table>[=]"

                                Else

                                    texto &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"

                                    texto &= "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                                    texto &= "[»][»][»]" & codigo_capitulo & "</td>[=]"

                                    texto &= "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                                    texto &= "[»][»][»]" & codigo_epigrafe & "</td>[=]"

                                    texto &= "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                                    texto &= "[»][»][»]" & indice & "</td></tr>[=]"
                                    texto &= "</table>[=]"

                                End If

                            Else

                                ' With four or more attachments, the row gets four empty cells,
                                ' then the code and short text as links to the epígrafe's folder.
                                ' Both turn red together on hover through the shared cod<idEpi>
                                ' ids.
                                texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"

                                texto &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13[']>·</td>[=]"

                                texto &= "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;text-decoration:none;color:black[']>[=]"
                                texto &= "[»][»][»]<a id=[']cod" & idEpi & "_a['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/['][=]"
                                texto &= "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                                texto &= "[»][»][»][»]onmouseover=[']cod" & idEpi & "_a.style.color='red';cod" & idEpi & "_b.style.color='red'['][=]"
                                texto &= "[»][»][»][»]onmouseout=[']cod" & idEpi & "_a.style.color='blue';cod" & idEpi & "_b.style.color='blue'[']>[=]"
                                texto &= "[»][»][»]" & codigo_capitulo & "</td>[=]"

                                texto &= "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                                texto &= "[»][»][»]<a id=[']cod" & idEpi & "_b['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/['][=]"
                                texto &= "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                                texto &= "[»][»][»][»]onmouseover=[']cod" & idEpi & "_a.style.color='red';cod" & idEpi & "_b.style.color='red'['][=]"
                                texto &= "[»][»][»][»]onmouseout=[']cod" & idEpi & "_a.style.color='blue';cod" & idEpi & "_b.style.color='blue'[']>[=]"
                                texto &= "[»][»][»]" & codigo_epigrafe & "</td>[=]"

                                texto &= "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                                texto &= "[»][»][»]" & indice & "</td></tr>[=]"

                            End If

                        Else
                            'cuando el epigrafe tiene subcapitulos

                            'escribimos el epigrafe
                            texto &= "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                            texto &= "[»]<tr style=[']height:22px[']>[=]"
                            texto &= "[»][»]<td style=[']width:75px;background:green;text-align:center;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                            ' A # in the epígrafe code takes the link out of the current root. The
                            ' first four characters name the root folder, and if the code without
                            ' # is longer than four characters, it adds a second folder. ABCD#12
                            ' gives Contenido normativa/ABCD/ABCD12/, and ABCD# gives Contenido
                            ' normativa/ABCD/. The displayed code drops the #.
                            If codigo_capitulo.Contains("#") Then

                                Dim capt As String = codigo_capitulo.Substring(0, 4)
                                If codigo_capitulo.Replace("#", "").Length > 4 Then
                                    texto &= "[»][»][»]<a id=[']cod" & idEpi & "_a['] href=[']Contenido normativa/" & capt & "/" & codigo_capitulo.Replace("#", "") & "/['][=]"
                                Else
                                    texto &= "[»][»][»]<a id=[']cod" & idEpi & "_a['] href=[']Contenido normativa/" & capt & "/['][=]"
                                End If

                            Else
                                texto &= "[»][»][»]<a id=[']cod" & idEpi & "_a['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/['][=]"
                            End If
                            texto &= "[»][»][»][»]onmouseover=[']cod" & idEpi & "_a.style.color='yellow';cod" & idEpi & "_b.style.color='yellow'['][=]"
                            texto &= "[»][»][»][»]onmouseout=[']cod" & idEpi & "_a.style.color='white';cod" & idEpi & "_b.style.color='white'['][=]"
                            texto &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            texto &= "[»][»][»][»]" & codigo_capitulo.Replace("#", "") & "</a></td>"

                            texto &= "[»][»]<td style=[']background:green;text-align:left;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                            ' The text cell repeats the same link choice, so both anchors point to
                            ' the same place.
                            If codigo_capitulo.Contains("#") Then

                                Dim capt As String = codigo_capitulo.Substring(0, 4)
                                If codigo_capitulo.Replace("#", "").Length > 4 Then
                                    texto &= "[»][»][»]<a id=[']cod" & idEpi & "_b['] href=[']Contenido normativa/" & capt & "/" & codigo_capitulo.Replace("#", "") & "/['][=]"
                                Else
                                    texto &= "[»][»][»]<a id=[']cod" & idEpi & "_b['] href=[']Contenido normativa/" & capt & "/['][=]"
                                End If

                            Else
                                texto &= "[»][»][»]<a id=[']cod" & idEpi & "_b['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/['][=]"
                            End If
                            texto &= "[»][»][»][»]onmouseover=[']cod" & idEpi & "_a.style.color='yellow';cod" & idEpi & "_b.style.color='yellow'['][=]"
                            texto &= "[»][»][»][»]onmouseout=[']cod" & idEpi & "_a.style.color='white';cod" & idEpi & "_b.style.color='white'['][=]"
                            texto &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            texto &= "[»][»][»][»]" & codigo_epigrafe & "</a></td></tr></table>[=]"

                            'escribimos los conceptos
                            texto &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"

                            ' The child concepts of this epígrafe, one table row each. Unlike the
                            ' subcapítulo loop, this loop updates the status text for every
                            ' concept.
                            For z As Integer = 0 To ds.numeroHijos - 1

                                'obtenemos el idx del hijo
                                idConc = ds.data_view(z)("hijo")

                                'leemos el concepto
                                cs = pmt.Concepto(idConc)

                                'recuperamos el codigo
                                codigo_concepto = cs.GetDataCodigo()
                                frmMain.txtInfo.Text = codigo & "." & codigo_concepto
                                Application.DoEvents()

                                texto_concepto = cs.GetDataTextoCorto()
                                indice = cs.GetDataString("info")

                                ' Here an underscore also switches idConc to the base concept's
                                ' idx, looked up by the cut code. Attachments, and the hover ids
                                ' in the linked layout, then come from the base instead of the
                                ' variant.
                                esSubconcepto = codigo_concepto.Contains("_")
                                If esSubconcepto Then
                                    codigo_concepto = codigo_concepto.Substring(0, codigo_concepto.IndexOf("_"))
                                    idConc = pmt.Concepto(codigo_concepto).GetDataLong("idx")
                                End If

                                'obtenemos los adjuntos del concepto
                                If Not codigo_concepto.Contains("@") Then

                                    ' Attachments of the concept, or of its base for variants, in
                                    ' posicion order.
                                    Dim strSQL_ADJUNTOS As String = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idConc & " ORDER BY [posicion];"
                                    Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSQL_ADJUNTOS, pmt.cnn)
                                    Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(cmd)
                                    Dim ds_ As DataSet = New DataSet()
                                    da.Fill(ds_, "Adjuntos")
                                    dv = New DataView(ds_.Tables("Adjuntos"))

                                    adj_1 = dv.Count

                                Else

                                    adj_1 = 0
                                    dv = Nothing

                                End If

                                texto &= "[»]<tr>"
                                If adj_1 < 4 Then

                                    For x As Integer = 3 To adj_1 Step -1
                                        texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    Next

                                    If adj_1 > 0 Then
                                        For y As Integer = 0 To dv.Count - 1

                                            adj_nombre_archivo = dv(y)("nombre_archivo")

                                            texto &= "[»][»]<td style=[']width:25px;text-align:center[']>[=]"
                                            If adj_nombre_archivo.ToLower().EndsWith(".pdf") Or adj_nombre_archivo.ToLower().EndsWith(".gif") = True Then texto &= "[»][»][»]<a target=[']blank['] " Else texto &= "[»][»][»]<a "
                                            ' In this loop, a name starting with http is used as
                                            ' the link itself, as it is in the other loops.
                                            If adj_nombre_archivo.StartsWith("http") = True Then
                                                ' Only names starting with http bypass the folder
                                                ' paths built below.
                                                texto &= "target=[']_blank['] href=[']" & adj_nombre_archivo & "[']>[=]"
                                            Else
                                                If esSubconcepto Then
                                                    If pmt.ExisteConcepto(codigo_concepto.Substring(0, 6)) Then
                                                        texto &= "href=[']Contenido normativa/" & codigo_concepto.Substring(0, 4) & "/" & codigo_concepto.Substring(0, 6) & "/" & adj_nombre_archivo & "[']>[=]"
                                                    Else
                                                        texto &= "href=[']Contenido normativa/" & codigo_concepto.Substring(0, 4) & "/" & adj_nombre_archivo & "[']>[=]"
                                                    End If
                                                Else
                                                    ' Attachments of non-variant concepts are in the
                                                    ' epígrafe's folder, Contenido
                                                    ' normativa/<root>/<epígrafe>/name.
                                                    texto &= "href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/" & adj_nombre_archivo & "[']>[=]"
                                                End If
                                            End If

                                            If adj_nombre_archivo.StartsWith("http") = True Then adj_imagen = "url.png" _
                                                Else If adj_nombre_archivo.ToLower().EndsWith(".doc") = True Or adj_nombre_archivo.ToLower().EndsWith(".rtf") = True Then adj_imagen = "DOCfile16.gif" _
                                                Else If adj_nombre_archivo.ToLower().EndsWith(".xls") = True Or adj_nombre_archivo.ToLower().EndsWith(".xlsx") = True Then adj_imagen = "XLSfile16.gif" _
                                                Else If adj_nombre_archivo.ToLower().EndsWith(".gif") = True Or adj_nombre_archivo.ToLower().EndsWith(".jpg") = True Then adj_imagen = "GIFfile16.gif" _
                                                Else If adj_nombre_archivo.ToLower().EndsWith(".pdf") = True Then adj_imagen = "PDFfile16.gif" Else adj_imagen = ""

                                            texto &= "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & adj_nombre_archivo & "['] src=[']img/" & adj_imagen & "[']/></a></td>[=]"

                                        Next
                                    End If

                                    If codigo_concepto.Length > 8 Then codigo_concepto = codigo_concepto.Substring(0, 8) & codigo_concepto.Substring(8).ToLower

                                    If codigo_concepto.Contains("@") Then

                                        texto &= "[»][»]<td colspan=[']4['] style=[']font-family:arial;font-size:11px;text-decoration:underline;color:black;[']>"
                                        texto &= "[»][»][»]" & texto_concepto & "</td></tr>[=]"

                                    Else

                                        texto &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"

                                        texto &= "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                                        texto &= "[»][»][»]" & codigo_concepto & "</td>[=]"

                                        texto &= "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                                        texto &= "[»][»][»]" & texto_concepto & "</td>[=]"

                                        texto &= "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                                        texto &= "[»][»][»]" & indice & "</td></tr>[=]"

                                    End If

                                Else

                                    ' This DoEvents runs only for rows with four or more
                                    ' attachments; the other rows rely on the call made when the
                                    ' status text was set.
                                    Application.DoEvents()

                                    texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    texto &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"

                                    texto &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13[']>·</td>[=]"

                                    texto &= "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;text-decoration:none;color:black[']>[=]"
                                    ' The code and the text link to the concept's folder,
                                    ' root/epígrafe/code, using the code cut at any underscore, in
                                    ' the case it has when stored.
                                    texto &= "[»][»][»]<a id=[']cod" & idConc & "_a['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/" & codigo_concepto & "/['][=]"
                                    texto &= "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                                    texto &= "[»][»][»][»]onmouseover=[']cod" & idConc & "_a.style.color='red';cod" & idConc & "_b.style.color='red'['][=]"
                                    texto &= "[»][»][»][»]onmouseout=[']cod" & idConc & "_a.style.color='blue';cod" & idConc & "_b.style.color='blue'[']>[=]"
                                    texto &= "[»][»][»]" & codigo_concepto & "</td>[=]"

                                    texto &= "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                                    texto &= "[»][»][»]<a id=[']cod" & idConc & "_b['] href=[']Contenido normativa/" & codigo & "/" & codigo_capitulo & "/" & codigo_concepto & "/['][=]"
                                    texto &= "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                                    texto &= "[»][»][»][»]onmouseover=[']cod" & idConc & "_a.style.color='red';cod" & idConc & "_b.style.color='red'['][=]"
                                    texto &= "[»][»][»][»]onmouseout=[']cod" & idConc & "_a.style.color='blue';cod" & idConc & "_b.style.color='blue'[']>[=]"
                                    texto &= "[»][»][»]" & texto_concepto & "</td>[=]"

                                    texto &= "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                                    texto &= "[»][»][»]" & indice & "</td></tr>[=]"

                                End If

                            Next
                            ' Closes the concept table of this epígrafe.
                            texto &= "</table>[=]"

                        End If

' Target of the NOVA and NOVB jump. The epígrafe's markup is skipped, and the loop goes on to the
' next epígrafe.
FIN_EPIGRAFE:
                    End If

                Next

                ' The finished root block is expanded and appended, reopening the file in Append
                ' mode each time. Only one root's markup is held in memory, and roots already
                ' written stay in the file if a later one fails.
                texto = texto.Replace("[»]", vbTab).Replace("[']", """").Replace("[=]", vbCrLf).Replace("[ ]", "&nbsp;")
                fs = New IO.FileStream(archivo, IO.FileMode.Append, IO.FileAccess.Write)
                sw = New IO.StreamWriter(fs, System.Text.Encoding.GetEncoding(1252))
                sw.Write(texto)
                sw.Close()
                fs.Close()
                Application.DoEvents()

            Next

' Reached after the last root, or straight from the NOVE jump; both paths close the page the same
' way.
Salir:
            ' Assigning here rather than appending is harmless: at both entry points texto has
            ' already been written or is still empty.
            texto = "</body></html>[=]"

            texto = texto.Replace("[»]", vbTab).Replace("[']", """").Replace("[=]", vbCrLf).Replace("[ ]", "&nbsp;")
            fs = New IO.FileStream(archivo, IO.FileMode.Append, IO.FileAccess.Write)
            sw = New IO.StreamWriter(fs, System.Text.Encoding.GetEncoding(1252))
            sw.Write(texto)
            sw.Close()
            fs.Close()

            ' On a normal finish, the progress bar and cursor are restored only after the closing
            ' tags are in the file.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            ' Any exception ends the run. The message is logged, the UI is restored, and the page
            ' keeps the roots already appended but gets no closing tags.
            modTools.AddLog("modWeb.CrearIndices_Normativa: " & ex.Message)
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
        End Try
    End Sub

End Module
