' Builds a static HTML site that documents a project. It walks the concept tree down from
' pmt.Concepto(0) and creates one folder per concept code under a new "Contenido documentación de
' proyecto" folder. It writes one page for each second-level concept, listing its subchapters,
' partidas and units. Each unit's attachments are read from the Adjuntos table through pmt.cnn,
' copied beside the page and linked with an icon chosen by file extension. Pages are assembled
' with placeholder tokens that are expanded just before each file is written, and problems found
' along the way are collected into one warning text shown at the end.
Imports System.Text
Imports BrateTo.modVarTypes
Imports System.IO
Partial Module modWeb
    ''' <summary>
    ''' Crear la documentacion de un proyecto
    ''' </summary>
    Public Sub CrearIndices_Proyecto()
        ' Any exception ends the whole run. It is logged and shown, and the cursor and progress
        ' bar are reset, but the warning summary is skipped. The partly built folder also
        ' stays, so the next run refuses to start until that folder is deleted.
        Try


            ' Holds the whole page for one second-level concept. It is reset when each page starts
            ' and written to disk once, at the end of that concept's pass.
            Dim sContenido As String
            Dim fs As FileStream
            Dim sw As StreamWriter

            ' The counters i, j and k step through chapters, items and subchapters, and m steps
            ' through partidas. l steps through units at whatever depth they are listed. f counts
            ' spacer cells and n counts attachment rows.
            Dim i, j, k, l, m As Integer
            ' The digit in s1–s5, c1–c5, d1–d5 and h1–h5 is the tree depth: code, concept,
            ' decomposition and pmt.Concepto index. Units are always read into the depth-5
            ' variables, even when they sit at depth 3 or 4.
            Dim s1, s2, s3, s4, s5 As String
            Dim c1, c2, c3, c4, c5 As clsConcepto
            Dim d1, d2, d3, d4, d5 As clsDescomposicion
            Dim h1, h2, h3, h4, h5 As Long

            'Tablas de la base de datos Adjuntos
            Dim cmd As OleDb.OleDbCommand
            Dim dad As OleDb.OleDbDataAdapter
            Dim dst As DataSet
            Dim dv As DataView
            Dim f, n As Integer
            Dim titulo, tituloCapitulo, tituloSubcapitulo, tituloPartida, tituloUd, tituloAdjunto As String
            Dim nombre, extension, info As String
            Dim ref As Long
            Dim source As String
            ' rutaConcepto is the chapter folder and rutaContenidoSub is the item folder where the
            ' page lives. rutaContenidoSub2 is the folder that receives unit attachments, which is
            ' the subchapter or partida folder. rutaContenidoSub3 keeps the subchapter folder
            ' while partidas are listed.
            Dim rutaConcepto As String
            Dim rutaContenidoSub, rutaContenidoSub2, rutaContenidoSub3 As String
            Dim rutaAdjuntosPartida As String
            Dim ficheroHtml As String
            Dim sqlAdjuntos As String
            ' Number of attachment rows for the current unit. It is forced to 0 for title rows. A
            ' value of 0 to 3 draws icons on the row; 4 or more sends the files to a subfolder
            ' instead.
            Dim IND As Integer
            ' Each warning is appended with a leading CRLF, so every warning gets its own line in
            ' the final message. It stays empty when nothing is reported.
            Dim nwarning As String = ""


            'Generamos el Índice del Contenido
            '*********************************
            Dim rutaContenidoBase = pmt.rutaDirectorio & "\Contenido documentación de proyecto\"
            ' Output is never merged into an earlier run. An existing folder stops the method
            ' before anything is created.
            Dim Existe = ExisteCarpeta(rutaContenidoBase)
            If Existe = True Then
                MessageBox.Show("Antes de realizar una nueva generación elimine la carpeta 'Contenido' anterior", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                CrearCarpeta(rutaContenidoBase)
            End If
            ' The cursor and progress bar change only after the folder check, so the early exit
            ' leaves the UI as it was.
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()

            ' Concept 0 is the root, and its children are the chapters. Each child row's "hijo"
            ' value is an index back into pmt.Concepto.
            d1 = pmt.Concepto(0).Descomposicion
            For i = 0 To d1.numeroHijos - 1
                h1 = d1.data_view(i).Item("hijo")
                c1 = pmt.Concepto(h1)
                s1 = c1.GetDataCodigo
                ' Shows the dotted path of the concept being processed, for example "01" here and
                ' "01.02.03" deeper down. The DoEvents calls let it repaint during the run.
                frmMain.txtInfo.Text = s1
                tituloCapitulo = c1.GetDataTextoCorto()

                ' Each chapter gets a folder named after its code, directly under the base folder.
                rutaConcepto = rutaContenidoBase & s1
                'Creamos la carpeta
                CrearCarpeta(rutaConcepto)

                d2 = c1.Descomposicion
                For j = 0 To d2.numeroHijos - 1
                    h2 = d2.data_view(j).Item("hijo")
                    c2 = pmt.Concepto(h2)
                    s2 = c2.GetDataCodigo
                    frmMain.txtInfo.Text = s1 & "." & s2
                    titulo = c2.GetDataTextoCorto()
                    ' The info text is wrapped in parentheses for display. For example "abc"
                    ' becomes "(abc)" and "(abc)" stays as it is. Only the first character is
                    ' checked, so "(abc" is also left alone. An empty value stays empty, and the
                    ' title then just gets a trailing space.
                    info = c2.GetDataString("info")
                    'Comprobamos si el capitulo tiene información
                    If info <> "" Then
                        'Comprobamos si hay que poner un parentesis al principio y al final
                        If Not info.StartsWith("(") Then info = "(" & info & ")"
                    End If

                    ' The page for this item is written inside this folder as s2.html. Every
                    ' relative link on the page is resolved from here.
                    rutaContenidoSub = rutaConcepto & "\" & s2
                    'Creamos la carpeta
                    CrearCarpeta(rutaContenidoSub)

                    d3 = c2.Descomposicion

                    'Fichero html de documentación
                    '-----------------------------
                    ficheroHtml = rutaContenidoSub & "\" & s2 & ".html"
                    sContenido = ""

                    ' Placeholder tokens: [»] becomes a tab, ['] a double quote and [=] a line
                    ' break, all expanded just before the file is written. Plain single quotes
                    ' inside attributes stay literal and form the JavaScript strings.
                    sContenido &= "<!DOCTYPE html>[=]"
                    sContenido &= "<html>[=]"
                    sContenido &= "<head>[=]"
                    sContenido &= "[»]<meta http-equiv=[']content-type['] content=[']text/html;charset=iso-8859-1[']>[=]"
                    sContenido &= "[»]<title>Documentación de un Proyecto - " & s2 & " " & titulo & "</title>[=]"
                    sContenido &= "</head>[=]"
                    ' The page sits in base\s1\s2, so ../../../ climbs to pmt.rutaDirectorio. The
                    ' background and the icons are therefore expected in an img folder beside the
                    ' content folder.
                    sContenido &= "<body style=[']color:black;background-image:url('../../../img/bgPREOC.jpg');width:1024px;margin-left:auto;margin-right:auto[']>[=]"

                    'Tabla del título
                    '----------------
                    sContenido &= "<br>[=]"
                    ' A black bar with the chapter code and title. Both links point to '../', the
                    ' chapter folder one level above the page.
                    sContenido &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
                    sContenido &= "[»]<tr><td style=[']width:75px;text-align:center[']>[=]"

                    sContenido &= "[»][»][»]<a id=[']cod_a['] href=[']../['][=]"
                    sContenido &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                    ' Hovering either cell of a pair recolours both cod_a and cod_b, so the code
                    ' and title behave as one link. Element ids are reached as global names from
                    ' the inline script.
                    sContenido &= "[»][»][»][»]onmouseover=[']cod_a.style.color='yellow';cod_b.style.color='yellow'['][=]"
                    sContenido &= "[»][»][»][»]onmouseout=[']cod_a.style.color='white';cod_b.style.color='white'[']>[=]"
                    sContenido &= "[»][»][»][»]" & s1 & "</a></td>[=]"

                    sContenido &= "[»][»]<td style=[']text-align:left[']>[=]"
                    sContenido &= "[»][»][»]<a id=[']cod_b['] href=[']../['][=]"
                    sContenido &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                    sContenido &= "[»][»][»][»]onmouseover=[']cod_a.style.color='yellow';cod_b.style.color='yellow'['][=]"
                    sContenido &= "[»][»][»][»]onmouseout=[']cod_a.style.color='white';cod_b.style.color='white'[']>[=]"
                    sContenido &= "[»][»][»][»]" & tituloCapitulo & "</a></td></tr></table>[=]<br>[=]"

                    'Tabla del item
                    '--------------
                    sContenido &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:90%;background:#114477[']>[=]"
                    sContenido &= "[»]<tr><td style=[']width:75px;text-align:center[']>[=]"

                    sContenido &= "[»][»][»]<a id=[']cod0_a['] href=[']./['][=]"
                    sContenido &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                    sContenido &= "[»][»][»][»]onmouseover=[']cod0_a.style.color='yellow';cod0_b.style.color='yellow'['][=]"
                    sContenido &= "[»][»][»][»]onmouseout=[']cod0_a.style.color='white';cod0_b.style.color='white'[']>[=]"
                    sContenido &= "[»][»][»][»]" & s2 & "</a></td>[=]"

                    sContenido &= "[»][»]<td style=[']text-align:left[']>[=]"
                    sContenido &= "[»][»][»]<a id=[']cod0_b['] href=[']./['][=]"
                    sContenido &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
                    sContenido &= "[»][»][»][»]onmouseover=[']cod0_a.style.color='yellow';cod0_b.style.color='yellow'['][=]"
                    sContenido &= "[»][»][»][»]onmouseout=[']cod0_a.style.color='white';cod0_b.style.color='white'[']>[=]"
                    sContenido &= "[»][»][»][»]" & titulo & " " & info & "</a></td></tr></table>[=]<br>[=]"

                    'Comprobamos si el item esta descompuesto en subcapítulos
                    '--------------------------------------------------------
                    If c2.contieneSubcapitulos() Then

                        For k = 0 To d3.numeroHijos - 1
                            h3 = d3.data_view(k).Item("hijo")
                            c3 = pmt.Concepto(h3)
                            s3 = c3.GetDataCodigo

                            frmMain.txtInfo.Text = s1 & "." & s2 & "." & s3

                            tituloSubcapitulo = c3.GetDataTextoCorto()
                            info = c3.GetDataString("info")
                            'Comprobamos si el capitulo tiene información
                            If info <> "" Then
                                'Comprobamos si hay que poner un parentesis al principio y al final
                                If Not info.StartsWith("(") Then info = "(" & info & ")"
                            End If

                            ' The subchapter folder. In the layout with units directly under the
                            ' subchapter, it is also where their attachments are copied.
                            rutaContenidoSub2 = rutaContenidoSub & "\" & s3
                            CrearCarpeta(rutaContenidoSub2)

                            'Tabla del subcapítulo
                            '---------------------
                            sContenido &= "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                            sContenido &= "[»]<tr style=[']height:22px[']>[=]"
                            sContenido &= "[»][»]<td style=[']width:75px;background:green;text-align:center;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                            ' The link s3/ is relative to the page, so it points at the subchapter
                            ' folder created above.
                            sContenido &= "[»][»][»]<a id=[']cod" & h3 & "_a['] href=[']" & s3 & "/['][=]"
                            sContenido &= "[»][»][»][»]onmouseover=[']cod" & h3 & "_a.style.color='yellow';cod" & h3 & "_b.style.color='yellow'['][=]"
                            sContenido &= "[»][»][»][»]onmouseout=[']cod" & h3 & "_a.style.color='white';cod" & h3 & "_b.style.color='white'['][=]"
                            sContenido &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            sContenido &= "[»][»][»][»]" & s3 & "</A></TD>[=]"
                            sContenido &= "[»][»]<td style=[']background:green;text-align:left;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                            sContenido &= "[»][»][»]<a id=[']cod" & h3 & "_b['] href=[']" & s3 & "/['][=]"
                            sContenido &= "[»][»][»][»]onmouseover=[']cod" & h3 & "_a.style.color='yellow';cod" & h3 & "_b.style.color='yellow'['][=]"
                            sContenido &= "[»][»][»][»]onmouseout=[']cod" & h3 & "_a.style.color='white';cod" & h3 & "_b.style.color='white'['][=]"
                            sContenido &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                            sContenido &= "[»][»][»][»]" & tituloSubcapitulo & " " & info & "</a></td></tr></table>[=]"

                            'Comprobamos si el subcapítulo esta descompuesto en partidas
                            ' Comprobamos si el subcapítulo está divido
                            '------------------------------------------
                            d4 = c3.Descomposicion

                            If c3.contieneSubcapitulos() Then

                                ' The same path as the subchapter folder. It is kept apart because
                                ' rutaContenidoSub2 is overwritten for each partida below.
                                rutaContenidoSub3 = rutaContenidoSub & "\" & s3

                                For m = 0 To d4.numeroHijos - 1
                                    h4 = d4.data_view(m).Item("hijo")
                                    c4 = pmt.Concepto(h4)
                                    s4 = c4.GetDataCodigo

                                    tituloPartida = c4.GetDataTextoCorto()
                                    info = c4.GetDataString("info")
                                    'Comprobamos si la partida tiene información
                                    If info <> "" Then
                                        'Comprobamos si hay que poner un parentesis al principio y al final
                                        If Not info.StartsWith("(") Then info = "(" & info & ")"
                                    End If

                                    frmMain.txtInfo.Text = s1 & "." & s2 & "." & s3 & "." & s4

                                    ' The partida folder s2\s3\s4, which becomes the copy target
                                    ' for this partida's unit attachments.
                                    rutaContenidoSub2 = rutaContenidoSub3 & "\" & s4
                                    'Creamos la carpeta
                                    CrearCarpeta(rutaContenidoSub2)

                                    ' Closes the previous partida's unit subtable before the next
                                    ' gray header. With two partidas the order is: header,
                                    ' subtable, units, close, header, subtable, units. The last
                                    ' subtable is closed after the loop.
                                    If m > 0 Then sContenido &= "</table>[=]"
                                    'Tabla de la partida
                                    '-------------------
                                    sContenido &= "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                                    sContenido &= "[»]<tr>[=]"
                                    ' An empty narrow gray cell that indents the partida title.
                                    sContenido &= "[»][»]<td style=[']width:25px;background:gray['][=]"
                                    sContenido &= "[»][»][»]style=[']text-align:center;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"

                                    sContenido &= "[»][»]</td>[=]"
                                    sContenido &= "[»][»]<td style=[']background:gray;text-align:left;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                                    ' Links to the partida folder s3/s4 relative to the page. This
                                    ' row has a single id, so hovering recolours only itself.
                                    sContenido &= "[»][»][»]<a id=[']cod" & h4 & "['] href=[']" & s3 & "/" & s4 & "['][=]"
                                    sContenido &= "[»][»][»][»]onmouseover=[']cod" & h4 & ".style.color='yellow'['][=]"
                                    sContenido &= "[»][»][»][»]onmouseout=[']cod" & h4 & ".style.color='white'['][=]"
                                    sContenido &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                                    sContenido &= "[»][»][»][»]" & s4 & "&nbsp;&nbsp;&nbsp" & tituloPartida & " " & info & "</a></td></tr></table>[=]"

                                    'Subtabla de partidas
                                    '--------------------
                                    d5 = c4.Descomposicion
                                    ' Opened for this partida's units and left open. It is closed
                                    ' either by the next partida or after the loop.
                                    sContenido &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"

                                    ' Units that belong to this partida. Their rows go into the
                                    ' open subtable.
                                    For l = 0 To d5.numeroHijos - 1
                                        h5 = d5.data_view(l).Item("hijo")
                                        c5 = pmt.Concepto(h5)
                                        s5 = c5.GetDataCodigo

                                        frmMain.txtInfo.Text = s1 & "." & s2 & "." & s3 & "." & s4 & "." & s5

                                        tituloUd = c5.GetDataTextoCorto()
                                        info = c5.GetDataString("info")
                                        'Comprobamos si la unidad tiene información
                                        If info <> "" Then
                                            'Comprobamos si hay que poner un parentesis al principio y al final
                                            If Not info.StartsWith("(") Then info = "(" & info & ")"
                                        End If

                                        rutaAdjuntosPartida = pmt.rutaAdjuntos & "\" & h5

                                        ' Si (s5) NO es un título (notituloud)
                                        If Not s5.Contains("@") Then
                                            'Creamos la rutas para la unidad
                                            sqlAdjuntos = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & h5 & " AND ([titulo]<>'#') ORDER BY [posicion];"

                                            cmd = New OleDb.OleDbCommand(sqlAdjuntos, pmt.cnn)
                                            dad = New OleDb.OleDbDataAdapter(cmd)
                                            dst = New DataSet()
                                            dad.Fill(dst, "Adjuntos")
                                            dv = New DataView(dst.Tables("Adjuntos"))
                                            IND = dv.Count
                                            ' A unit with no attachments still gets a row, with
                                            ' three empty slots, and also adds a warning line.
                                            If IND = 0 Then nwarning = nwarning & vbCrLf & "El concepto " & s5 & " no tiene archivos adjuntos"
                                        Else
                                            'Es titulo. No hay que hacer nada
                                            IND = 0
                                            dv = Nothing
                                        End If

                                        'Tabla de la Unidad de obra con adjuntos (si los hay)
                                        '----------------------------------------------------
                                        sContenido &= "[»]<tr>[=]"
                                        'Vemos si la unidad tiene adjuntos
                                        If IND < 4 Then
                                            ' With a negative step this runs from 2 down to IND,
                                            ' so it pads the row to three slots. IND = 0 gives 3
                                            ' empty cells, 1 gives 2, 2 gives 1, and 3 gives none.
                                            For f = 2 To IND Step -1
                                                sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                            Next
                                            If IND > 0 Then
                                                ' Each attachment is copied from its id_referencia
                                                ' folder under pmt.rutaAdjuntos and then gets one
                                                ' icon cell.
                                                For n = 0 To dv.Count - 1
                                                    'CopiarAdjuntos de cada concepto
                                                    nombre = dv(n).Item("nombre_archivo")
                                                    ref = dv(n).Item("id_referencia")
                                                    source = pmt.rutaAdjuntos & "\" & ref & "\" & nombre

                                                    ' Warns about a file that starts with "T" but not
                                                    ' with the unit code. For example, s5 = "E01" with
                                                    ' "T02.pdf" warns, while "E01.pdf" or "plano.pdf" do
                                                    ' not.
                                                    If Not nombre.StartsWith(s5) And nombre.StartsWith("T") Then
                                                        nwarning = nwarning & vbCrLf & "AVISO: posible error en (" & s5 & ")" & nombre
                                                    End If

                                                    ' Copied into the partida folder and linked below as
                                                    ' s3/s4/nombre, which resolves from the page to that
                                                    ' same folder.
                                                    CopiarArchivo(source, rutaContenidoSub2 & "\" & nombre)

                                                    'Vemos el tipo de adjunto para ver la imagen que hay que poner
                                                    sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']>[=]"

                                                    'Buscamos si es .pdf
                                                    If nombre.ToLower().EndsWith(".pdf") Then
                                                        ' target="blank" names a window rather than using
                                                        ' _blank, so later PDF links open in that same named
                                                        ' window.
                                                        sContenido &= "[»][»][»]<A target=[']blank['] href=[']" & s3 & "/" & s4 & "/" & nombre & "[']>[=]"
                                                    Else
                                                        sContenido &= "[»][»][»]<A href=[']" & s3 & "/" & s4 & "/" & nombre & "[']>[=]"
                                                    End If

                                                    ' Extensions are compared in lower case. ".docx" still
                                                    ' falls through to the unrecognized branch, with a
                                                    ' warning and an empty icon name.
                                                    If nombre.ToLower().EndsWith(".doc") Or nombre.ToLower().EndsWith(".rtf") Then
                                                        extension = "DOCfile16.gif"
                                                    ElseIf nombre.ToLower().EndsWith(".pdf") Then
                                                        extension = "PDFfile16.gif"
                                                    ElseIf nombre.ToLower().EndsWith(".ppt") Then
                                                        extension = "PPTfile16.gif"
                                                    ElseIf nombre.ToLower().EndsWith(".pmt") Then
                                                        extension = "PMTfile32.gif"
                                                    ElseIf nombre.ToLower().EndsWith(".dwg") Then
                                                        extension = "DWGfile48.gif"
                                                    Else
                                                        nwarning = nwarning & vbCrLf & "Error: Extensión no reconocida (" & s5 & ")" & nombre
                                                        extension = ""
                                                    End If
                                                    ' The alt text is the file name. Every icon is shown
                                                    ' 16 px wide, including the 32 and 48 px images.
                                                    sContenido &= "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & nombre & "['] src=[']../../../img/" & extension & "[']/></a></td>[=]"

                                                Next
                                            End If
                                            ' The bullet cell uses the Symbol font. The code and
                                            ' title cells follow.
                                            sContenido &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:85px;font-family:arial;font-size:11px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                                            sContenido &= "[»][»][»]" & s5 & "</td>[=]"
                                            sContenido &= "[»][»]<td style=[']font-family:arial;font-size:13px;text-align:left[']>[=]"
                                            ' In this layout the unit title is shown without its
                                            ' info text, unlike the other two layouts.
                                            sContenido &= "[»][»][»]" & tituloUd & "</td></tr>[=]"

                                        Else
                                            'Caso de que IND > 3
                                            'Es preferible pinchar en el archivo adjunto. El comportamiento es mas fiable.

                                            For n = 0 To dv.Count - 1
                                                'CopiarAdjuntos de cada concepto
                                                nombre = dv(n).Item("nombre_archivo")
                                                ref = dv(n).Item("id_referencia")
                                                source = pmt.rutaAdjuntos & "\" & ref & "\" & nombre
                                                ' With four or more attachments, the files go into a
                                                ' subfolder named after the unit code inside the
                                                ' partida folder. The row then links to that folder
                                                ' instead of showing icons.
                                                CopiarArchivo(source, rutaContenidoSub2 & "\" & s5 & "\" & nombre)
                                            Next

                                            sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:85px[']>[=]"
                                            sContenido &= "[»][»][»]<a style=[']font-family:arial;font-size:11px;color:#003366;font-weight:bold;text-decoration:none['][=]"
                                            ' The unit code itself is the element id, and hovering
                                            ' turns the link red.
                                            sContenido &= "[»][»][»][»]onmouseover=[']" & s5 & ".style.color='red'['][=]"
                                            sContenido &= "[»][»][»][»]onmouseout=[']" & s5 & ".style.color='#003366'['][=]"
                                            ' s3/s4/s5/ resolves from the page to the unit
                                            ' subfolder that the copies above targeted.
                                            sContenido &= "[»][»][»][»]id=[']" & s5 & "['] href=[']" & s3 & "/" & s4 & "/" & s5 & "/[']>[=]"
                                            sContenido &= "[»][»][»]" & s5 & "</a></td>[=]"
                                            sContenido &= "[»][»]<td style=[']font-family:arial;font-size:13px;text-align:left[']>[=]"
                                            sContenido &= "[»][»][»]" & tituloUd & "</td></tr>[=]"

                                        End If

                                        ' Yields to the UI after every unit, so txtInfo repaints
                                        ' during a long run.
                                        My.Application.DoEvents()
                                    Next
                                Next

                            Else
                                'Subtabla de partidas
                                '--------------------
                                sContenido &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"

                                For l = 0 To d4.numeroHijos - 1
                                    ' These units are direct children of the subchapter and reuse
                                    ' the same variables as units under partidas.
                                    h5 = d4.data_view(l).Item("hijo")
                                    c5 = pmt.Concepto(h5)
                                    s5 = c5.GetDataCodigo

                                    frmMain.txtInfo.Text = s1 & "." & s2 & "." & s3 & "." & s5

                                    tituloUd = c5.GetDataTextoCorto()
                                    info = c5.GetDataString("info")
                                    'Comprobamos si la unidad tiene información
                                    If info <> "" Then
                                        'Comprobamos si hay que poner un parentesis al principio y al final
                                        If Not info.StartsWith("(") Then info = "(" & info & ")"
                                    End If

                                    rutaAdjuntosPartida = pmt.rutaAdjuntos & "\" & h5

                                    ' Same attachment query as above. Title rows skip it and keep
                                    ' IND at 0.
                                    If Not s5.Contains("@") Then
                                        'Creamos la rutas para la partida
                                        sqlAdjuntos = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & h5 & " AND ([titulo]<>'#') ORDER BY [posicion];"

                                        cmd = New OleDb.OleDbCommand(sqlAdjuntos, pmt.cnn)
                                        dad = New OleDb.OleDbDataAdapter(cmd)
                                        dst = New DataSet()
                                        dad.Fill(dst, "Adjuntos")
                                        dv = New DataView(dst.Tables("Adjuntos"))
                                        IND = dv.Count
                                        If IND = 0 Then nwarning = nwarning & vbCrLf & "El concepto " & s5 & " no tiene archivos adjuntos"
                                    Else
                                        IND = 0
                                        dv = Nothing
                                    End If

                                    'Tabla del item con los adjuntos del mismo en la misma linea (si los hay)
                                    '------------------------------------------------------------------------
                                    If s5.Contains("@") Then
                                        ' Title row: an empty colspan 4 plus a colspan 2 title
                                        ' gives six columns, matching unit rows. The title is
                                        ' underlined and has no code cell.
                                        sContenido &= "[»][»]<tr><td colspan=[']4[']></td><td colspan=[']2['] style=[']font-family:arial;font-size:12px;text-decoration:underline;color:black[']>"
                                        sContenido &= "[»][»][»]" & tituloUd & "</td></tr>[=]"
                                    Else
                                        sContenido &= "[»]<tr>[=]"
                                        'Vemos si la partida tiene adjuntos
                                        If IND < 4 Then
                                            ' Same padding as above: 3 − IND empty cells when IND
                                            ' is 0 to 2.
                                            For f = 2 To IND Step -1
                                                sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                            Next
                                            If IND > 0 Then
                                                For n = 0 To dv.Count - 1
                                                    'CopiarAdjuntos de cada concepto
                                                    nombre = dv(n).Item("nombre_archivo")
                                                    ref = dv(n).Item("id_referencia")
                                                    source = pmt.rutaAdjuntos & "\" & ref & "\" & nombre

                                                    If Not nombre.StartsWith(s5) And nombre.StartsWith("T") Then
                                                        nwarning = nwarning & vbCrLf & "AVISO: posible error en (" & s5 & ")" & nombre
                                                    End If

                                                    ' Copied into the subchapter folder and linked as
                                                    ' s3/nombre relative to the page.
                                                    CopiarArchivo(source, rutaContenidoSub2 & "\" & nombre)

                                                    'Vemos el tipo de adjunto para ver la imagen que hay que poner
                                                    sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']>[=]"

                                                    'Buscamos si es .pdf
                                                    If nombre.ToLower().EndsWith(".pdf") Then
                                                        ' The same named "blank" window is used for PDFs in
                                                        ' this layout.
                                                        sContenido &= "[»][»][»]<a target=[']blank['] href=[']" & s3 & "/" & nombre & "[']>[=]"
                                                    Else
                                                        sContenido &= "[»][»][»]<a href=[']" & s3 & "/" & nombre & "[']>[=]"
                                                    End If

                                                    If nombre.ToLower().EndsWith(".doc") Or nombre.ToLower().EndsWith(".rtf") Then
                                                        extension = "DOCfile16.gif"
                                                    ElseIf nombre.ToLower().EndsWith(".pdf") Then
                                                        extension = "PDFfile16.gif"
                                                    ElseIf nombre.ToLower().EndsWith(".ppt") Then
                                                        extension = "PPTfile16.gif"
                                                    ElseIf nombre.ToLower().EndsWith(".pmt") Then
                                                        extension = "PMTfile32.gif"
                                                    ElseIf nombre.ToLower().EndsWith(".dwg") Then
                                                        extension = "DWGfile48.gif"
                                                    Else
                                                        nwarning = nwarning & vbCrLf & "Error: Extensión no reconocida (" & s5 & ")" & nombre
                                                        extension = ""
                                                    End If
                                                    sContenido &= "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & nombre & "['] src=[']../../../img/" & extension & "[']/></a></td>[=]"

                                                Next
                                            End If
                                            sContenido &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:85px;font-family:arial;font-size:11px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                                            sContenido &= "[»][»][»]" & s5 & "</td>[=]"
                                            sContenido &= "[»][»]<td style=[']font-family:arial;font-size:13px;text-align:left[']>[=]"
                                            sContenido &= "[»][»][»]" & tituloUd & " " & info & "</td></tr>[=]"
                                        Else

                                            For n = 0 To dv.Count - 1
                                                'CopiarAdjuntos de cada concepto
                                                nombre = dv(n).Item("nombre_archivo")
                                                ref = dv(n).Item("id_referencia")
                                                source = pmt.rutaAdjuntos & "\" & ref & "\" & nombre
                                                ' Four or more files go into a subfolder s5 of the
                                                ' subchapter folder, linked below as s3/s5/.
                                                CopiarArchivo(source, rutaContenidoSub2 & "\" & s5 & "\" & nombre)
                                            Next

                                            sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                            sContenido &= "[»][»]<td style=[']width:85px[']>[=]"
                                            sContenido &= "[»][»][»]<a style=[']font-family:arial;font-size:11px;color:#003366;font-weight:bold;text-decoration:none['][=]"
                                            sContenido &= "[»][»][»][»]onmouseover=[']" & s5 & ".style.color='red'['][=]"
                                            sContenido &= "[»][»][»][»]onmouseout=[']" & s5 & ".style.color='#003366'['][=]"
                                            sContenido &= "[»][»][»][»]id=[']" & s5 & "['] href=[']" & s3 & "/" & s5 & "/[']>[=]"
                                            sContenido &= "[»][»][»]" & s5 & "</a></td>[=]"
                                            sContenido &= "[»][»]<td style=[']font-family:arial;font-size:13px;text-align:left[']>[=]"
                                            sContenido &= "[»][»][»]" & tituloUd & " " & info & "</td></tr>[=]"

                                        End If

                                        ' In this layout the yield happens only for non-title
                                        ' rows.
                                        My.Application.DoEvents()
                                    End If

                                Next
                            End If

                            ' The green subchapter row was closed when it was written. This tag
                            ' ends the unit subtable left open above, and a blank line then
                            ' separates subchapters.
                            sContenido &= "</table>[=]<br>[=]" 'Cierre de la Tabla del Subcapítulo.
                            My.Application.DoEvents()
                        Next

                    Else
                        'Subtabla de partidas
                        '------------------------------------------------
                        sContenido &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"

                        ' Units directly under the item. Their attachments go into the page's own
                        ' folder.
                        For l = 0 To d3.numeroHijos - 1
                            h5 = d3.data_view(l).Item("hijo")
                            c5 = pmt.Concepto(h5)
                            s5 = c5.GetDataCodigo

                            tituloUd = c5.GetDataTextoCorto()
                            info = c5.GetDataString("info")
                            'Comprobamos si la unidad tiene información
                            If info <> "" Then
                                'Comprobamos si hay que poner un parentesis al principio y al final
                                If Not info.StartsWith("(") Then info = "(" & info & ")"
                            End If

                            ' The path here has three parts, item code then unit code, for example
                            ' "01.02.E01".
                            frmMain.txtInfo.Text = s1 & "." & s2 & "." & s5

                            rutaAdjuntosPartida = pmt.rutaAdjuntos & "\" & h5

                            If Not s5.Contains("@") Then
                                'Creamos la rutas para la unidad
                                sqlAdjuntos = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & h5 & " AND ([titulo]<>'#') ORDER BY [posicion];"

                                cmd = New OleDb.OleDbCommand(sqlAdjuntos, pmt.cnn)
                                dad = New OleDb.OleDbDataAdapter(cmd)
                                dst = New DataSet()
                                dad.Fill(dst, "Adjuntos")
                                dv = New DataView(dst.Tables("Adjuntos"))
                                IND = dv.Count
                                If IND = 0 Then nwarning = nwarning & vbCrLf & "El concepto " & s5 & " no tiene archivos adjuntos"
                            Else
                                IND = 0
                                dv = Nothing
                            End If

                            'Tabla del item con los adjuntos del mismo en la misma linea (si los hay)
                            '------------------------------------------------------------------------
                            If s5.Contains("@") Then
                                sContenido &= "[»][»]<tr><td colspan=[']4[']></td><td colspan=[']2['] style=[']font-family:arial;font-size:12px;text-decoration:underline;color:black[']>"
                                sContenido &= "[»][»][»]" & tituloUd & "</td></tr>[=]"
                            Else
                                sContenido &= "[»]<tr>[=]"
                                'Vemos si la partida tiene adjuntos
                                If IND < 4 Then
                                    For f = 2 To IND Step -1
                                        sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    Next
                                    If IND > 0 Then
                                        For n = 0 To dv.Count - 1
                                            'CopiarAdjuntos de cada concepto
                                            nombre = dv(n).Item("nombre_archivo")
                                            ref = dv(n).Item("id_referencia")
                                            source = pmt.rutaAdjuntos & "\" & ref & "\" & nombre
                                            ' Each row's titulo is read so rows marked '#' are
                                            ' left out of both the copy and the icons.
                                            tituloAdjunto = dv(n).Item("titulo")

                                            If tituloAdjunto <> "#" Then
                                                If Not nombre.StartsWith(s5) And nombre.StartsWith("T") Then
                                                    nwarning = nwarning & vbCrLf & "AVISO: posible error en (" & s5 & ")" & nombre
                                                End If

                                                ' Copied beside the page itself, so the link below
                                                ' is just the bare file name.
                                                CopiarArchivo(source, rutaContenidoSub & "\" & nombre)

                                                'Vemos el tipo de adjunto para ver la imagen que hay que poner
                                                sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']>[=]"
                                                ' No target here, so PDFs open in the same window in
                                                ' this layout.
                                                sContenido &= "[»][»][»]<a href=[']" & nombre & "[']>[=]"

                                                If nombre.ToLower().EndsWith(".doc") Or nombre.ToLower().EndsWith(".rtf") Then
                                                    extension = "DOCfile16.gif"
                                                ElseIf nombre.ToLower().EndsWith(".pdf") Then
                                                    extension = "PDFfile16.gif"
                                                ElseIf nombre.ToLower().EndsWith(".ppt") Then
                                                    extension = "PPTfile16.gif"
                                                ElseIf nombre.ToLower().EndsWith(".pmt") Then
                                                    extension = "PMTfile32.gif"
                                                ElseIf nombre.ToLower().EndsWith(".dwg") Then
                                                    extension = "DWGfile48.gif"
                                                ElseIf nombre.ToLower().EndsWith(".jpg") Then
                                                    extension = "JPGfile16.gif"
                                                Else
                                                    nwarning = nwarning & vbCrLf & "Error: Extensión no reconocida (" & s5 & ")" & nombre
                                                    extension = ""
                                                End If
                                                sContenido &= "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & nombre & "['] src=[']../../../img/" & extension & "[']/></a></td>[=]"
                                            End If

                                        Next
                                    End If
                                    sContenido &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                    sContenido &= "[»][»]<td style=[']width:85px;font-family:arial;font-size:11px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                                    sContenido &= "[»][»][»]" & s5 & "</td>[=]"
                                    sContenido &= "[»][»]<td style=[']font-family:arial;font-size:13px;text-align:left[']>[=]"
                                    sContenido &= "[»][»][»]" & tituloUd & " " & info & "</td></tr>[=]"
                                Else

                                    For n = 0 To dv.Count - 1
                                        'CopiarAdjuntos de cada concepto
                                        nombre = dv(n).Item("nombre_archivo")
                                        ref = dv(n).Item("id_referencia")
                                        tituloAdjunto = dv(n).Item("titulo")
                                        If tituloAdjunto <> "#" Then
                                            source = pmt.rutaAdjuntos & "\" & ref & "\" & nombre
                                            ' Four or more files go into a subfolder named after
                                            ' the unit code inside the page's folder, linked below
                                            ' as s5/.
                                            CopiarArchivo(source, rutaContenidoSub & "\" & s5 & "\" & nombre)
                                        End If
                                    Next

                                    sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    sContenido &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                                    sContenido &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                                    sContenido &= "[»][»]<td style=[']width:85px[']>[=]"
                                    sContenido &= "[»][»][»]<a style=[']font-family:arial;font-size:11px;color:#003366;font-weight:bold;text-decoration:none['][=]"
                                    sContenido &= "[»][»][»][»]onmouseover=[']" & s5 & ".style.color='red'['][=]"
                                    sContenido &= "[»][»][»][»]onmouseout=[']" & s5 & ".style.color='#003366'['][=]"
                                    sContenido &= "[»][»][»][»]id=[']" & s5 & "['] href=[']" & s5 & "/[']>[=]"
                                    sContenido &= "[»][»][»]" & s5 & "</a></td>[=]"
                                    sContenido &= "[»][»]<td style=[']font-family:arial;font-size:13px;text-align:left[']>[=]"
                                    sContenido &= "[»][»][»]" & tituloUd & " " & info & "</td></tr>[=]"

                                End If

                            End If

                            My.Application.DoEvents()
                        Next
                        ' Ends the unit subtable opened for this layout.
                        sContenido &= "</table>[=]<br>[=]" 'Cierre de la Tabla del Subcapítulo.

                    End If

                    'Tabla final de contenido    (Boton de Atrás)
                    '---------------------------
                    sContenido &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"
                    sContenido &= "[»]<tr><td style=[']text-align:right[']>[=]"
                    sContenido &= "[»][»]<a style=[']text-align:right;font-family:arial;font-size:13px;color:red;font-weight:bold;text-decoration:none['][=]"
                    sContenido &= "[»][»][»]onmouseover=[']atras.style.color='#5577AA'['][=]"
                    sContenido &= "[»][»][»]onmouseout=[']atras.style.color='red'['][=]"
                    sContenido &= "[»][»][»]id=[']atras['] href=[']JavaScript:history.go(-1)[']>Atrás</a>[=]"
                    sContenido &= "[»][»]</td></tr></table>[=]"

                    ' An empty black bar that closes the page visually, matching the chapter bar
                    ' at the top.
                    sContenido &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
                    sContenido &= "[»]<tr><td>&nbsp;</td></tr></table>[=]"

                    sContenido &= "</body></html>[=]"

                    'Transformacion de caracteres
                    sContenido = sContenido.Replace("[»]", vbTab)
                    sContenido = sContenido.Replace("[']", """")
                    sContenido = sContenido.Replace("[=]", vbCrLf)
                    sContenido = sContenido.Replace("[ ]", "&nbsp;")
                    'Escritura del fichero htm
                    fs = New FileStream(ficheroHtml, FileMode.Create, FileAccess.Write)
                    fs.Close()
                    fs = New FileStream(ficheroHtml, FileMode.Open, FileAccess.Write)
                    ' Code page 1252 is the Windows ANSI code page, which has to agree with the
                    ' iso-8859-1 charset declared at 99.
                    sw = New StreamWriter(fs, Encoding.GetEncoding(1252))
                    ' The whole page is written in one call once all its sections are assembled.
                    sw.Write(sContenido)
                    sw.Close()

                    ' Closing the StreamWriter already closed fs, so this second Close has no
                    ' further effect.
                    fs.Close()
                    '-----------------------------------------------------------------------
                    My.Application.DoEvents()
                Next
                ' Yields once more after each chapter's items are done.
                My.Application.DoEvents()
            Next

            ' This reset is reached on success. The Catch below repeats it on failure.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

            ' The warnings follow "Generación finalizada", each on its own line. With no warnings
            ' only that phrase is shown.
            MessageBox.Show("Generación finalizada " & nwarning, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' The message is logged and shown; no partial output is removed.
            AddLog("modWeb.CrearIndices_Proyecto: " & ex.Message)
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Error en la generación: " & ex.Message, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Module
