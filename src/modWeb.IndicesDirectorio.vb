' Builds the company directory for one chapter as HTML, either as a complete page written to disk
' or as a fragment string returned to the caller. Both methods read the chapter's rows from the
' empresas table, leaving out rows flagged esCap and ordering by orden. Each consecutive run of
' rows with the same name counts as one company, and all rows with that name are queried again to
' fill five columns: name and sectors, addresses, phones, faxes and web links. Markup is assembled
' with bracketed markers for tab, quote, line break and non-breaking space; the page builder
' expands them before writing with code page 1252, while the fragment builder returns them
' unexpanded. Progress goes to frmMain.txtInfo, DoEvents runs after each row, and exceptions are
' passed to AddLog instead of being raised.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Text

Partial Module modWeb

    ''' <summary>
    ''' The target path is ruta_destino &amp; codigo_capitulo &amp; ".html", so ruta_destino must
    ''' already end with a path separator; for example "out\" and "05" give "out\05.html". Nothing
    ''' is returned, so a failure is visible only through AddLog.
    ''' </summary>
    Public Sub CrearIndices_DirectorioCapitulo(ByRef cnn_empresas As OleDbConnection, ByVal codigo_capitulo As String, ByVal nombre_capitulo As String, ByVal ruta_destino As String)
        Dim cmmTemp As OleDbCommand
        Dim direccion As String, cp As String, municipio As String, telefono As String, fax As String, nombre As String, WEB As String, sector As String
        Dim nombre_ant As String
        Dim dvwFilas As DataView, dvwFilas_empresa As DataView
        Dim fstemp As FileStream
        Dim i As Integer, n As Integer
        Dim orden As Integer
        Dim Html As String, strRS As String, strSQL As String
        Dim ruta_archivo As String
        Dim sw As StreamWriter

        Try
            'Archivo destino:
            ruta_archivo = ruta_destino & codigo_capitulo & ".html"

            ' The page is one string built with markers: [»] becomes a tab, ['] a double quote,
            ' [=] a CRLF and [ ] a non-breaking space, all expanded just before writing.
            ' Attributes use ['] for the HTML quotes and real single quotes for the JavaScript
            ' strings nested inside them.
            Html = ""
            Html &= "<!DOCTYPE html>[=]"
            Html &= "<html>[=]"
            Html &= "<head>[=]"
            Html &= "[»]<meta http-equiv=[']content-type['] content=[']text/html;charset=iso-8859-1[']>[=]"
            Html &= "[»]<title>Directorio de Empresas</title>[=]"
            Html &= "</head>[=]"
            ' The background image path ../img/bgPELVORO.jpg resolves relative to the written
            ' page, so it is found only when an img folder sits one level above the folder that
            ' ruta_destino names.
            Html &= "<body style=[']color:black;background-image:url('../img/bgPELVORO.jpg');width:1024px;margin-left:auto;margin-right:auto[']>[=]"
            Html &= "<br>[=]"
            Html &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
            Html &= "<tr><td style=[']text-align:center;font-family:arial;font-size:15;color:white;font-weight:bold;text-decoration:none[']>[=]"
            Html &= "DIRECTORIO DE EMPRESAS"
            Html &= "</td></tr></table><br>[=]"
            Html &= "<table style=[']margin-left:auto;margin-right:auto;width:90%;background:#114477[']>[=]"
            Html &= "<tr><td style=[']width:25px;text-align:center[']></td>[=]"
            Html &= "<td style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none[']>" & codigo_capitulo & "[ ]" & nombre_capitulo & "[=]"
            Html &= "</td></tr></table><br>[=]"
            ' The column table has nine cells per row: five content columns with a 1px black
            ' separator cell between each pair. That is why the spacer and separator rows use
            ' colspan 9, and adding a column means changing both the cell count and every colspan.
            Html &= "<table style=[']margin-left:auto;margin-right:auto;border:0px;padding:0px;border-spacing:0px;width:88%[']>[=]"
            Html &= "<tr style=[']vertical-align:middle[']>[=]"
            Html &= "<td style=[']width:300px;text-align:center;background:#678acd[']>[=]"
            Html &= "<span style=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            Html &= "EMPRESA [ ][ ] / [ ][ ] SECTOR[=]"
            Html &= "</span></td>[=]"
            Html &= "<td style=[']width:1px;background:black[']></td>[=]"
            Html &= "<td style=[']width:300px;text-align:center;background:#678acd[']>[=]"
            Html &= "<span STYLE=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            Html &= "DIRECCIÓN[=]"
            Html &= "</span></td>"
            Html &= "<td style=[']width:1px;background:black[']></td>[=]"
            Html &= "<td style=[']width:80px;text-align:center;background:#678acd[']>[=]"
            Html &= "<span STYLE=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            Html &= "TELÉFONO[=]"
            Html &= "</span></td>"
            Html &= "<td style=[']width:1px;background:black[']></td>[=]"
            Html &= "<td style=[']width:80px;text-align:center;background:#678acd[']>[=]"
            Html &= "<span style=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            Html &= "FAX[=]"
            Html &= "</span></td>"
            Html &= "<td style=[']width:1px;background:black[']></td>[=]"
            Html &= "<td width=[']*['] style=[']text-align:center;background:#678acd[']>[=]"
            Html &= "<span style=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            Html &= "WEB[=]"
            Html &= "</span></td></tr><tr><td colspan=[']9[']>&nbsp;</td></tr>[=]"

            Html &= "[»]<tr style=[']vertical-align:top;background:black;height:1px[']><td colspan=[']9[']></td></tr>[=]"

            ' Grouping below merges only consecutive rows with the same name, so the ORDER BY
            ' orden is what keeps a company's rows together. OleDb binds ? parameters by position,
            ' not by name, so the AddWithValue calls must stay in the same order as the
            ' placeholders.
            strSQL = "SELECT * FROM empresas WHERE [capitulo]=? AND [esCap]=False ORDER BY orden"

            cmmTemp = New OleDbCommand(strSQL, cnn_empresas)
            cmmTemp.Parameters.AddWithValue("@capitulo", If(codigo_capitulo, ""))
            Dim adpDataAdapter As New OleDbDataAdapter(cmmTemp)
            Dim rstCapitulos As New DataSet
            ' Fill opens the connection itself when it is closed and returns it to its previous
            ' state afterwards, so the caller may pass the connection either open or closed.
            adpDataAdapter.Fill(rstCapitulos, "empresas_capitulo")
            dvwFilas = New DataView(rstCapitulos.Tables("empresas_capitulo"))

            nombre_ant = ""
            ' Every chapter row is visited, but only the first row of each run of equal names
            ' produces output; the other rows of the run are covered by the per-name query below.
            For i = 0 To dvwFilas.Count - 1
                nombre = dvwFilas.Item(i)("nombre").ToString
                ' Names may carry [=] as a line-break marker. It is removed here only for the
                ' comparison, so "A[=]B" followed by "AB" counts as one company. The display line
                ' and the per-name query both use the first row's raw nombre.
                strRS = nombre.Replace("[=]", "")
                If nombre_ant <> strRS Then
                    nombre_ant = strRS
                    ' orden comes from the run's first row and fixes the ids of the row and of its
                    ' name span. With Option Strict Off this is an implicit conversion to Integer,
                    ' so a null orden throws, and the Catch then logs it and ends the whole page.
                    orden = dvwFilas.Item(i)("orden")
                    ' Shows the chapter code and company name on the main form while the page is
                    ' built; the DoEvents at the end of each iteration lets the form repaint.
                    frmMain.txtInfo.Text = codigo_capitulo & "." & nombre_ant
                    ' The ids join the chapter code and the group's first orden with no separator.
                    ' For example, "05" and 12 give "0512", "0512name" and "0512link". The
                    ' hover handlers below find the span by its id, and the click opens the
                    ' row's first anchor.
                    Html &= "[»]<tr style=[']cursor:pointer;vertical-align:top['] id=[']" & codigo_capitulo & orden & "['][=]"
                    Html &= "[»][»]onclick=[']javascript:window.open(this.getElementsByTagName('a')[0].href, '_blank')['][=]"
                    Html &= "[»][»]onmouseover=[']this.style.background='#c5dae1';document.getElementById('" & codigo_capitulo & orden & "name').style.color='red'['][=]"
                    Html &= "[»][»]onmouseout=[']this.style.background='';document.getElementById('" & codigo_capitulo & orden & "name').style.color='#114477'[']>[=]"

                    Html &= "[»][»]<td style=[']width:300px[']>[=]"
                    Html &= "[»][»][»]<span id=[']" & codigo_capitulo & orden & "name['][=]"
                    Html &= "[»][»][»][»]style=[']font-family:arial;font-weight:bold;font-size:12px;color:#114477;text-decoration:none;text-indent:15[']>[=]"
                    ' Each [=] in the name becomes a break followed by seven non-breaking spaces,
                    ' so the continuation lines are indented under the first line.
                    Html &= "[»][»][»][»]" & nombre.Replace("[=]", "<BR>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;") & "[=]"
                    Html &= "[»][»][»]</span>[=]"
                    Html &= "[»][»][»]<br>[=]"

                    'Abrir las filas "empresa":
                    strSQL = "SELECT * FROM empresas WHERE [capitulo]=? AND [nombre]=? ORDER BY orden"
                    ' This query fetches every row of the chapter with the exact, unstripped name,
                    ' ordered by orden, and those sub-rows feed all five columns of the company's
                    ' table row. Unlike the first query, it has no esCap condition.
                    cmmTemp = New OleDbCommand(strSQL, cnn_empresas)
                    cmmTemp.Parameters.AddWithValue("@capitulo", If(codigo_capitulo, ""))
                    cmmTemp.Parameters.AddWithValue("@nombre", nombre)
                    Dim adpDataAdapter_empresa As New OleDbDataAdapter(cmmTemp)
                    ' Fill adds rows to the filas_empresa table of the same DataSet, creating that
                    ' table on the first company. The Clear at the end of the group is what stops
                    ' the next company from also showing this company's rows.
                    adpDataAdapter_empresa.Fill(rstCapitulos, "filas_empresa")
                    dvwFilas_empresa = New DataView(rstCapitulos.Tables("filas_empresa"))

                    '###################
                    '##### columna 1 ###
                    '###################
                    For n = 0 To dvwFilas_empresa.Count - 1
                        'SECTOR
                        sector = dvwFilas_empresa.Item(n)("sector").ToString
                        ' Each non-empty sector is written as its own indented line under the
                        ' name, and a [=] inside a sector breaks the line with a nine-space
                        ' indent.
                        If sector <> "" Then
                            Html &= "[»][»][»]<span style=[']font-family:arial;font-size:12px;color:#114477;text-decoration:none;margin-left:30px[']>[=]"
                            Html &= "[»][»][»][»]" & sector.Replace("[=]", "<br>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;") & "<br>[=]"
                            Html &= "[»][»][»]</span>[=]"
                        End If
                    Next n
                    Html &= "[»][»]</td>[=]"

                    Html &= "[»][»]<td style=[']width:1px[']></td>[=]"

                    '###################
                    '##### columna 2 ###
                    '###################
                    Html &= "[»][»]<td style=[']width:300px;text-align:left[']>[=]"
                    Html &= "[»][»][»]<span style=[']font-family:arial;font-size:12px;color:#114477;text-decoration:none[']>[=]"
                    ' Each sub-row with an address takes two lines here: the street, then cp and
                    ' municipio joined by a non-breaking space. A sub-row with an empty direccion
                    ' writes nothing, so its cp and municipio are not shown either.
                    For n = 0 To dvwFilas_empresa.Count - 1
                        'DIRECCION
                        direccion = dvwFilas_empresa.Item(n)("direccion").ToString
                        ' cp goes through Format5N for every sub-row, although it is shown only
                        ' when direccion is filled.
                        cp = Format5N(dvwFilas_empresa.Item(n)("cp").ToString)
                        municipio = dvwFilas_empresa.Item(n)("municipio").ToString
                        If direccion <> "" Then
                            Html &= "[»][»][»][»]" & direccion & "<br>[=]"
                            Html &= "[»][»][»][»]" & cp & "&nbsp;" & municipio & "<br>[=]"
                        End If
                    Next n
                    Html &= "[»][»][»]</span>[=]" 'direccion
                    Html &= "[»][»]</td>[=]"

                    Html &= "[»][»]<td style=[']width:1px[']></td>[=]"

                    '###################
                    '##### columna 3 ###
                    '###################
                    Html &= "[»][»]<td style=[']width:80px;text-align:center['] nowrap>[=]"
                    Html &= "[»][»][»]<span style=[']font-family:arial;font-size:12px;color:#114477;text-decoration:none[']>[=]"
                    n = 0
                    ' Phones are spaced to line up with the two-line addresses: after each
                    ' sub-row, an extra blank line is added when the next sub-row has an address.
                    ' For two sub-rows that both have an address and a phone, this writes phone1,
                    ' a blank line, then phone2, so phone2 sits level with the second street line.
                    Do While n < dvwFilas_empresa.Count
                        'TELEFONO
                        telefono = dvwFilas_empresa.Item(n)("telefono").ToString
                        If telefono <> "" Then
                            Html &= "[»][»][»][»]" & telefono & "<br>[=]"
                        End If
                        n += 1
                        If n < dvwFilas_empresa.Count Then
                            direccion = dvwFilas_empresa.Item(n)("direccion").ToString
                            If direccion <> "" Then
                                Html &= "[»][»][»][»]<br>[=]"
                            End If
                        End If
                    Loop
                    Html &= "[»][»][»]</span>[=]" 'telefono
                    Html &= "[»][»]</td>[=]"

                    Html &= "[»][»]<td style=[']width:1px[']></td>[=]"

                    '###################
                    '##### columna 4 ###
                    '###################
                    Html &= "[»][»]<td style=[']width:80px;text-align:center['] nowrap>[=]"
                    Html &= "[»][»][»]<span style=[']font-family:arial;font-size:12px;color:#114477;text-decoration:none[']>[=]"
                    n = 0
                    ' Faxes follow the same spacing rule as the phone column, so this column stays
                    ' in step with both the phone and address columns.
                    Do While n < dvwFilas_empresa.Count
                        'FAX
                        fax = dvwFilas_empresa.Item(n)("fax").ToString
                        If fax <> "" Then
                            Html &= "[»][»][»][»]" & fax & "<br>[=]"
                        End If
                        n += 1
                        If n < dvwFilas_empresa.Count Then
                            direccion = dvwFilas_empresa.Item(n)("direccion").ToString
                            If direccion <> "" Then
                                Html &= "[»][»][»][»]<br>[=]"
                            End If
                        End If
                    Loop
                    Html &= "[»][»][»]</span>[=]" 'fax
                    Html &= "[»][»]</td>[=]"

                    Html &= "[»][»]<td style=[']width:1px[']></td>[=]"

                    '###################
                    '##### columna 5 ###
                    '###################
                    Html &= "[»][»]<td width=[']*['] style=[']text-align:right[']>[=]"
                    ' Each sub-row with a web value adds an anchor that has no link text, followed
                    ' by a visible italic span showing the address. The row's onclick opens the
                    ' first such anchor.
                    For n = 0 To dvwFilas_empresa.Count - 1
                        WEB = dvwFilas_empresa.Item(n)("web").ToString
                        ' orden is overwritten with each sub-row's value. The row's onclick opens
                        ' the first anchor written here, whichever sub-row it belongs to.
                        orden = dvwFilas_empresa.Item(n)("orden")
                        If WEB <> "" Then
                            Html &= "[»][»][»]<a id=[']" & codigo_capitulo & orden & "link['] href=[']http://" & WEB & "['] target=[']_blank[']></a>[=]"
                            Html &= "[»][»][»]<span style=[']font-style:italic;font-family:arial;font-size:12px;color:#114477;text-decoration:none['][=]"
                            Html &= "[»][»][»][»]onmouseover=[']this.style.color='red'['][=]"
                            Html &= "[»][»][»][»]onmouseout=[']this.style.color='#114477'[']>[=]"
                            Html &= "[»][»][»][»][»]" & WEB & "[=]"
                            Html &= "[»][»][»]</span>[=]" 'WEB
                            Html &= "[»][»][»]<br>[=]"
                        End If
                    Next n
                    Html &= "[»][»]</td>[=]"

                    ' Ends the company's row and adds a 1px black separator row that spans all
                    ' nine cells.
                    Html &= "[»]</tr>[=]" 'Final de la fila de cada capítulo.
                    Html &= "[»]<tr style=[']vertical-align:top;background:black;height:1px[']><td colspan=[']9[']></td></tr>[=]"

                    'Vaciar la tabla de la captura de empresas del capítulo:
                    rstCapitulos.Tables("filas_empresa").Clear()
                End If
                ' DoEvents runs for every chapter row, including rows skipped as part of a run, so
                ' the form stays responsive through long chapters.
                My.Application.DoEvents()
            Next

            ' Closes the column table opened before the loop. A chapter with no rows still gets
            ' the headers and the single separator row.
            Html &= "</table><br>[=]"

            '########################################
            '##### fila vacia y "ATRAS" #############
            '########################################
            Html &= "<table style=[']margin-left:auto;margin-right:auto;width:95%[']>[=]"
            Html &= "[»]<tr><td style=[']text-align:right[']>[=]"
            Html &= "[»][»]<a style=[']text-align:right;font-family:arial;font-size:13px;color:red;font-weight:bold;text-decoration:none['][=]"
            Html &= "[»][»][»]onmouseover=[']atras.style.color='#5577AA'['][=]"
            Html &= "[»][»][»]onmouseout=[']atras.style.color='red'['][=]"
            ' The Atrás link returns to the previous page through history.go(-1). Its hover
            ' handlers reach the link through its id atras.
            Html &= "[»][»][»]id=[']atras['] href=[']JavaScript:history.go(-1)[']>Atrás</a>[=]"
            Html &= "[»][»]</td></tr></table>[=]"
            Html &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
            Html &= "[»]<tr><td>&nbsp;</td></tr></table>[=]"
            Html &= "</body></html>[=]"

            ' Expansion runs over the finished page, so marker text that comes from database
            ' fields is expanded too; for example, a [ ] inside a direccion becomes a non-breaking
            ' space, and a [=] inside it becomes a CRLF rather than a visible break.
            Html = Html.Replace("[»]", vbTab)
            Html = Html.Replace("[']", ControlChars.Quote)
            Html = Html.Replace("[=]", vbCrLf)
            Html = Html.Replace("[ ]", "&nbsp;")

            ' FileMode.Create creates the file or truncates an existing one to zero length. The
            ' reopen with FileMode.Open then writes from the start, so no bytes of a longer
            ' earlier page remain after the new content.
            fstemp = New FileStream(ruta_archivo, FileMode.Create, FileAccess.Write)
            'Siempre cierro el archivo ANTES de guardarlo en la ruta!!!
            fstemp.Close()

            fstemp = New FileStream(ruta_archivo, FileMode.Open, FileAccess.Write)
            ' Code page 1252 (Windows ANSI) agrees with the iso-8859-1 the page declares, so
            ' accented text such as DIRECCIÓN shows correctly.
            sw = New StreamWriter(fstemp, (Encoding.GetEncoding(1252)))
            ' Closing the writer flushes its buffered text to the file and, by default, also
            ' closes fstemp.
            sw.Write(Html)
            sw.Close()
            fstemp.Close()

        Catch ex As Exception
            ' Any failure, whether in the queries, a field conversion or the file write, ends here
            ' with a single log line. A failure before the file is created leaves any earlier page
            ' for the chapter as it was.
            AddLog("modWeb.CrearIndices_DirectorioCapitulo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the same directory table as the page builder, but as a fragment: the chapter banner,
    ''' the column headers and the company rows, with no html, head or body wrapper and no back
    ''' link. The [»], ['], [=] and [ ] markers are left unexpanded in the result.
    ''' </summary>
    Public Function CrearIndices_EmpresasCapitulo(ByRef cnn_empresas As OleDbConnection, ByVal codigo_capitulo As String, ByVal nombre_capitulo As String) As String
        Dim cmmTemp As OleDbCommand
        Dim direccion As String, municipio As String, cp As String, telefono As String, fax As String, nombre As String, WEB As String, sector As String
        Dim nombre_ant As String, strNombre As String
        Dim dvwFilas As DataView, dvwFilas_empresa As DataView
        Dim i As Integer, n As Integer
        Dim orden As Integer
        Dim Html As String, strRS As String, strSQL As String

        Try
            '########################################
            '##### FILA TITULO CAPITULO #############
            '########################################
            strRS = ""
            ' strRS accumulates the fragment that is returned, while Html collects only the
            ' company rows; the two are joined after the loop.
            strRS &= "<table style=[']margin-left:auto;margin-right:auto;width:90%;background:#114477[']>[=]"
            strRS &= "<tr><td style=[']width:25px;text-align:center[']></td>[=]"
            strRS &= "<td style=[']font-family:arial;font-size:15px;color:white;font-weight:bold;text-decoration:none[']>" & codigo_capitulo & "[ ]" & nombre_capitulo & "[=]"
            strRS &= "</td></tr></table><br>[=]"

            '#################################################
            '#################################################
            '### CABECERAS DEL RESTO DE LA TABLA PRINCIPAL ###
            '### (las cabeceras están justo debajo del título
            '### y no encima de cada conjunto/capítulo)    ###
            '#################################################
            '#################################################
            strRS &= "<table style=[']margin-left:auto;margin-right:auto;border:0px;padding:0px;border-spacing:0px;width:88%[']>[=]"
            strRS &= "<tr style=[']vertical-align:middle[']>[=]"
            strRS &= "<td style=[']width:300px;text-align:center;background:#678acd[']>[=]"
            strRS &= "<span style=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            strRS &= "EMPRESA [ ][ ] / [ ][ ] SECTOR[=]"
            strRS &= "</span></td>[=]"
            strRS &= "<td style=[']width:1px;background:black[']></td>[=]"
            strRS &= "<td style=[']width:300px;text-align:center;background:#678acd[']>[=]"
            strRS &= "<span STYLE=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            strRS &= "DIRECCIÓN[=]"
            strRS &= "</span></td>"
            strRS &= "<td style=[']width:1px;background:black[']></td>[=]"
            strRS &= "<td style=[']width:80px;text-align:center;background:#678acd[']>[=]"
            strRS &= "<span STYLE=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            strRS &= "TELÉFONO[=]"
            strRS &= "</span></td>"
            strRS &= "<td style=[']width:1px;background:black[']></td>[=]"
            strRS &= "<td style=[']width:80px;text-align:center;background:#678acd[']>[=]"
            strRS &= "<span style=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            strRS &= "FAX[=]"
            strRS &= "</span></td>"
            strRS &= "<td style=[']width:1px;background:black[']></td>[=]"
            strRS &= "<td width=[']*['] style=[']text-align:center;background:#678acd[']>[=]"
            strRS &= "<span style=[']font-family:arial;font-size:11px;color:white;font-weight:bold;text-decoration:none[']>[=]"
            strRS &= "WEB[=]"
            strRS &= "</span></td></tr><tr><td colspan=[']9[']>&nbsp;</td></tr>[=]"

            Html = ""

            ' The first separator row goes into Html rather than strRS, so it falls between the
            ' header's spacer row and the first company.
            Html &= "[»]<tr style=[']vertical-align:top;background:black;height:1px[']><td colspan=[']9[']></td></tr>[=]"

            ' This is the same query and parameter order as the page builder: esCap rows are
            ' skipped, and ordering by orden keeps same-name rows adjacent for the grouping below.
            strSQL = "SELECT * FROM empresas WHERE [capitulo]=? AND [esCap]=False ORDER BY orden"

            cmmTemp = New OleDbCommand(strSQL, cnn_empresas)
            cmmTemp.Parameters.AddWithValue("@capitulo", If(codigo_capitulo, ""))
            Dim adpDataAdapter As New OleDbDataAdapter(cmmTemp)
            Dim rstCapitulos As New DataSet
            adpDataAdapter.Fill(rstCapitulos, "empresas_capitulo")
            dvwFilas = New DataView(rstCapitulos.Tables("empresas_capitulo"))

            nombre_ant = ""
            For i = 0 To dvwFilas.Count - 1
                nombre = dvwFilas.Item(i)("nombre").ToString
                ' strNombre holds the name with its [=] markers removed. Only this stripped form
                ' decides whether a new company starts, while the raw nombre is displayed and
                ' bound in the per-name query.
                strNombre = nombre.Replace("[=]", "")
                If nombre_ant <> strNombre Then
                    nombre_ant = strNombre
                    ' The ids of the row and of its name span come from the run's first orden. The
                    ' hover handlers must build the same codigo_capitulo & orden text, so "07" and
                    ' 3 give "073" and "073name".
                    orden = dvwFilas.Item(i)("orden")
                    frmMain.txtInfo.Text = codigo_capitulo & "." & nombre_ant
                    Html &= "[»]<tr style=[']cursor:pointer;vertical-align:top['] id=[']" & codigo_capitulo & orden & "['][=]"
                    Html &= "[»][»]onclick=[']javascript:window.open(this.getElementsByTagName('a')[0].href, '_blank')['][=]"
                    Html &= "[»][»]onmouseover=[']this.style.background='#c5dae1';document.getElementById('" & codigo_capitulo & orden & "name').style.color='red'['][=]"
                    Html &= "[»][»]onmouseout=[']this.style.background='';document.getElementById('" & codigo_capitulo & orden & "name').style.color='#114477'[']>[=]"

                    Html &= "[»][»]<td style=[']width:300px[']>[=]"
                    Html &= "[»][»][»]<span id=[']" & codigo_capitulo & orden & "name['][=]"
                    Html &= "[»][»][»][»]style=[']font-family:arial;font-weight:bold;font-size:12px;color:#114477;text-decoration:none;text-indent:15[']>[=]"
                    Html &= "[»][»][»][»]" & nombre.Replace("[=]", "<br>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;") & "[=]"
                    Html &= "[»][»][»]</span>[=]"
                    Html &= "[»][»][»]<br>[=]"

                    'Abrir las filas "empresa":
                    strSQL = "SELECT * FROM empresas WHERE [capitulo]=? AND [nombre]=? ORDER BY orden"
                    cmmTemp = New OleDbCommand(strSQL, cnn_empresas)
                    cmmTemp.Parameters.AddWithValue("@capitulo", If(codigo_capitulo, ""))
                    cmmTemp.Parameters.AddWithValue("@nombre", nombre)
                    Dim adpDataAdapter_empresa As New OleDbDataAdapter(cmmTemp)
                    ' Fill adds rows to filas_empresa here, and the Clear before End If empties
                    ' that table again so the next company starts with none.
                    adpDataAdapter_empresa.Fill(rstCapitulos, "filas_empresa")
                    dvwFilas_empresa = New DataView(rstCapitulos.Tables("filas_empresa"))

                    '###################
                    '##### columna 1 ###
                    '###################
                    For n = 0 To dvwFilas_empresa.Count - 1
                        'SECTOR
                        sector = dvwFilas_empresa.Item(n)("sector").ToString
                        If sector <> "" Then
                            Html &= "[»][»][»]<span style=[']font-family:arial;font-size:12px;color:#114477;text-decoration:none;margin-left:30px[']>[=]"
                            Html &= "[»][»][»][»]" & sector.Replace("[=]", "<br>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;") & "<br>[=]"
                            Html &= "[»][»][»]</span>[=]"
                        End If
                    Next n
                    Html &= "[»][»]</td>[=]"
                    Html &= "[»][»]<td style=[']width:1px[']></td>[=]"

                    '###################
                    '##### columna 2 ###
                    '###################
                    Html &= "[»][»]<td style=[']width:300px;text-align:left[']>[=]"
                    Html &= "[»][»][»]<span style=[']font-family:arial;font-size:12px;color:#114477;text-decoration:none[']>[=]"
                    For n = 0 To dvwFilas_empresa.Count - 1
                        'DIRECCION
                        direccion = dvwFilas_empresa.Item(n)("direccion").ToString
                        cp = Format5N(dvwFilas_empresa.Item(n)("cp").ToString)
                        municipio = dvwFilas_empresa.Item(n)("municipio").ToString
                        If direccion <> "" Then
                            Html &= "[»][»][»][»]" & direccion & "<br>[=]"
                            Html &= "[»][»][»][»]" & cp & "&nbsp;" & municipio & "<br>[=]"
                        End If
                    Next n
                    Html &= "[»][»][»]</span>[=]"
                    Html &= "[»][»]</td>[=]"

                    Html &= "[»][»]<td style=[']width:1px[']></td>[=]"

                    '###################
                    '##### columna 3 ###
                    '###################
                    Html &= "[»][»]<td style=[']width:80px;text-align:center['] nowrap>[=]"
                    Html &= "[»][»][»]<span style=[']font-family:arial;font-size:12px;color:#114477;text-decoration:none[']>[=]"
                    n = 0
                    ' A blank line follows a phone whenever the next sub-row has an address, which
                    ' keeps each phone level with its two-line address in the neighbouring column.
                    Do While n < dvwFilas_empresa.Count
                        'TELEFONO
                        telefono = dvwFilas_empresa.Item(n)("telefono").ToString
                        If telefono <> "" Then Html &= "[»][»][»][»]" & telefono & "<BR>[=]"
                        n += 1
                        If n < dvwFilas_empresa.Count Then
                            direccion = dvwFilas_empresa.Item(n)("direccion").ToString
                            If direccion <> "" Then Html &= "[»][»][»][»]<br>[=]"
                        End If
                    Loop
                    Html &= "[»][»][»]</span>[=]"
                    Html &= "[»][»]</td>[=]"
                    Html &= "[»][»]<td style=[']width:1px[']></td>[=]"

                    '###################
                    '##### columna 4 ###
                    '###################
                    Html &= "[»][»]<td style=[']width:80px;text-align:center['] nowrap>[=]"
                    Html &= "[»][»][»]<span style=[']font-family:arial;font-size:12px;color:#114477;text-decoration:none[']>[=]"
                    n = 0
                    ' Faxes use the same spacing rule as phones, keeping this column aligned with
                    ' the phone and address columns.
                    Do While n < dvwFilas_empresa.Count
                        'FAX
                        fax = dvwFilas_empresa.Item(n)("fax").ToString
                        If fax <> "" Then Html &= "[»][»][»][»]" & fax & "<br>[=]"
                        n += 1
                        If n < dvwFilas_empresa.Count Then
                            direccion = dvwFilas_empresa.Item(n)("direccion").ToString
                            If direccion <> "" Then Html &= "[»][»][»][»]<br>[=]"
                        End If
                    Loop
                    Html &= "[»][»][»]</span>[=]"
                    Html &= "[»][»]</td>[=]"

                    Html &= "[»][»]<td style=[']width:1px[']></td>[=]"

                    '###################
                    '##### columna 5 ###
                    '###################
                    Html &= "[»][»]<td width=[']*['] style=[']text-align:right[']>[=]"
                    For n = 0 To dvwFilas_empresa.Count - 1
                        WEB = dvwFilas_empresa.Item(n)("web").ToString
                        ' orden now takes each sub-row's value, so each link id names its own
                        ' sub-row. The row's onclick still opens the first anchor written in this
                        ' cell.
                        orden = dvwFilas_empresa.Item(n)("orden")
                        If WEB <> "" Then
                            Html &= "[»][»][»]<a id=[']" & codigo_capitulo & orden & "link['] href=[']http://" & WEB & "['] target=[']_blank[']></a>[=]"
                            Html &= "[»][»][»]<span style=[']font-style:italic;font-family:arial;font-size:12px;color:#114477;text-decoration:none['][=]"
                            Html &= "[»][»][»][»]onmouseover=[']this.style.color='red'['][=]"
                            Html &= "[»][»][»][»]onmouseout=[']this.style.color='#114477'[']>[=]"
                            Html &= "[»][»][»][»][»]" & WEB & "[=]"
                            Html &= "[»][»][»]</span>[=]" 'WEB
                            Html &= "[»][»][»]<br>[=]"
                        End If
                    Next n
                    Html &= "[»][»]</td>[=]"

                    Html &= "[»]</tr>[=]" 'Final de la fila de cada capítulo.
                    Html &= "[»]<tr style=[']vertical-align:top;background:black;height:1px[']><td colspan=[']9[']></td></tr>[=]"

                    'Vaciar la tabla de la captura de empresas del capítulo:
                    rstCapitulos.Tables("filas_empresa").Clear()
                End If
                My.Application.DoEvents()
            Next

            '########################################
            '##### FINAL DE LA FILA DEL CAPÍTULO ####
            '########################################
            strRS &= Html & "</table>[=]"

            '########################################
            '##### fila vacia #######################
            '########################################
            strRS &= "<br>[=]"
            strRS &= "<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
            ' The trailing black bar and breaks separate this chapter's block from whatever the
            ' caller places after it.
            strRS &= "<tr><td>&nbsp;</td></tr></table>[=]<br>[=]"

            ' Assigning to the function name sets the return value; the fragment still holds the
            ' unexpanded markers.
            CrearIndices_EmpresasCapitulo = strRS

        Catch ex As Exception
            AddLog("modWeb.EmpresasCapitulo: " & ex.Message)
            ' On failure the caller gets an empty string rather than a partial fragment, so a
            ' failed chapter contributes no output. The log line is prefixed
            ' modWeb.EmpresasCapitulo, which differs from the method's name.
            CrearIndices_EmpresasCapitulo = ""
        End Try
    End Function

End Module
