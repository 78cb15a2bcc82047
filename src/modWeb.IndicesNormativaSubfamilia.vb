' Builds one static HTML index page for a family inside a chapter, and copies attached files into
' per-subfamily folders as it goes. CrearIndices_NormativaSubfamilia walks the concept tree two
' levels down from the family. Each child becomes a green heading row. Each grandchild becomes a
' row with up to four attachment icons, or with links to a content folder when it has more than
' four attachments. Attachment rows are read from the Adjuntos table through pmt.cnn, and the
' files are copied from pmt.rutaAdjuntos. Warnings are appended to the caller's str_errores, while
' an exception stops the page and is only logged.
Option Strict Off
Option Explicit On

Imports BrateTo.modFileManager
Imports BrateTo.modTools
Imports BrateTo.modVarTypes
Imports BrateTo.frmMain
Imports System.IO
Imports System.Text

Partial Module modWeb
#Region "Normativa"

#Region "Web: Normativa"
    ''' <summary>
    ''' The page is written to ruta_capitulo &amp; codigo_familia &amp; "\" &amp; codigo_familia
    ''' &amp; ".html", so ruta_capitulo must already end with a path separator. The page sits one
    ''' folder below the chapter, which is why the chapter link is "../" and the family link is
    ''' "./". str_errores is ByRef and only ever appended to, so messages from several calls
    ''' accumulate in the caller's string.
    ''' </summary>
    Private Sub CrearIndices_NormativaSubfamilia(ByVal codigo_capitulo As String, ByVal texto_capitulo As String, ByVal ruta_capitulo As String, ByVal codigo_familia As String, ByRef str_errores As String)
        '|---------------------------------------------------------------------------------------------------------------|
        '| Crear el indice para todos los archivos adjuntos etc... Conceptos de código recursivo.                        |
        '|---------------------------------------------------------------------------------------------------------------|
        Dim str_html As String
        Dim str_cmd_sql As String
        Dim sqlCmd As OleDb.OleDbCommand
        Dim codigo_hijo_3 As String
        Dim codigo_familia_3 As String
        Dim str_codigo_nt As String
        Dim hijo_3 As clsConcepto
        Dim es_intermedio As Boolean
        Dim hijo_2 As clsConcepto
        Dim hijo_1 As clsConcepto
        Dim descom_2 As clsDescomposicion
        Dim descom_1 As clsDescomposicion
        Dim dv_adjuntos As DataView = Nothing
        Dim fs As FileStream
        Dim idx_hijo_1 As Long
        Dim idx_hijo_2 As Long
        Dim k As Integer
        Dim j As Integer
        Dim i As Integer
        Dim num_adjuntos As Integer
        Dim filename As String
        Dim file_location As String
        Dim idx_adjunto As Long
        Dim fichero_destino As String
        Dim ruta_familia As String
        Dim ruta_subfamilia As String
        Dim sw As StreamWriter
        Dim codigo_hijo_2 As String
        Dim texto_capitulo_largo As String
        Dim texto_familia_largo As String
        Dim da As OleDb.OleDbDataAdapter
        Dim sqlDS As DataSet
        Dim ex As Exception
        Try
            ruta_subfamilia = ""
            ruta_familia = ruta_capitulo & codigo_familia
            ' The family folder is created before any HTML is built, so it exists even if a later
            ' step raises.
            CrearCarpeta(ruta_familia)
            'crear el fichero 
            fichero_destino = ruta_familia & "\" & codigo_familia & ".html"
            ' The family concept is looked up by code. Its Descomposicion supplies the subfamilies
            ' iterated below, and its short text fills the family header bar.
            hijo_1 = pmt.Concepto(codigo_familia)
            texto_familia_largo = hijo_1.GetDataTextoCorto
            str_html = ""
            ' Placeholders keep the literals readable. Before writing, one pass turns [»] into a
            ' tab, ['] into a double quote, [=] into CRLF and [ ] into &nbsp;. Concept texts are
            ' added unescaped, so any of these tokens inside them are converted too.
            str_html &= "<!DOCTYPE html>[=]"
            str_html &= "<html>[=]"
            str_html &= "<head>[=]"
            str_html &= "[»]<meta http-equiv=[']content-type['] content=[']text/html;charset=iso-8859-1[']>[=]"
            str_html &= "[»]<title>Normativa -  " & codigo_capitulo & " " & texto_capitulo & "</title>[=]"
            str_html &= "</head>[=]"
            ' Quotes inside the CSS and JavaScript here and below are literal single quotes, which
            ' the placeholder pass leaves alone, so they can nest inside the double-quoted
            ' attributes.
            str_html &= "<body style=[']color:black;background-image:url('../../../img/bgPREOC.jpg');width:1024px;margin-left:auto;margin-right:auto[']>[=]"
            str_html &= "<br>[=]"
            str_html &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
            str_html &= "[»]<tr><td style=[']width:75px;text-align:center[']>[=]"
            str_html &= "[»][»][»]<a id=[']cod_a['] href=[']../['][=]"
            str_html &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
            ' onmouseover refers to the two anchors by their ids as bare script names, so hovering
            ' either the code cell or the text cell turns both yellow; each id must therefore be
            ' unique within the page.
            str_html &= "[»][»][»][»]onmouseover=[']cod_a.style.color='yellow';cod_b.style.color='yellow'['][=]"
            str_html &= "[»][»][»][»]onmouseout=[']cod_a.style.color='white';cod_b.style.color='white'[']>[=]"
            str_html &= "[»][»][»][»]" & codigo_capitulo & "</a></td>[=]"
            str_html &= "[»][»]<td style=[']text-align:left[']>[=]"
            str_html &= "[»][»][»]<a id=[']cod_b['] href=[']../['][=]"
            str_html &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
            str_html &= "[»][»][»][»]onmouseover=[']cod_a.style.color='yellow';cod_b.style.color='yellow'['][=]"
            str_html &= "[»][»][»][»]onmouseout=[']cod_a.style.color='white';cod_b.style.color='white'[']>[=]"
            str_html &= "[»][»][»][»]" & texto_capitulo & "</a></td></tr></table>[=]<br>[=]"
            str_html &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:90%;background:#114477[']>[=]"
            str_html &= "[»]<tr><td style=[']width:75px;text-align:center[']>[=]"
            ' cod0_a and cod0_b are fixed ids for the family header, while the rows below build
            ' their ids from concept indices.
            str_html &= "[»][»][»]<a id=[']cod0_a['] href=[']./['][=]"
            str_html &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
            str_html &= "[»][»][»][»]onmouseover=[']cod0_a.style.color='yellow';cod0_b.style.color='yellow'['][=]"
            str_html &= "[»][»][»][»]onmouseout=[']cod0_a.style.color='white';cod0_b.style.color='white'[']>[=]"
            str_html &= "[»][»][»][»]" & codigo_familia & "</a></td>[=]"
            str_html &= "[»][»]<td style=[']text-align:left[']>[=]"
            str_html &= "[»][»][»]<a id=[']cod0_b['] href=[']./['][=]"
            str_html &= "[»][»][»][»]style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none['][=]"
            str_html &= "[»][»][»][»]onmouseover=[']cod0_a.style.color='yellow';cod0_b.style.color='yellow'['][=]"
            str_html &= "[»][»][»][»]onmouseout=[']cod0_a.style.color='white';cod0_b.style.color='white'[']>[=]"
            str_html &= "[»][»][»][»]" & texto_familia_largo & "</a></td></tr></table>[=]<br>[=]"
            descom_1 = hijo_1.Descomposicion

            For k = 0 To descom_1.numeroHijos - 1
                'leer el campo
                idx_hijo_1 = descom_1.data_view(k)("hijo")
                hijo_2 = pmt.Concepto(idx_hijo_1)
                codigo_hijo_2 = hijo_2.GetDataCodigo
                ' Shows progress on the main form; the text is repainted when DoEvents runs inside
                ' the inner loop.
                frmMain.txtInfo.Text = codigo_capitulo & "." & codigo_hijo_2
                texto_capitulo_largo = hijo_2.GetDataTextoCorto
                str_html &= "<table style=[']margin-left:auto;margin-right:auto;width:85%;padding:3px;border-spacing:0px[']>[=]"
                str_html &= "[»]<tr style=[']height:22px[']>[=]"
                str_html &= "[»][»]<td style=[']width:75px;background:green;text-align:center;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                ' A code with "#" points at a subfamily filed under another family. The first four
                ' characters name that family's folder, and if the code without "#" is longer than
                ' four characters, that stripped code is appended as a subfolder. For example, a
                ' seven-character code with one "#" has six characters left, so the link becomes
                ' ../../<first four>/<six>/. Substring(0, 4) needs at least four characters;
                ' otherwise the exception ends the whole page in the Catch.
                If codigo_hijo_2.Contains("#") Then
                    codigo_familia_3 = codigo_hijo_2.Substring(0, 4)
                    If codigo_hijo_2.Replace("#", "").Length > 4 Then
                        str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_1 & "_a['] href=[']../../" & codigo_familia_3 & "/" & codigo_hijo_2.Replace("#", "") & "/['][=]"
                    Else
                        str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_1 & "_a['] href=[']../../" & codigo_familia_3 & "/['][=]"
                    End If
                Else
                    ' Only a plain subfamily code gets its folder created here, and its link is
                    ' relative to the family page.
                    ruta_subfamilia = ruta_familia & "\" & codigo_hijo_2
                    CrearCarpeta(ruta_subfamilia)
                    str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_1 & "_a['] href=[']" & codigo_hijo_2 & "/['][=]"
                End If
                str_html &= "[»][»][»][»]onmouseover=[']cod" & idx_hijo_1 & "_a.style.color='yellow';cod" & idx_hijo_1 & "_b.style.color='yellow'['][=]"
                str_html &= "[»][»][»][»]onmouseout=[']cod" & idx_hijo_1 & "_a.style.color='white';cod" & idx_hijo_1 & "_b.style.color='white'['][=]"
                str_html &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                str_html &= "[»][»][»][»]" & codigo_hijo_2.Replace("#", "") & "</a></td>"
                str_html &= "[»][»]<td style=[']background:green;text-align:left;font-family:arial;font-size:13px;color:white;font-weight:bold;text-decoration:none[']>[=]"
                ' The text cell repeats the same link choice, so both cells of the heading point
                ' to the same place.
                If codigo_hijo_2.Contains("#") Then
                    codigo_familia_3 = codigo_hijo_2.Substring(0, 4)
                    If codigo_hijo_2.Replace("#", "").Length > 4 Then
                        str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_1 & "_b['] href=[']../../" & codigo_familia_3 & "/" & codigo_hijo_2.Replace("#", "") & "/['][=]"
                    Else
                        str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_1 & "_b['] href=[']../../" & codigo_familia_3 & "/['][=]"
                    End If
                Else
                    str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_1 & "_b['] href=[']" & codigo_hijo_2 & "/['][=]"
                End If
                str_html &= "[»][»][»][»]onmouseover=[']cod" & idx_hijo_1 & "_a.style.color='yellow';cod" & idx_hijo_1 & "_b.style.color='yellow'['][=]"
                str_html &= "[»][»][»][»]onmouseout=[']cod" & idx_hijo_1 & "_a.style.color='white';cod" & idx_hijo_1 & "_b.style.color='white'['][=]"
                str_html &= "[»][»][»][»]style=[']font-family:arial;font-size:13px;color:white;text-indent:10;font-weight:bold;text-decoration:none[']>[=]"
                str_html &= "[»][»][»][»]" & texto_capitulo_largo & "</a></td></tr></table>[=]"
                ' This table holds the rows for the subfamily's children and is closed once the
                ' inner loop ends.
                str_html &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"
                descom_2 = hijo_2.Descomposicion
                For j = 0 To descom_2.numeroHijos - 1
                    idx_hijo_2 = descom_2.data_view(j)("hijo")
                    hijo_3 = pmt.Concepto(idx_hijo_2)
                    codigo_hijo_3 = hijo_3.GetDataCodigo
                    frmMain.txtInfo.Text = codigo_capitulo & "." & codigo_hijo_3
                    texto_capitulo_largo = hijo_3.GetDataTextoCorto
                    ' The "info" field is printed unchanged in the last column of the row.
                    str_codigo_nt = hijo_3.GetDataString("info")
                    ' A code containing "_" marks an intermediate entry that shows another
                    ' concept's attachments. The code is cut at the first "_", and the index of
                    ' the concept with that shorter code replaces idx_hijo_2. For example,
                    ' "XXXX01_2" becomes "XXXX01", and the attachment query, the links and the
                    ' element ids then all use that concept's index.
                    es_intermedio = codigo_hijo_3.Contains("_")
                    If es_intermedio Then
                        codigo_hijo_3 = codigo_hijo_3.Substring(0, codigo_hijo_3.IndexOf("_"))
                        idx_hijo_2 = pmt.Concepto(codigo_hijo_3).GetDataLong("idx")
                    End If
                    ' Codes containing "@" skip the query and produce no error message; their row
                    ' shows only the padding cells and plain text.
                    If Not codigo_hijo_3.Contains("@") Then
                        'crear los archivos adjuntos
                        str_cmd_sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx_hijo_2 & " ORDER BY [posicion];"
                        sqlCmd = New OleDb.OleDbCommand(str_cmd_sql, pmt.cnn)
                        da = New OleDb.OleDbDataAdapter(sqlCmd)
                        sqlDS = New DataSet
                        da.Fill(sqlDS, "Adjuntos")
                        dv_adjuntos = New DataView(sqlDS.Tables("Adjuntos"))
                        num_adjuntos = dv_adjuntos.Count
                        ' An empty result is reported, but the row is still written, with four
                        ' empty padding cells.
                        If num_adjuntos = 0 Then
                            str_errores &= vbCrLf & "El concepto " + codigo_hijo_3 + " no tiene archivos adjuntos"
                        End If
                    Else
                        num_adjuntos = 0
                        dv_adjuntos = Nothing
                    End If
                    ' Non-intermediate rows copy their files into the subfamily folder, so that
                    ' folder is created here. For a "#" subfamily the folder name keeps the "#",
                    ' which matches the %23 used in its icon links.
                    If Not es_intermedio Then
                        ruta_subfamilia = ruta_familia & "\" & codigo_hijo_2
                        CrearCarpeta(ruta_subfamilia)
                    End If
                    str_html &= "[»]<tr>"
                    ' Pads the icon area to four cells so the icons line up on the right. With a
                    ' negative step the loop runs 4 - num_adjuntos times: 0 attachments give four
                    ' empty cells, 3 give one, and 4 or more give none.
                    For i = 3 To num_adjuntos Step -1
                        str_html &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                    Next
                    ' More than four attachments are not shown as icons. The row gets four empty
                    ' cells instead, and its code and text become links to the concept's own
                    ' folder under Contenido normativa.
                    If num_adjuntos > 4 Then
                        str_html &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                        str_html &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                        str_html &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                        str_html &= "[»][»]<td style=[']width:25px;text-align:center[']></td>[=]"
                    ElseIf (num_adjuntos > 0) Then
                        ' Here dv_adjuntos holds between one and four rows, and each row gets one
                        ' icon cell.
                        For i = 0 To dv_adjuntos.Count - 1
                            filename = dv_adjuntos(i)("nombre_archivo")
                            idx_adjunto = dv_adjuntos(i)("id_referencia")
                            ' The source file lives in a folder named after id_referencia inside
                            ' pmt.rutaAdjuntos.
                            file_location = pmt.rutaAdjuntos & "\" & idx_adjunto & "\" & filename
                            ' Intermediate rows copy nothing; their icons link to files under the
                            ' family of the shortened code instead.
                            If Not es_intermedio Then
                                ' The file name is upper-cased and compared with the code as it
                                ' stands, and codes ending in "-REV" are exempt. A mismatch only
                                ' adds a warning, and the file is still copied.
                                If Not filename.ToUpper.StartsWith(codigo_hijo_3) Then
                                    If Not codigo_hijo_3.EndsWith("-REV") Then
                                        str_errores &= vbCrLf & "AVISO: posible error en " & codigo_hijo_3
                                    End If
                                End If
                                CopiarArchivo(file_location, ruta_subfamilia & "\" & filename)
                            End If
                            str_html &= "[»][»]<td style=[']width:25px;text-align:center[']>[=]"
                            Dim str_logo As String
                            ' PDF and GIF files open in a window named blank, which later clicks
                            ' on such links reuse; other types open in the current window.
                            If (filename.ToLower().EndsWith(".pdf") Or filename.ToLower().EndsWith(".gif")) Then
                                str_html &= "[»][»][»]<a target=[']blank['] "
                            Else
                                str_html &= "[»][»][»]<a "
                            End If
                            ' A name starting with "http" is treated as an external address and
                            ' used as the href without change.
                            If filename.StartsWith("http") Then
                                str_html &= "target=[']_blank['] href=[']" & filename & "[']>[=]"
                            ElseIf es_intermedio Then
                                ' The shortened code must have at least six characters. If a
                                ' concept with its first six characters exists, the file is
                                ' expected in that subfolder; otherwise it is expected directly in
                                ' the four-character family folder.
                                If pmt.ExisteConcepto(codigo_hijo_3.Substring(0, 6)) Then
                                    str_html &= "href=[']../../" & codigo_hijo_3.Substring(0, 4) & "/" & codigo_hijo_3.Substring(0, 6) & "/" & filename & "[']>[=]"
                                Else
                                    str_html &= "href=[']../../" & codigo_hijo_3.Substring(0, 4) & "/" & filename & "[']>[=]"
                                End If
                            Else
                                ' In a URL "#" starts a fragment, so it is written as %23 to reach
                                ' a folder whose name contains it.
                                str_html &= "href=[']" & codigo_hijo_2.Replace("#", "%23") & "/" & filename & "[']>[=]"
                            End If
                            ' Extensions are matched in lower case; ".docx" still reaches
                            ' the error branch and gets an empty icon path.
                            If filename.StartsWith("http") Then
                                str_logo = "url.png"
                            ElseIf (filename.ToLower().EndsWith(".doc") Or filename.ToLower().EndsWith(".rtf")) Then
                                str_logo = "DOCfile16.gif"
                            ElseIf (filename.ToLower().EndsWith(".xls") Or filename.ToLower().EndsWith(".xlsx")) Then
                                str_logo = "XLSfile16.gif"
                            ElseIf (filename.ToLower().EndsWith(".gif")) Then
                                str_logo = "GIFfile16.gif"
                            ElseIf (filename.ToLower().EndsWith(".pdf")) Then
                                str_logo = "PDFfile16.gif"
                            Else
                                str_logo = ""
                                str_errores &= "Error: Extensión no reconocida (" + codigo_hijo_3 + ")" & filename
                            End If
                            ' Icons come from the shared img folder three levels above this page,
                            ' and the file name doubles as the alt text.
                            str_html &= "[»][»][»]<img style=[']width:16px['] border=[']0['] alt=[']" & filename & "['] src=[']../../../img/" & str_logo & "[']/></a></td>[=]"
                        Next
                    End If
                    ' Codes longer than eight characters keep the first eight unchanged and
                    ' lower-case the rest; a ten-character code, for example, ends in two
                    ' lower-case characters. This runs after the query and the copy, so it affects
                    ' only the displayed code and the Contenido normativa paths.
                    If codigo_hijo_3.Length > 8 Then
                        codigo_hijo_3 = codigo_hijo_3.Substring(0, 8) & codigo_hijo_3.Substring(8).ToLower
                    End If

                    ' This is the same split as above: with more than four attachments the code
                    ' and text cells become links, otherwise they are plain text.
                    If num_adjuntos > 4 Then
                        str_html &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                        str_html &= "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;text-decoration:none;color:black;[']>[=]"
                        If es_intermedio Then
                            If pmt.ExisteConcepto(codigo_hijo_3.Substring(0, 6)) Then
                                ' The Contenido normativa tree is reached three levels up.
                                ' Intermediate rows build the path from the shortened code, and
                                ' the other rows build it from this family's and subfamily's
                                ' codes.
                                str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_2 & "_a['] href=[']../../../Contenido normativa/" & codigo_hijo_3.Substring(0, 4) & "/" & codigo_hijo_3.Substring(0, 6) & "/" & codigo_hijo_3 & "/['][=]"
                            Else
                                str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_2 & "_a['] href=[']../../../Contenido normativa/" & codigo_hijo_3.Substring(0, 4) & "/" & codigo_hijo_3 & "/['][=]"
                            End If
                        Else
                            str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_2 & "_a['] href=[']../../../Contenido normativa/" & codigo_familia & "/" & codigo_hijo_2 & "/" & codigo_hijo_3 & "/['][=]"
                        End If
                        str_html &= "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                        ' Hover turns both cells of this row red through the ids built from
                        ' idx_hijo_2.
                        str_html &= "[»][»][»][»]onmouseover=[']cod" & idx_hijo_2 & "_a.style.color='red';cod" & idx_hijo_2 & "_b.style.color='red'['][=]"
                        str_html &= "[»][»][»][»]onmouseout=[']cod" & idx_hijo_2 & "_a.style.color='blue';cod" & idx_hijo_2 & "_b.style.color='blue'[']>[=]"
                        str_html &= "[»][»][»]" & codigo_hijo_3 & "</a></td>[=]"
                        str_html &= "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                        If es_intermedio Then
                            If pmt.ExisteConcepto(codigo_hijo_3.Substring(0, 6)) Then
                                str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_2 & "_b['] href=[']../../../Contenido normativa/" & codigo_hijo_3.Substring(0, 4) & "/" & codigo_hijo_3.Substring(0, 6) & "/" & codigo_hijo_3 & "/['][=]"
                            Else
                                str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_2 & "_b['] href=[']../../../Contenido normativa/" & codigo_hijo_3.Substring(0, 4) & "/" & codigo_hijo_3 & "/['][=]"
                            End If
                        Else
                            str_html &= "[»][»][»]<a id=[']cod" & idx_hijo_2 & "_b['] href=[']../../../Contenido normativa/" & codigo_familia & "/" & codigo_hijo_2 & "/" & codigo_hijo_3 & "/['][=]"
                        End If
                        str_html &= "[»][»][»][»]style=[']font-family:arial;color:blue;text-indent:10;font-weight:bold;text-decoration:none['][=]"
                        str_html &= "[»][»][»][»]onmouseover=[']cod" & idx_hijo_2 & "_a.style.color='red';cod" & idx_hijo_2 & "_b.style.color='red'['][=]"
                        str_html &= "[»][»][»][»]onmouseout=[']cod" & idx_hijo_2 & "_a.style.color='blue';cod" & idx_hijo_2 & "_b.style.color='blue'[']>[=]"
                        str_html &= "[»][»][»]" & texto_capitulo_largo & "</a></td>[=]"
                        str_html &= "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                        str_html &= "[»][»][»]" & str_codigo_nt & "</td></tr>[=]"
                    Else
                        str_html &= "[»][»]<td style=[']width:10px;font-family:symbol;font-size:13px[']>·</td>[=]"
                        str_html &= "[»][»]<td style=[']width:75px;font-family:arial;font-size:11px;color:blue;font-weight:bold;text-decoration:none[']>[=]"
                        str_html &= "[»][»][»]" & codigo_hijo_3 & "</td>[=]"
                        str_html &= "[»][»]<td style=[']width:340px;font-family:arial;font-size:11px;text-align:left[']>[=]"
                        str_html &= "[»][»][»]" & texto_capitulo_largo & "</td>[=]"
                        str_html &= "[»][»]<td style=[']font-family:arial;font-size:11px;text-align:left;font-weight:bold[']>[=]"
                        str_html &= "[»][»][»]" & str_codigo_nt & "</td></tr>[=]"
                    End If
                    ' Lets the form process pending messages between rows, so the txtInfo progress
                    ' text appears while the export runs.
                    My.Application.DoEvents()
                Next
                ' Closes the table that holds this subfamily's rows.
                str_html &= "</table>[=]<br>[=]"
            Next
            str_html &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"
            str_html &= "[»]<tr><td style=[']text-align:right[']>[=]"
            str_html &= "[»][»]<a style=[']text-align:right;font-family:arial;font-size:13px;color:red;font-weight:bold;text-decoration:none['][=]"
            str_html &= "[»][»][»]onmouseover=[']atras.style.color='#5577AA'['][=]"
            str_html &= "[»][»][»]onmouseout=[']atras.style.color='red'['][=]"
            ' The back link uses the browser history rather than a fixed path, so it returns to
            ' whichever page opened this one.
            str_html &= "[»][»][»]id=[']atras['] href=[']JavaScript:history.go(-1)[']>Atrás</a>[=]"
            str_html &= "[»][»]</td></tr></table>[=]"
            str_html &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
            str_html &= "[»]<tr><td>&nbsp;</td></tr></table>[=]"
            str_html &= "</body></html>[=]"

            'generar el fichero HTML 
            str_html = str_html.Replace("[»]", vbTab).Replace("[']", """").Replace("[=]", vbCrLf).Replace("[ ]", "&nbsp;")
            ' FileMode.Create creates the file or truncates an existing one to zero length. The
            ' Open that follows therefore writes into an empty file, and no old bytes remain past
            ' the new end.
            fs = New FileStream(fichero_destino, FileMode.Create, FileAccess.Write)
            fs.Close()
            fs = New FileStream(fichero_destino, FileMode.Open, FileAccess.Write)
            ' Code page 1252 is the Windows ANSI code page, and it must stay consistent with the
            ' charset declared in the meta tag.
            sw = New StreamWriter(fs, System.Text.Encoding.GetEncoding(1252))
            sw.Write(str_html)
            ' Closing the StreamWriter flushes it and also closes fs, so the following fs.Close
            ' has no further effect.
            sw.Close()
            fs.Close()
            My.Application.DoEvents()
        Catch ex
            AddLog("modWeb.CrearIndices_NormativaSubfamilia: " & ex.Message)
        End Try
    End Sub

#End Region
#End Region
End Module
