' Builds the web catalogue's outputs from the open base: a UTF-8 SQL script of search-word
' inserts, a dated folder of copied attachments with thumbnails, attachment URLs written back into
' the Adjuntos table, and an HTML product index. Search words come from Trocear, which splits text
' into "<word>" tokens through AddWord, usually after DeltaCase has lowercased the text and
' removed accents; callers then turn the brackets into separators and split. Each bulk routine
' reads concept idx values ordered by code, loads each concept with pmt.Concepto, drives frmMain's
' progress bar and calls Application.DoEvents for every row so the form stays responsive. Output
' folders are named with today's yyyyMMdd, so runs on the same day share a folder.
Option Explicit On
Imports adodb
Imports System.IO
Imports System.Text
Partial Module modWeb

    '==================================
    '
    '   Actualizar tabla de búsqueda
    '
    '----------------------------------
    Sub ActualizarBusqueda()
        ' Writes one INSERT per distinct word of every concept into update_busqueda_<title>.sql,
        ' for the table named after catalogo; because catalogo is fixed at "AAA", each row also
        ' carries the concept's visit count.
        Dim palabras, palabrasLargas As String()
        Dim troceado, ruta As String
        Dim cmd As OleDb.OleDbCommand
        Dim codigo As String
        Dim catalogo As String = "AAA"
        Dim concepto As clsConcepto
        Dim dvw As DataView
        Dim sufijo As String = Now.ToString("yyyyMMdd")
        ruta = pmt.rutaDirectorio
        Dim fs As FileStream
        Dim id_catalogo, idx, id_concepto As Long
        Dim pos, pos2, pos3 As Integer
        Dim info, palabra, texto, prefijo, infoLimpio, textoCortoLimpio, textoLargoLimpio, resumen, fichero, strSQL As String
        Dim sw As StreamWriter
        Dim claves, textoCorto, textoLargo As String
        Dim adaptador As OleDb.OleDbDataAdapter
        Dim ds As DataSet
        Dim unidades As String
        Dim visitas As Integer

        ruta = ruta & "\updates\" & sufijo & "\" & catalogo & "\"
        CrearCarpeta(ruta)
        fichero = ruta & "update_busqueda_" & pmt.titulo & ".sql"

        ' Answering No leaves the existing script untouched and returns before the cursor or
        ' progress bar are changed.
        If ExisteArchivo(fichero) Then
            If MessageBox.Show("El archivo " & fichero & " ya existe. ¿Desea reemplazarlo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
        End If

        ' FileMode.Create empties any earlier script first, so reopening with FileMode.Open for
        ' writing cannot leave old bytes after the new, shorter content.
        fs = New FileStream(fichero, FileMode.Create, FileAccess.Write)
        fs.Close()
        fs = New FileStream(fichero, FileMode.Open, FileAccess.Write)
        sw = New StreamWriter(fs, Encoding.UTF8)

        frmMain.Cursor = Cursors.WaitCursor

        strSQL = "SELECT idx FROM Conceptos ORDER BY [codigo]"

        cmd = New OleDb.OleDbCommand(strSQL, pmt.cnn)
        adaptador = New OleDb.OleDbDataAdapter(cmd)
        ds = New DataSet
        adaptador.Fill(ds, "Conceptos")

        dvw = New DataView(ds.Tables("Conceptos"))

        frmMain.IniciarBarraProgreso(dvw.Count)

        For pos = 0 To dvw.Count - 1
            frmMain.AsignarPorcentajeProgreso(pos)
            Application.DoEvents()

            idx = CLng(dvw.Item(pos).Item("idx"))
            ' With "AAA" the catalogue number is 15477, so idx 25 gives 1,547,700,000 + 25 =
            ' 1,547,700,025; Long keeps the product from overflowing.
            id_catalogo = IdentificadorCatalogo(catalogo) * 100000
            id_concepto = id_catalogo + idx

            concepto = pmt.Concepto(idx)
            codigo = concepto.GetDataCodigo
            unidades = concepto.GetDataUnidades
            textoCorto = concepto.GetDataTextoCorto
            resumen = concepto.GetDataString("resumen")
            textoLargo = concepto.GetDataTextoLargo
            info = concepto.GetDataString("info")
            claves = ""
            ' Double quotes are dropped only from these cleaned copies; the originals are still
            ' used for the abbreviation matching below.
            textoCortoLimpio = textoCorto.Replace("""", "")
            infoLimpio = info.Replace("""", "")
            textoLargoLimpio = textoLargo.Replace("""", "")
            prefijo = ""
            visitas = pmt.Visitas(codigo)

            'expandir las abreviaturas del texto corto con las palabras del texto largo
            If textoCorto.Contains(".") And textoLargo <> "" Then
                ' Expands abbreviations only when the short text has a period and a long text
                ' exists; info starts as the short text if empty, and the long text is uppercased
                ' with commas turned into spaces before being split into words.
                If info = "" Then info = textoCorto
                infoLimpio = info.Replace("""", "")
                troceado = Trocear(textoCorto)
                troceado = troceado.Replace("><", "[|]").Replace("<", "").Replace(">", "")
                palabras = Split(troceado, "[|]")
                texto = "|"
                palabrasLargas = Split(textoLargo.ToUpper.Replace(",", " "), " ")
                For pos2 = 0 To palabras.Count - 1
                    palabra = palabras(pos2)
                    If info.Contains(palabra & ".") Then
                        For pos3 = 0 To palabrasLargas.Count - 1
                            ' Matching is case-sensitive against uppercased long words, so only
                            ' uppercase abbreviations expand, and only into long words of 4 or
                            ' more characters.
                            If palabrasLargas(pos3).StartsWith(palabra) And palabrasLargas(pos3).Length > 3 Then
                                ' With palabra "HORM" and long word "HORMIGON", "HORM. ARMADO"
                                ' becomes "HORMIGON  ARMADO"; once replaced, "HORM." no longer
                                ' occurs, so the first matching long word wins.
                                info = info.Replace(palabra & ".", palabrasLargas(pos3) & " ")
                                infoLimpio = infoLimpio.Replace(palabra & ".", palabrasLargas(pos3) & " ")
                            End If
                        Next
                    End If
                    ' Collapses the double space the replacement leaves, but only in info;
                    ' infoLimpio keeps it, which is harmless because Trocear splits it anyway.
                    info = info.Replace("  ", " ")
                Next
            End If

            ' A non-blank expanded text takes the place of the short text and is then blanked, so
            ' it is not indexed twice in the concatenation below.
            If infoLimpio.Trim <> "" Then
                textoCortoLimpio = infoLimpio
                infoLimpio = ""
            End If

            ' All texts go through DeltaCase before Trocear, so the indexed words are lowercase
            ' without accents, and Trocear has already dropped repeats, single letters and common
            ' words.
            texto = Trocear(DeltaCase(prefijo & " " & textoCortoLimpio & " " & infoLimpio & " " & textoLargoLimpio & " " & resumen))

            If codigo.Contains("@") Then
                ' The tokens become a comma list, e.g. "<muro><hormigon>" gives "muro,hormigon".
                claves = Trocear(DeltaCase(textoCortoLimpio)).Replace("><", ",").Replace("<", "").Replace(">", "")
            Else
                claves = Trocear(DeltaCase(prefijo & " " & textoCortoLimpio)).Replace("><", ",").Replace("<", "").Replace(">", "")
            End If

            texto = texto.Replace("><", "[|]").Replace("<", "").Replace(">", "")
            palabras = Split(texto, "[|]")
            texto = "|"

            ' Words of one character or containing CR-LF produce no row.
            For pos2 = 0 To palabras.Count - 1
                palabra = palabras(pos2)
                If palabra.Length > 1 Then
                    If Not texto.Contains("|" & palabra & "|") Then
                        If Not palabra.Contains(vbCrLf) Then
                            ' Single quotes in code and word are doubled for the SQL literal, e.g.
                            ' VALUES('E01', 'muro', 3).
                            If catalogo = "AAA" Then
                                strSQL = "INSERT INTO " & catalogo & "_Busqueda(codigo, palabra, visitas) VALUES('" & codigo.Replace("'", "''") & "', '" & palabra.Replace("'", "''") & "', " & visitas & ");"
                            Else
                                strSQL = "INSERT INTO " & catalogo & "_Busqueda(codigo, palabra) VALUES('" & codigo.Replace("'", "''") & "', '" & palabra.Replace("'", "''") & "');"
                            End If
                            sw.WriteLine(strSQL)
                        End If
                    End If
                End If
            Next

            pmt.ClearDataSet("Conceptos")
            ClearMemory()
            Application.DoEvents()
        Next

        frmMain.AsignarPorcentajeProgreso(dvw.Count)
        ' Closing the StreamWriter also closes fs; the second Close has no further effect.
        sw.Close()
        fs.Close()
        frmMain.DesactivarBarraProgreso()
        frmMain.Cursor = Cursors.Default
    End Sub

    '==================================
    '
    '   Generar URLs para los Adjuntos
    '
    '----------------------------------
    Sub GenerarAA_BaseURLs()
        Dim sufijo As String = Now.ToString("yyyyMMdd")
        Dim rutaAdjuntos As String = pmt.rutaDirectorio & "\adjuntos\" & sufijo & "\"

        Dim id_concepto As Long
        Dim idx As Long
        Dim codigo As String
        Dim adId As Long
        Dim fichero As String
        Dim cmd, cmdAdjuntos As OleDb.OleDbCommand
        Dim strSQL As String
        Dim adaptador, adaptadorAdjuntos As OleDb.OleDbDataAdapter
        Dim ds, dsAdjuntos As DataSet
        Dim dvw As DataView
        Dim concepto As clsConcepto
        Dim detalles As DataView
        Dim id_referencia As Long
        Dim titulo As String
        Dim fuente As String
        Dim destino As String
        Dim extension As String
        Dim nExcluidas As Integer
        Dim codigoReferencia As String
        Dim rutaThumb As String

        Dim pos As Integer 'pos del concepto en el dataview
        Dim pos2 As Integer 'pos del adjunto en el dataview

        ' Rows with idx of zero or below are left out.
        strSQL = "SELECT idx FROM Conceptos WHERE (idx > 0) ORDER BY [codigo]"

        cmd = New OleDb.OleDbCommand(strSQL, pmt.cnn)
        adaptador = New OleDb.OleDbDataAdapter(cmd)
        ds = New DataSet
        adaptador.Fill(ds, "Conceptos")

        dvw = New DataView(ds.Tables("Conceptos"))

        frmMain.IniciarBarraProgreso(dvw.Count)

        For pos = 0 To dvw.Count - 1
            frmMain.AsignarPorcentajeProgreso(pos)
            Application.DoEvents()

            idx = CLng(dvw.Item(pos).Item("idx"))
            id_concepto = adId + idx

            concepto = pmt.Concepto(idx)
            codigo = concepto.GetDataCodigo

            ' Attachments are read per concept, in their posicion order.
            strSQL = "SELECT * FROM Adjuntos WHERE [id_concepto]= " & idx & " ORDER BY [posicion]"
            cmdAdjuntos = New OleDb.OleDbCommand(strSQL, pmt.cnn)
            adaptadorAdjuntos = New OleDb.OleDbDataAdapter(cmdAdjuntos)
            dsAdjuntos = New DataSet
            adaptadorAdjuntos.Fill(dsAdjuntos, "Adjuntos")

            detalles = New DataView(dsAdjuntos.Tables("Adjuntos"))
            For pos2 = 0 To detalles.Count - 1
                fichero = CStr(detalles.Item(pos2).Item("nombre_archivo"))
                titulo = CStr(detalles.Item(pos2).Item("titulo"))

                frmMain.txtInfo.Text = "Generando adjuntos: " & codigo & " » " & fichero

                ' Rows titled "#" are skipped, the same rule GenerarURLsArchivosAdjuntos uses when
                ' it points URLs at these folders.
                If titulo <> "#" Then
                    id_referencia = CLng(detalles.Item(pos2).Item("id_referencia"))
                    fuente = pmt.rutaAdjuntos & "\" & id_referencia & "\" & fichero

                    ' The target folder is named after the referenced concept's code; a missing
                    ' reference falls back to the current concept's code and shows a message for
                    ' that attachment.
                    If idx = id_referencia Then
                        codigoReferencia = codigo
                    Else
                        If pmt.ExisteConcepto(id_referencia) Then
                            codigoReferencia = pmt.Concepto(id_referencia).GetDataCodigo
                        Else
                            codigoReferencia = codigo
                            MessageBox.Show("Error en concepto referencia: " & id_referencia)
                        End If
                    End If

                    ' Takes the text from the last dot, lowercased, e.g. "Plano.V2.JPG" gives
                    ' ".jpg"; a name with no dot gets "".
                    If fichero.Contains(".") Then extension = fichero.ToLower.Substring(fichero.LastIndexOf(".")) Else extension = ""
                    If extension = ".jpg" Or extension = ".gif" Or extension = ".bmp" Or extension = ".png" Or extension = ".tif" Then
                        nExcluidas += 1

                        ' "+" is removed only from the destination name; the source is still read
                        ' under its original name.
                        fichero = fichero.Replace("+", "")
                        CrearCarpeta(rutaAdjuntos & codigoReferencia & "\")
                        destino = rutaAdjuntos & codigoReferencia & "\" & fichero
                        rutaThumb = rutaAdjuntos & codigoReferencia & "\" & fichero & ".thumb.jpg"

                        ' A missing source is skipped without a message; an existing destination
                        ' is never overwritten, so a second run on the same day only adds what is
                        ' missing.
                        If ExisteArchivo(fuente) Then
                            If Not ExisteArchivo(destino) Then
                                CopiarArchivo(fuente, destino)
                            End If

                            If Not ExisteArchivo(fuente & ".thumb.jpg") Then
                                CrearMiniatura(fuente)
                            End If
                        Else
                            Debug.Print("")
                        End If

                        If ExisteArchivo(fuente & ".thumb.jpg") Then
                            If Not ExisteArchivo(rutaThumb) Then
                                CopiarArchivo(fuente & ".thumb.jpg", rutaThumb)
                            End If
                        Else
                            Debug.Print("")
                        End If
                    Else
                        ' Files that are not images are copied as they are, with no thumbnail.
                        fichero = fichero.Replace("+", "")
                        CrearCarpeta(rutaAdjuntos & codigoReferencia & "\")
                        destino = rutaAdjuntos & codigoReferencia & "\" & fichero

                        If Not ExisteArchivo(destino) Then
                            If Not ExisteArchivo(fuente) Then
                                Debug.Print("")
                            Else
                                CopiarArchivo(fuente, destino)
                            End If
                        End If
                    End If
                End If
            Next

            pmt.ClearDataSet("Conceptos")
            ClearMemory()
            Application.DoEvents()
        Next

        frmMain.AsignarPorcentajeProgreso(dvw.Count)
        frmMain.DesactivarBarraProgreso()
        frmMain.Cursor = Cursors.Default
    End Sub

    '==================================
    '
    '   Generar URLs de los Adjuntos
    '
    '----------------------------------
    ''' <summary>
    ''' Points the url of every attached file at the place where GenerarAA_BaseURLs publishes it:
    ''' web folder & code of the referenced concept & "/" & file name without "+", so that
    ''' Descargar archivos adjuntos (pmt.GenerarAA) can fetch it again.
    ''' </summary>
    Sub GenerarURLsArchivosAdjuntos()
        Try
            ' The last saved base URL is offered as the default; cancelling returns "" and ends
            ' the routine before anything is changed.
            Dim url_base As String = InputBox("Dirección web de la carpeta de archivos adjuntos publicada:", "NORNEDOR", _
                                              GetSetting("NORNEDOR", "Settings", "urlAdjuntos", "http://www.fabricante.example/nornedor/web/adjuntos/"))
            If url_base = "" Then Exit Sub
            If Not url_base.EndsWith("/") Then url_base &= "/"
            SaveSetting("NORNEDOR", "Settings", "urlAdjuntos", url_base)

            pmt.UpdateDataSet("Adjuntos")
            pmt.ClearDataSet("Adjuntos")
            Dim ds As New DataSet
            ' Rows with titulo "#" or no file name get no URL, matching the files
            ' GenerarAA_BaseURLs copies; under SQL's NULL rules, rows with NULL in either column
            ' are also left out.
            Dim adaptador As New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand("SELECT idx, id_referencia, nombre_archivo FROM Adjuntos WHERE [titulo]<>'#' AND [nombre_archivo]<>''", pmt.cnn))
            adaptador.Fill(ds, "Adjuntos")
            Dim dvw As New DataView(ds.Tables("Adjuntos"))
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.IniciarBarraProgreso(dvw.Count)
            For pos As Integer = 0 To dvw.Count - 1
                frmMain.AsignarPorcentajeProgreso(pos)
                Dim id_referencia As Long = CLng(dvw(pos)("id_referencia"))
                ' Attachments whose referenced concept no longer exists keep their current url.
                If pmt.ExisteConcepto(id_referencia) Then
                    ' OleDb binds "?" parameters by position, so url must be added before idx; the
                    ' names given are ignored. A file "foto+1.jpg" of concept "E01" gets url_base
                    ' & "E01/foto1.jpg".
                    Dim cmd As New OleDb.OleDbCommand("UPDATE Adjuntos SET [url]=? WHERE [idx]=?", pmt.cnn)
                    cmd.Parameters.AddWithValue("@url", url_base & pmt.Concepto(id_referencia).GetDataCodigo & "/" & dvw(pos)("nombre_archivo").ToString.Replace("+", ""))
                    cmd.Parameters.AddWithValue("@idx", CLng(dvw(pos)("idx")))
                    cmd.ExecuteNonQuery()
                End If
                Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            ' Rows updated before the failure keep their new url, since the updates run one by one
            ' with no transaction.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            AddLog("modWeb.GenerarURLsArchivosAdjuntos: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Number of a catalogue code, read as base 37 over "0-9A-Z" with each digit counted from 1,
    ''' so different codes never share a number (e.g. "AAA" gives 11*37*37 + 11*37 + 11 = 15477).
    ''' </summary>
    Function IdentificadorCatalogo(ByVal codigo As String) As Long
        Dim id As Long = 0
        For Each c As Char In codigo.ToUpper
            ' A character outside 0-9 and A-Z gets IndexOf -1 and so counts as digit 0; codes of
            ' up to 12 characters always fit in a Long.
            id = id * 37 + "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ".IndexOf(c) + 1
        Next
        Return id
    End Function

    ''' <summary>
    ''' Text to HTML for the web catalogue: the inverse of modTools.HTMLdecode ("&" first, so the
    ''' entities added after it are not escaped again; line breaks become "<CR>").
    ''' </summary>
    Function THTML(ByVal texto As String) As String
        ' Nothing is returned as "".
        Dim txt As String = If(texto, "")
        txt = txt.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace(Chr(34), "&quot;")
        ' Characters not listed, such as "ñ", pass through unchanged.
        txt = txt.Replace("«", "&#171;").Replace("»", "&#187;").Replace("€", "&#8364;").Replace("¿", "&#191;").Replace("·", "&#183;")
        txt = txt.Replace("á", "&#225;").Replace("é", "&#233;").Replace("í", "&#237;").Replace("ó", "&#243;").Replace("ú", "&#250;")
        txt = txt.Replace("Á", "&#193;").Replace("É", "&#201;").Replace("Í", "&#205;").Replace("Ó", "&#211;").Replace("Ú", "&#218;")
        txt = txt.Replace("ç", "&#231;").Replace("Ç", "&#199;")
        ' Only CR-LF pairs are marked; a lone LF is left as it is.
        Return txt.Replace(vbCrLf, "<CR>")
    End Function

    ''' <summary>
    ''' Product index: one HTML page "Indice productos\indice_productos.html" beside the open base,
    ''' listing every concept that is not a chapter by code with its unit, short text and price.
    ''' </summary>
    Sub CrearIndiceConceptos()
        Try
            Dim ruta As String = pmt.rutaDirectorio & "\Indice productos\"
            CrearCarpeta(ruta)
            Dim ds As New DataSet
            ' Chapters and concepts with an empty code are left out, and the rest are listed in
            ' code order.
            Dim adaptador As New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand("SELECT idx FROM Conceptos WHERE [esCap]=False AND [codigo]<>'' ORDER BY [codigo]", pmt.cnn))
            adaptador.Fill(ds, "Conceptos")
            Dim dvw As New DataView(ds.Tables("Conceptos"))
            Dim html As New StringBuilder
            ' Placeholders stand for tab, quote and line break while building, so quotes need no
            ' doubling in the literals; they are expanded when the file is written.
            html.Append("<!DOCTYPE html>[=]<html>[=]<head>[=][»]<meta http-equiv=[']content-type['] content=[']text/html;charset=iso-8859-1[']>[=]")
            html.Append("[»]<title>" & THTML(pmt.titulo) & " - Índice de productos</title>[=]</head>[=]<body style=[']font-family:arial;font-size:12px[']>[=]")
            html.Append("[»]<table style=[']width:95%;margin-left:auto;margin-right:auto[']>[=]")
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.IniciarBarraProgreso(dvw.Count)
            For pos As Integer = 0 To dvw.Count - 1
                frmMain.AsignarPorcentajeProgreso(pos)
                Dim concepto As clsConcepto = pmt.Concepto(CLng(dvw(pos)("idx")))
                ' The price uses the current culture's separators, e.g. 1234.5 gives "1,234.50"
                ' under English settings.
                html.Append("[»][»]<tr><td>" & THTML(concepto.GetDataCodigo) & "</td><td>" & THTML(concepto.GetDataUnidades) & "</td><td>" & _
                            THTML(concepto.GetDataTextoCorto) & "</td><td style=[']text-align:right[']>" & Format(concepto.GetDataPrecio, "#,##0.00") & "</td></tr>[=]")
                Application.DoEvents()
            Next
            html.Append("[»]</table>[=]</body></html>[=]")
            ' Written as ISO-8859-1 to match the meta charset, replacing any earlier index; the
            ' literal "Í" in the title is stored directly in that encoding.
            Using sw As New StreamWriter(RutaLocal(ruta & "indice_productos.html"), False, Encoding.GetEncoding("iso-8859-1"))
                sw.Write(html.ToString.Replace("[»]", vbTab).Replace("[']", Chr(34)).Replace("[=]", vbCrLf))
            End Using
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' Shown only on success; a failure goes to the log with no message box.
            MessageBox.Show("Índice creado en " & ruta, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            AddLog("modWeb.CrearIndiceConceptos: " & ex.Message)
        End Try
    End Sub

    '===================
    '
    '   Trocear textos
    '-------------------
    Function Trocear(ByVal texto As String) As String
        ' Recursive tokenizer: returns the words of texto as "<w1><w2>…" in text order, keeping
        ' the first of any repeated word. A word runs until a character in DELIMITADORES; "-"
        ' stays inside words, and "/" ends a word already longer than 3 characters but is
        ' otherwise kept, except that "S/", "C/", "P/" and "I/" in any case are discarded. For
        ' letters not in DELIMITADORES, "hormigon/acero" stops at the slash with "hormigon" (8 >
        ' 3), recurses on "acero" to get "<acero>", and returns "<hormigon><acero>".
        Dim letra As String
        Dim pos As Integer
        Dim salir As Boolean
        Dim palabra As String = ""

        If texto = "" Then Return ""
        pos = 0
        salir = False
        ' Each call consumes at least one character, so the recursion ends, but its depth grows
        ' with the number of words.
        Do While pos < texto.Length And salir = False
            letra = texto.Substring(pos, 1)
            If letra = "/" Then
                If palabra.Length > 3 Then
                    salir = True
                Else
                    palabra = palabra & letra
                    If palabra.ToUpper = "S/" Or palabra.ToUpper = "C/" Or palabra.ToUpper = "P/" Or palabra.ToUpper = "I/" Then
                        salir = True
                        palabra = ""
                    End If
                End If
            ElseIf letra = "-" Then
                palabra = palabra & letra
            Else
                If DELIMITADORES.Contains(letra) Then
                    salir = True
                Else
                    palabra = palabra & letra
                End If
            End If
            pos = pos + 1
        Loop

        ' Only true when every character went into one word, which ends the recursion.
        If palabra.Length = texto.Length Then
            Return modWeb.AddWord("", palabra)
        Else
            If palabra.Length > 0 Then
                ' The word is added after the rest has been split, so AddWord sees every later
                ' word and a repeat keeps its first position.
                Return modWeb.AddWord(Trocear(texto.Substring(pos)), palabra)
            Else
                Return Trocear(texto.Substring(pos))
            End If
        End If
    End Function

    '=============================================
    '
    '   Añade palabra al principio de un texto
    '
    '---------------------------------------------
    Function AddWord(ByVal texto As String, ByVal palabra As String) As String

        'si la palabra ya está en el texto o tiene una sola letra, no añadir
        If texto.Contains("<" & palabra & ">") Or palabra.Length = 1 Then
            Return texto
        End If

        'si es una palabra excluida, no añadir
        If palabras_comunes.Contains("<" & palabra & ">") Then
            Return texto
        End If

        ' Prepending onto the tokens of the text that follows keeps the original order; checking
        ' with the brackets stops "muro" from matching inside "<muros>". No case folding happens
        ' here, so "Muro" and "muro" count as different words unless DeltaCase ran first.
        Return "<" & palabra & ">" & texto
    End Function

    '========================================
    '
    '   Utilizada para Normalizar los textos
    '
    '----------------------------------------
    Function DeltaCase(ByVal texto As String) As String
        Dim miTexto As String

        ' Lowercasing first means only the lowercase accented letters need replacing, e.g.
        ' "Hormigón ARMADO" gives "hormigon armado"; "ñ" and letters with other accents are kept.
        miTexto = texto.ToLower

        'reemplazar los carateres raros
        miTexto = miTexto.Replace("á", "a").Replace("é", "e").Replace("í", "i")
        miTexto = miTexto.Replace("ó", "o").Replace("ö", "o").Replace("ú", "u").Replace("ü", "u")

        Return miTexto

    End Function

End Module
