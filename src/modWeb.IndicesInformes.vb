' Builds a static HTML report site on disk from the concept tree held in pmt: under
' pmt.rutaDirectorio a "Contenido informes" folder gets one folder per chapter (a child of concept
' 0), one subfolder per subchapter, and a single index page in each subchapter folder. Each page
' lists the subchapter's items, either grouped under grandchild concepts that have folders of
' their own or listed directly. For every item it reads rows from the Adjuntos table through
' pmt.cnn and copies the attachment files from pmt.rutaAdjuntos beside the page. Items with few
' attachments get one icon link per file, items with more get a folder of their own and a single
' link to it, and codes containing "@" become plain heading rows. Problems that do not stop the
' run are collected and shown at the end; any exception stops it.
Imports System.IO
Imports System.Data.OleDb


Partial Module modWeb

    ''' <summary>
    ''' Walks the tree depth first: chapters, then subchapters, then grandchildren when present,
    ''' then items. Each subchapter's page is built up in strHTML and written only after all of its
    ''' items are done. Folders are created and files copied as each node is reached, so the
    ''' relative links in the page match the layout made in the same pass. The status text box and
    ''' the DoEvents calls keep the form updated while the loops run.
    ''' </summary>
    Public Sub CrearIndices_Informes()
        Try

            Dim strHTML As String
            Dim cm As OleDbCommand
            Dim strCodigoCapitulo, strCodigoHijo, strCodigoSubcapitulo, strCodigoNieto As String
            Dim cHijo, cCapitulo, cSubcapitulo, cNieto As clsConcepto
            Dim dCapitulo, dSubcapitulo, dRaiz, dNieto As clsDescomposicion
            Dim dvAdjuntos As DataView
            Dim fs As FileStream
            ' idAdjunto holds an attachment row's id_referencia and chooses the folder the file is
            ' copied from.
            Dim idCapitulo, idHijo, idSubcapitulo, idAdjunto, idNieto As Long
            Dim m, l, i, j, k As Integer
            Dim nombre, imagen As String
            Dim numAdjuntos As Integer
            Dim infoHijo, infoSubcapitulo, infoNieto, rutaArchivo, rutaCapitulo, rutaAdjunto As String
            Dim rutaInformes, rutaNieto, rutaSubcapitulo, rutaHTML, sConsulta, failLog As String
            Dim sw As StreamWriter
            Dim textoCorto, strConcepto, strSubcapitulo, textoNieto, titulo As String
            Dim dAdjuntos As OleDbDataAdapter
            Dim ds As DataSet

            ' rutaNieto is only set inside the grandchild branch; this start value gives it a
            ' defined string before any grandchild is reached.
            rutaNieto = ""
            ' failLog collects problems that do not stop the run (items without attachments,
            ' unrecognised extensions). Each entry starts with a newline, and the whole log is
            ' appended to the final message box.
            failLog = ""

            ' The trailing backslash lets chapter folder names be appended below without a
            ' separator.
            rutaInformes = pmt.rutaDirectorio & "\Contenido informes\"
            ' Generation only runs into a folder it has just created. If the folder already
            ' exists, the method shows a notice and returns before changing anything, so every run
            ' starts from an empty tree and the old folder must be removed before regenerating.
            If Not ExisteCarpeta(rutaInformes) Then
                CrearCarpeta(rutaInformes)
            Else
                MessageBox.Show("Antes de realizar una nueva generación elimine la carpeta 'Contenido'" & _
                                " anterior", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The wait cursor and progress bar are switched back off both after a normal finish
            ' and in the Catch block.
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()
            'Recuperar concepto
            dRaiz = pmt.Concepto(0).Descomposicion()

            'Capitulos
            For i = 0 To dRaiz.numeroHijos() - 1

                'Recuperar concepto
                idCapitulo = dRaiz.data_view(i).Item("hijo")
                ' Each row of a decomposition's data_view carries the child concept id in its
                ' "hijo" column. The position i drives both this loop and the first number in the
                ' page file name.
                cCapitulo = pmt.Concepto(idCapitulo)
                strCodigoCapitulo = cCapitulo.GetDataCodigo()
                ' txtInfo shows the code of the node being processed; every level below overwrites
                ' it.
                frmMain.txtInfo.Text = strCodigoCapitulo

                ' The chapter's short text names its folder and also appears in the page title and
                ' in the top link of every subchapter page beneath it.
                textoCorto = cCapitulo.GetDataTextoCorto().Replace(":", " -")

                rutaCapitulo = rutaInformes & textoCorto
                CrearCarpeta(rutaCapitulo)

                'Subcapitulos
                dCapitulo = cCapitulo.Descomposicion()

                ' A chapter with no children gets an empty folder and no page; pages are only
                ' written per subchapter.
                For j = 0 To dCapitulo.numeroHijos() - 1

                    'Recuperar concepto
                    idSubcapitulo = dCapitulo.data_view(j).Item("hijo")
                    ' Subchapters are looked up the same way, from the "hijo" column of the
                    ' chapter's decomposition.
                    cSubcapitulo = pmt.Concepto(idSubcapitulo)
                    strCodigoSubcapitulo = cSubcapitulo.GetDataCodigo()
                    frmMain.txtInfo.Text = strCodigoSubcapitulo

                    ' Colons are not allowed in Windows path names, so they become " -" in every
                    ' short text used as a folder name (chapter, subchapter, grandchild and item).
                    strSubcapitulo = cSubcapitulo.GetDataTextoCorto().Replace(":", " -")
                    ' The info text goes into the page markup as it stands, next to the subchapter
                    ' name.
                    infoSubcapitulo = cSubcapitulo.GetDataString("info")
                    rutaSubcapitulo = rutaCapitulo & "\" & strSubcapitulo

                    CrearCarpeta(rutaSubcapitulo)

                    dSubcapitulo = cSubcapitulo.Descomposicion()

                    'Numero fichero
                    rutaHTML = rutaSubcapitulo & "\I" & i + 1 & j + 1 & ".html"

                    ' The page file name built just above uses 1-based positions. Because + binds
                    ' tighter than &, chapter index 2 and subchapter index 4 give I35.html. The
                    ' name can repeat across the tree (I111 comes from 1,11 or 11,1), but each
                    ' page lands in its own subchapter folder. The markup is written with [»],
                    ' ['], [=] and [ ] standing for tab, double quote, newline and &nbsp;. They
                    ' are all swapped in one pass before saving.
                    strHTML = ""
                    strHTML &= "<!DOCTYPE html>[=]"
                    strHTML &= "<html>[=]"
                    strHTML &= "<head>[=]"
                    ' The page declares iso-8859-1; the file is written in code page 1252, which
                    ' agrees with it for accented names.
                    strHTML &= "[»]<meta http-equiv=[']content-type['] content=[']text/html;charset=iso-8859-1[']>[=]"
                    ' The title joins the chapter text and the subchapter text with a dot.
                    strHTML &= "[»]<title>Informes - " & textoCorto & "." & strSubcapitulo & "</title>[=]"
                    strHTML &= "</head>[=]"
                    ' The page sits three levels below pmt.rutaDirectorio (Contenido informes,
                    ' chapter, subchapter), so ../../../img/ resolves to an img folder beside
                    ' Contenido informes. The icons further down use the same prefix.
                    strHTML &= "<body style=[']color:black;background-image:url(" & _
                               "'../../../img/bgPREOC.jpg');width:1024px;margin-left:" & _
                               "auto;margin-right:auto[']>[=]"
                    strHTML &= "<br>[=]"
                    strHTML &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
                    strHTML &= "[»]<tr><td style=[']width:25px;text-align:center[']></td>[=]"
                    strHTML &= "[»][»]<td style=[']text-align:left[']>[=]"
                    ' href ../ goes up from the subchapter folder to its chapter folder.
                    strHTML &= "[»][»][»]<a id=[']raiz['] href=[']../['][=]"
                    strHTML &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:" & _
                               "bold;text-decoration:none['][=]"
                    ' The handlers reach the link through its id used as a global name, so ids
                    ' such as raiz and cod0 must stay unique within one page.
                    strHTML &= "[»][»][»][»]onmouseover=[']raiz.style.color='yellow'['][=]"
                    strHTML &= "[»][»][»][»]onmouseout=[']raiz.style.color='white'[']>[=]"
                    strHTML &= "[»][»][»][»]" & textoCorto & "</a></td></tr></table>[=]<br>[=]"

                    strHTML &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:90%;background:#114477[']>[=]"
                    strHTML &= "[»]<tr><td style=[']width:25px;text-align:center[']></td>[=]"
                    strHTML &= "[»][»]<td style=[']text-align:left[']>[=]"
                    ' href ./ points back at the subchapter folder that holds this page.
                    strHTML &= "[»][»][»]<a id=[']cod0['] href=[']./['][=]"
                    strHTML &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:" & _
                               "white;font-weight:bold;text-decoration:none['][=]"
                    strHTML &= "[»][»][»][»]onmouseover=[']cod0.style.color='yellow'['][=]"
                    strHTML &= "[»][»][»][»]onmouseout=[']cod0.style.color='white'[']>[=]"
                    strHTML &= "[»][»][»][»]" & strSubcapitulo & "</a>[=]"
                    strHTML &= "[»][»][»]&nbsp;&nbsp;<span style=[']font-family:arial;font-size:13px;" & _
                               "font-weight:bold;color:white;text-decoration:none[']>[=]"
                    strHTML &= "[»][»][»][»]" & infoSubcapitulo & "</span>"
                    strHTML &= "</td></tr></table>[=]<br>[=]"

                    dSubcapitulo = cSubcapitulo.Descomposicion()
                    'Comprobar para conceptos con hijos
                    If cSubcapitulo.contieneSubcapitulos() Then

                        ' One pass per grandchild; each adds a header table and an item table to
                        ' the same page.
                        For k = 0 To dSubcapitulo.numeroHijos() - 1

                            idNieto = dSubcapitulo.data_view(k).Item("hijo")
                            cNieto = pmt.Concepto(idNieto)

                            strCodigoNieto = cNieto.GetDataCodigo()
                            frmMain.txtInfo.Text = strCodigoNieto

                            textoNieto = cNieto.GetDataTextoCorto().Replace(":", " -")
                            infoNieto = cNieto.GetDataString("info")
                            ' Item attachments in this branch are copied into this folder, or into
                            ' a subfolder of it named after the item.
                            rutaNieto = rutaSubcapitulo & "\" & textoNieto
                            CrearCarpeta(rutaNieto)

                            ' Grandchild header: a green bar holding the grandchild's name as a
                            ' link, followed by its info text.
                            strHTML &= "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                            strHTML &= "[»]<tr style=[']height:22px[']>[=]"
                            strHTML &= "[»][»]<td style=[']width:25px;background:green[']></td>[=]"
                            strHTML &= "[»][»]<td style=[']background:green;font-family:arial;text-indent:10;" & _
                                       "font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                            ' The id is cod plus the grandchild's concept id, so each grandchild
                            ' on the page gets its own id. The href is relative to the page and
                            ' opens the grandchild folder just created.
                            strHTML &= "[»][»][»]<a id=[']cod" & idNieto & "['] href=[']" & _
                                       textoNieto & "/['][=]"
                            strHTML &= "[»][»][»][»]onmouseover=[']cod" & idNieto & ".style.color='yellow'['][=]"
                            strHTML &= "[»][»][»][»]onmouseout=[']cod" & idNieto & ".style.color='white'['][=]"
                            strHTML &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:" & _
                                       "white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            strHTML &= "[»][»][»][»]" & textoNieto & "</a>[=]"
                            strHTML &= "[»][»][»][»]&nbsp;&nbsp;" & infoNieto & "[=]"
                            strHTML &= "</td></tr></table>[=]"

                            ' Opens the table for this grandchild's item rows; it is closed after
                            ' the item loop.
                            strHTML &= "<table style=[']margin-left:auto;margin-right:auto;" & _
                                       "width:95%[']>[=]"

                            dNieto = cNieto.Descomposicion()
                            ' Each item is one concept below the grandchild; its row layout
                            ' depends on how many attachments it has.
                            For l = 0 To dNieto.numeroHijos() - 1

                                idHijo = dNieto.data_view(l).Item("hijo")
                                cHijo = pmt.Concepto(idHijo)

                                strCodigoHijo = cHijo.GetDataCodigo()

                                frmMain.txtInfo.Text = strCodigoHijo

                                strConcepto = cHijo.GetDataTextoCorto().Replace(":", " -")
                                infoHijo = cHijo.GetDataString("info")

                                rutaAdjunto = pmt.rutaAdjuntos & "\" & idHijo

                                ' Codes containing "@" skip the attachment query and carry on with
                                ' a count of zero. They are neither copied nor logged, and are
                                ' drawn as heading rows further down.
                                If Not strCodigoHijo.Contains("@") Then
                                    ' The concept id, a Long, is joined into the SQL text. Rows
                                    ' come back ordered by posicion, which sets both the copy
                                    ' order and the left-to-right order of the icons.
                                    sConsulta = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & _
                                                idHijo & " ORDER BY [posicion];"

                                    cm = New OleDbCommand(sConsulta, pmt.cnn)
                                    dAdjuntos = New OleDbDataAdapter(cm)
                                    ds = New DataSet()
                                    dAdjuntos.Fill(ds, "Adjuntos")

                                    dvAdjuntos = New DataView(ds.Tables("Adjuntos"))

                                    numAdjuntos = dvAdjuntos.Count

                                    ' An ordinary item with no attachments is listed in failLog;
                                    ' beyond the leading cell, this branch adds nothing for it.
                                    If numAdjuntos = 0 Then
                                        failLog &= vbNewLine & "El concepto " & strCodigoHijo & _
                                                    " no tiene archivos adjuntos"
                                    End If
                                Else
                                    numAdjuntos = 0
                                    dvAdjuntos = Nothing
                                End If

                                ' Every item row here starts with one empty 25px cell, and each
                                ' filled layout below brings the row to five cells.
                                strHTML &= "[»]<tr>[=]"
                                strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"

                                ' With three or more attachments, the files go into a folder named
                                ' after the item and the row holds one link to it; with one or
                                ' two, each file gets its own icon. For example, 3 attachments
                                ' take this branch and 2 do not.
                                If numAdjuntos > 2 Then

                                    CrearCarpeta(rutaNieto & "\" & strConcepto)
                                    For m = 0 To dvAdjuntos.Count - 1

                                        nombre = dvAdjuntos.Item(m).Item("nombre_archivo")
                                        idAdjunto = dvAdjuntos.Item(m).Item("id_referencia")
                                        titulo = dvAdjuntos(m).Item("titulo")
                                        ' Attachments whose titulo is "#" are left out of the copy
                                        ' here; the icon branch below has no such check.
                                        If titulo <> "#" Then

                                            ' The source folder under pmt.rutaAdjuntos is named by
                                            ' the row's id_referencia, not by idHijo.
                                            rutaArchivo = pmt.rutaAdjuntos & "\" & idAdjunto & "\" & nombre
                                            ' Copies keep their original names, because this
                                            ' folder holds only this item's files.
                                            CopiarArchivo(rutaArchivo, rutaNieto & "\" & strConcepto & "\" & nombre)
                                        End If

                                    Next

                                    ' These two empty cells take the place of up to two icon
                                    ' cells: 1 leading + 2 empty + bullet + text gives five cells.
                                    strHTML &= "[»][»]<td style=[']width:25px;" & _
                                               "text-align:center[']></td>[=]"
                                    strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    strHTML &= "[»][»]<td style=[']width:10px;font-family:symbol;" & _
                                               "font-size:13px[']>·</td>[=]"
                                    strHTML &= "[»][»]<td width=[']*[']>[=]"

                                    strHTML &= "[»][»][»]<a style=[']font-family:arial;font-size:" & _
                                               "12px;color:#003366;font-weight:bold;" & _
                                               "text-decoration:none['][=]"
                                    strHTML &= "[»][»][»][»]onmouseover=[']this.style.color='red'['][=]"
                                    strHTML &= "[»][»][»][»]onmouseout=[']this.style.color='#003366'['][=]"
                                    ' Relative to the page, this link opens the item folder
                                    ' created above inside the grandchild folder.
                                    strHTML &= "[»][»][»][»]href=[']" & textoNieto & "/" & strConcepto & "/[']>[=]"
                                    strHTML &= "[»][»][»]" & strConcepto & "</a>[=]"
                                    strHTML &= "[»][»][»]&nbsp;&nbsp;<span style=[']font-" & _
                                               "family:arial;font-size:12px;color:" & _
                                               "black[']>[=]"

                                    strHTML &= "[»][»][»]" & infoHijo & "</span></td></tr>[=]"

                                Else

                                    If numAdjuntos > 0 Then

                                        ' A single icon needs one padding cell to match the
                                        ' two-icon width: 1 leading + 1 pad + 1 icon + bullet +
                                        ' text = 5. With two attachments, the two icons fill those
                                        ' places instead.
                                        If numAdjuntos = 1 Then
                                            strHTML &= "[»][»]<td style=[']width:25px;text-align:center['" & _
                                                       "]></td>[=]"
                                        End If

                                        ' Each attachment adds one cell holding an icon link, so
                                        ' the icon order follows posicion.
                                        For m = 0 To dvAdjuntos.Count - 1

                                            nombre = dvAdjuntos.Item(m).Item("nombre_archivo")
                                            idAdjunto = dvAdjuntos.Item(m).Item("id_referencia")
                                            rutaArchivo = pmt.rutaAdjuntos & "\" & idAdjunto & "\" & nombre
                                            ' Prefixed with the item id, so that same-named
                                            ' attachments of two items stay apart.
                                            CopiarArchivo(rutaArchivo, rutaNieto & "\" & idHijo & "_" & nombre)

                                            strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']>[=]"

                                            ' Extensions are compared in lower case, so names
                                            ' ending in ".PDF" or ".Jpg" are recognised too. "blank" is a
                                            ' named window, so later pdf and jpg links reuse the
                                            ' same window.
                                            If nombre.ToLower().EndsWith(".pdf") Or nombre.ToLower().EndsWith(".jpg") Then
                                                strHTML &= "[»][»][»]<a target=[']blank['] "
                                            Else
                                                strHTML &= "[»][»][»]<a "
                                            End If

                                            ' The link path is the grandchild folder followed by
                                            ' the same id_name the copy just used.
                                            strHTML &= "href=[']" & textoNieto & "/" & idHijo & "_" & nombre & "[']>[=]"

                                            ' The icon is chosen from the lower-cased extension.
                                            ' .doc and .rtf share one icon, and .exe uses a file
                                            ' without the 16 suffix. Any other extension leaves
                                            ' imagen empty, so the img src ends at the img folder,
                                            ' and the name is logged.
                                            If nombre.ToLower().EndsWith(".doc") Or nombre.ToLower().EndsWith(".rtf") Then
                                                imagen = "DOCfile16.gif"

                                            ElseIf nombre.ToLower().EndsWith(".jpg") Then
                                                imagen = "JPGfile16.gif"

                                            ElseIf nombre.ToLower().EndsWith(".pdf") Then
                                                imagen = "PDFfile16.gif"

                                            ElseIf nombre.ToLower().EndsWith(".mdb") Then
                                                imagen = "MDBfile16.gif"

                                            ElseIf nombre.ToLower().EndsWith(".zip") Then
                                                imagen = "ZIPfile16.gif"

                                            ElseIf nombre.ToLower().EndsWith(".xls") Then
                                                imagen = "XLSfile16.gif"

                                            ElseIf nombre.ToLower().EndsWith(".ppt") Then
                                                imagen = "PPTfile16.gif"

                                            ElseIf nombre.ToLower().EndsWith(".exe") Then
                                                imagen = "EXEfile.gif"
                                            Else
                                                imagen = ""
                                                failLog &= vbNewLine & "Error: Extensión no reconocida (" & _
                                                            strCodigoHijo & ")" & nombre
                                            End If

                                            ' The file name becomes the alt text, and the whole
                                            ' icon is the link.
                                            strHTML &= "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & _
                                                       nombre & "['] src=[']../../../img/" & imagen & "[']/></a></td>[=]"

                                        Next

                                        ' The bullet and text cells are added once, after all the
                                        ' icons, and close the row.
                                        strHTML &= "[»][»]<td style=[']width:10px;font-family:symbol;" & _
                                                      "font-size:13px[']>·</td>[=]"
                                        strHTML &= "[»][»]<td width=[']*[']" & _
                                                   " style=[']font-family:arial;font-size:" & _
                                                   "12px;color:black;font-weight:bold[']>[=]"
                                        strHTML &= "[»][»][»]" & strConcepto & "[=]"
                                        strHTML &= "[»][»][»]&nbsp;&nbsp;<span style=[']font-weight:" & _
                                                   "normal[']>[=]"
                                        strHTML &= "[»][»][»]" & infoHijo & "</span></td></tr>[=]"

                                    Else
                                        ' Of the items with zero attachments, only "@" codes add
                                        ' anything here. A pad cell plus a cell spanning three
                                        ' give the same five-cell width, holding underlined text
                                        ' with no link.
                                        If strCodigoHijo.Contains("@") Then

                                            strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                            strHTML &= "[»][»]<td colspan=[']3['] style=[']font-family:" & _
                                                       "arial;font-size:11;text-decoration:underline;" & _
                                                       "color:black;[']>"
                                            strHTML &= "[»][»][»]" & strConcepto & "</td></tr>[=]"
                                        End If

                                    End If


                                End If

                                ' Lets the form repaint and show the updated txtInfo after each
                                ' item.
                                My.Application.DoEvents()

                            Next

                            ' Closes the item table opened before the item loop.
                            strHTML &= "</table>[=]<br>[=]"
                        Next


                    Else
                        ' Without grandchildren, all items share one table, and every filled row
                        ' in it is seven cells wide.
                        strHTML &= "<TABLE align=[']center['] width=[']95%[']>[=]"

                        For l = 0 To dSubcapitulo.numeroHijos() - 1

                            idHijo = dSubcapitulo.data_view(l).Item("hijo")
                            cHijo = pmt.Concepto(idHijo)

                            strCodigoHijo = cHijo.GetDataCodigo()
                            frmMain.txtInfo.Text = strCodigoHijo

                            strConcepto = cHijo.GetDataTextoCorto().Replace(":", " -")
                            infoHijo = cHijo.GetDataString("info")
                            rutaAdjunto = pmt.rutaAdjuntos & "\" & idHijo


                            ' Same rule as in the grandchild branch: "@" codes get no attachment
                            ' query and count as zero.
                            If Not strCodigoHijo.Contains("@") Then
                                sConsulta = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & _
                                            idHijo & " ORDER BY [posicion];"

                                cm = New OleDbCommand(sConsulta, pmt.cnn)
                                dAdjuntos = New OleDbDataAdapter(cm)
                                ds = New DataSet()
                                dAdjuntos.Fill(ds, "Adjuntos")

                                dvAdjuntos = New DataView(ds.Tables("Adjuntos"))

                                numAdjuntos = dvAdjuntos.Count

                                If numAdjuntos = 0 Then
                                    failLog &= vbNewLine & "El concepto " & strCodigoHijo & _
                                                " no tiene archivos adjuntos"
                                End If
                            Else
                                numAdjuntos = 0
                                dvAdjuntos = Nothing
                            End If

                            strHTML &= "[»]<tr>[=]"
                            strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                            ' Rows in this table start with two empty cells rather than one.
                            strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"


                            ' Here the folder layout starts at two attachments, not three. One
                            ' attachment gets an icon; two or more get a folder named after the
                            ' item, directly under the subchapter folder.
                            If numAdjuntos > 1 Then
                                CrearCarpeta(rutaSubcapitulo & "\" & strConcepto)
                                For m = 0 To dvAdjuntos.Count - 1

                                    nombre = dvAdjuntos.Item(m).Item("nombre_archivo")
                                    idAdjunto = dvAdjuntos.Item(m).Item("id_referencia")
                                    titulo = dvAdjuntos(m).Item("titulo")
                                    ' As in the other branch, rows whose titulo is "#" are not
                                    ' copied.
                                    If titulo <> "#" Then

                                        rutaArchivo = pmt.rutaAdjuntos & "\" & idAdjunto & "\" & nombre
                                        CopiarArchivo(rutaArchivo, rutaSubcapitulo & "\" & _
                                                      strConcepto & "\" & nombre)
                                    End If


                                Next

                                ' Three empty cells after the two leading ones, then bullet and
                                ' text: 2 + 3 + 1 + 1 = 7 cells.
                                strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"

                                strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                strHTML &= "[»][»]<td style=[']width:10px;font-family:symbol;font-" & _
                                           "size:13px[']>·</td>[=]"
                                strHTML &= "[»][»]<td width=[']*[']>[=]"

                                strHTML &= "[»][»][»]<a style=[']font-family:arial;font-size:" & _
                                           "12;color:#003366;font-weight:bold;" & _
                                           "text-decoration:none['][=]"
                                strHTML &= "[»][»][»][»]onmouseover=[']this.style.color='red'['][=]"
                                strHTML &= "[»][»][»][»]onmouseout=[']this.style.color='#003366'['][=]"
                                ' The folder link is relative to the page, which sits in the same
                                ' subchapter folder.
                                strHTML &= "[»][»][»][»]href=[']" & _
                                           strConcepto & "/[']>[=]"
                                strHTML &= "[»][»][»]" & strConcepto & "</a>[=]"
                                strHTML &= "[»][»][»]&nbsp;&nbsp;<span style=[']font-" & _
                                           "family:arial;font-size:12;color:black[']>" & _
                                           "[=]"

                                strHTML &= "[»][»][»]" & infoHijo & "</span></td></tr>[=]"

                            Else


                                If numAdjuntos > 0 Then

                                    ' Two extra empty cells keep the single-icon row at seven cells.
                                    strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"

                                    ' Only a single attachment reaches this loop, so it runs once
                                    ' and closes the row itself with the bullet and text cells.
                                    For m = 0 To dvAdjuntos.Count - 1

                                        nombre = dvAdjuntos.Item(m).Item("nombre_archivo")
                                        idAdjunto = dvAdjuntos.Item(m).Item("id_referencia")
                                        rutaArchivo = pmt.rutaAdjuntos & "\" & idAdjunto & "\" & nombre
                                        ' Files go straight into the subchapter folder, prefixed
                                        ' with the item id so that attachments with the same name
                                        ' from different items of one subchapter stay apart.
                                        CopiarArchivo(rutaArchivo, rutaSubcapitulo & "\" & idHijo & "_" & nombre)

                                        strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']>[=]"

                                        If nombre.ToLower().EndsWith(".pdf") Or nombre.ToLower().EndsWith(".jpg") Then
                                            strHTML &= "[»][»][»]<a target=[']blank['] "
                                        Else
                                            strHTML &= "[»][»][»]<a "
                                        End If
                                        ' No folder part is needed, because the file was copied
                                        ' next to the page.
                                        strHTML &= "href=[']" & idHijo & "_" & nombre & "[']>[=]"

                                        ' Same icon mapping and logging as in the grandchild
                                        ' branch; the two lists are kept in step by hand.
                                        If nombre.ToLower().EndsWith(".doc") Or nombre.ToLower().EndsWith(".rtf") Then
                                            imagen = "DOCfile16.gif"

                                        ElseIf nombre.ToLower().EndsWith(".jpg") Then
                                            imagen = "JPGfile16.gif"

                                        ElseIf nombre.ToLower().EndsWith(".pdf") Then
                                            imagen = "PDFfile16.gif"

                                        ElseIf nombre.ToLower().EndsWith(".mdb") Then
                                            imagen = "MDBfile16.gif"

                                        ElseIf nombre.ToLower().EndsWith(".zip") Then
                                            imagen = "ZIPfile16.gif"

                                        ElseIf nombre.ToLower().EndsWith(".xls") Then
                                            imagen = "XLSfile16.gif"

                                        ElseIf nombre.ToLower().EndsWith(".ppt") Then
                                            imagen = "PPTfile16.gif"

                                        ElseIf nombre.ToLower().EndsWith(".exe") Then
                                            imagen = "EXEfile.gif"
                                        Else
                                            imagen = ""
                                            failLog &= vbNewLine & "Error: Extensión no reconocida (" & _
                                                        strCodigoHijo & ")" & nombre
                                        End If

                                        strHTML &= "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & _
                                                   nombre & "['] src=[']../../../img/" & imagen & "[']/></a></td>[=]"

                                        strHTML &= "[»][»]<td style=[']width:10px;font-family:symbol;" & _
                                                   "font-size:13px[']>·</td>[=]"
                                        strHTML &= "[»][»]<td width=[']*['] style=[']font-family:arial;font-" & _
                                                   "size:12px;color:black;font-weight:bold[']>[=]"
                                        strHTML &= "[»][»][»]" & strConcepto & "[=]"
                                        strHTML &= "[»][»][»]&nbsp;&nbsp;<span style=[']font-weight:normal[']>[=]"
                                        strHTML &= "[»][»][»]" & infoHijo & "</span></td></tr>[=]"

                                    Next

                                Else
                                    ' Heading row for "@" codes: two leading cells, one pad cell
                                    ' and a cell spanning four make up the table's seven cells.
                                    If strCodigoHijo.Contains("@") Then
                                        strHTML &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                        strHTML &= "[»][»]<td colspan=[']4['] style=[']font-family:arial;" & _
                                                   "font-size:11;text-decoration:underline;" & _
                                                   "color:black;[']>"
                                        strHTML &= "[»][»][»]" & strConcepto & "</td></tr>[=]"
                                    End If

                                End If


                            End If

                            ' Keeps the form responsive between items.
                            My.Application.DoEvents()

                        Next
                        strHTML &= "</TABLE>[=]"
                    End If

                    ' Every page ends with a back link that uses the browser history, followed by
                    ' a black bar matching the one at the top.
                    strHTML &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"
                    strHTML &= "[»]<tr><td style=[']text-align:right[']>[=]"
                    strHTML &= "[»][»]<a style=[']text-align:right;font-family:arial;font-size:13px;" & _
                               "color:red;font-weight:bold;text-decoration:none['][=]"
                    strHTML &= "[»][»][»]onmouseover=[']atras.style.color='#5577AA'['][=]"
                    strHTML &= "[»][»][»]onmouseout=[']atras.style.color='red'['][=]"
                    strHTML &= "[»][»][»]id=[']atras['] href=[']JavaScript:history.go(-1)[']>Atrás" & _
                               "</a>[=]"
                    strHTML &= "[»][»]</td></tr></table>[=]"

                    strHTML &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;" & _
                               "background:black[']>[=]"
                    strHTML &= "[»]<tr><td>&nbsp;</td></tr></table>[=]"
                    strHTML &= "</body></html>[=]"

                    ' The swap runs over the finished page, so these bracket tokens are also
                    ' converted wherever they occur in a concept's text or info.
                    strHTML = strHTML.Replace("[»]", vbTab) _
                                     .Replace("[']", """") _
                                     .Replace("[=]", vbNewLine) _
                                     .Replace("[ ]", "&nbsp;")

                    ' FileMode.Create creates the file or empties an existing one. The file is
                    ' then reopened with FileMode.Open, so writing starts on an empty file.
                    fs = New FileStream(rutaHTML, FileMode.Create, FileAccess.Write)

                    'Clear old data
                    fs.Close()
                    fs = New FileStream(rutaHTML, FileMode.Open, FileAccess.Write)

                    ' The file is written in code page 1252 to match the charset
                    ' declared in the page head.
                    sw = New StreamWriter(fs, System.Text.Encoding.GetEncoding(1252))
                    ' The whole page is written in one call; closing the writer flushes it before
                    ' the stream is closed.
                    sw.Write(strHTML)
                    sw.Close()
                    fs.Close()

                    ' Yields once more after each page is saved.
                    My.Application.DoEvents()

                Next

            Next

            ' Reached only after every page has been written.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

            ' With an empty log, the message is just the completion text; otherwise each logged
            ' problem follows on its own line.
            MessageBox.Show("Generación finalizada " & failLog, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' Any exception ends the whole generation; its message is recorded through AddLog and
            ' shown. The folders, copied files and pages written so far stay on disk.
            AddLog("modWeb.CrearIndices_Informes: " & ex.Message)
            ' Same cleanup as after a normal finish, so the form is usable again after a failure.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Error en la generación: " & ex.Message, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Module
