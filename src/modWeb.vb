' Turns one catalogue of the open database into a SQL script of DELETE and INSERT statements for
' web tables prefixed by the catalogue code, and copies its image, thumbnail and attachment files
' beside the script. ActualizarCatalogo first splits large catalogues into code masks by calling
' itself, and only masks that match no split rule write a file. Each file clears the mask's old
' rows, then for each concept writes search-word rows, the concept row, file rows and
' decomposition rows, reading the source through pmt and pmt.cnn. Ids are shifted by a
' per-catalogue offset, and EscaparLiteralSQL escapes most text values.
Partial Module modWeb

    ''' <summary>
    ''' codigo_catalogo is both the catalogue and the web table prefix. mascara is an SQL LIKE
    ''' pattern on concept codes (for SNU, a resumen value instead), and an empty mask means the
    ''' whole catalogue. indexar also rebuilds the _Busqueda word index. Calls that split into
    ''' sub-masks return without writing, and every leaf call writes its own file, so one top-level
    ''' call can leave many .sql files in the same dated folder.
    ''' </summary>
    Public Sub ActualizarCatalogo(ByVal codigo_catalogo As String, ByVal mascara As String, ByVal indexar As Boolean)

        Dim sql As String

        ' Splitting rules for AAA. Each branch ends with Exit Sub, so a mask handled here never
        ' reaches the file code, while a mask matched by no branch, such as U03%, falls through
        ' and is written. Trace: D% calls D0%..D5%; D1% calls D16% only if concept D16 exists;
        ' D16% calls D16A%, which calls D16AB% only if D16AB exists; D16AB% matches no branch, so
        ' it is written.
        If codigo_catalogo = "AAA" Then
            ' With no mask, AAA is rebuilt as six pieces: codes starting with a literal percent
            ' sign ([%] is the bracket form of a literal %), the code U%10, codes starting with A,
            ' the single-character codes matched by [UAD], and the U and D families, which split
            ' further below.
            If mascara = "" Then
                ActualizarCatalogo(codigo_catalogo, "[%]%", indexar)
                ActualizarCatalogo(codigo_catalogo, "U[%]10", indexar)
                ActualizarCatalogo(codigo_catalogo, "A%", indexar)
                ActualizarCatalogo(codigo_catalogo, "[UAD]", indexar)
                ActualizarCatalogo(codigo_catalogo, "U%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D%", indexar)
                Exit Sub
            End If
            ' U% splits into U0%..U5% without checking existence, and each of those is caught by
            ' its own branch below and splits again.
            If mascara = "U%" Then
                For i As Integer = 0 To 5
                    ActualizarCatalogo(codigo_catalogo, "U" & i & "%", indexar)
                Next
                Exit Sub
            End If
            ' Second level: U00%..U09% are tried, but a sub-mask is processed only when the
            ' two-character prefix is itself a concept, so gaps in the numbering produce no files.
            If mascara = "U0%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("U0" & i) Then ActualizarCatalogo(codigo_catalogo, "U0" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "U1%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("U1" & i) Then ActualizarCatalogo(codigo_catalogo, "U1" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "U2%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("U2" & i) Then ActualizarCatalogo(codigo_catalogo, "U2" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "U3%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("U3" & i) Then ActualizarCatalogo(codigo_catalogo, "U3" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "U4%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("U4" & i) Then ActualizarCatalogo(codigo_catalogo, "U4" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "U5%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("U5" & i) Then ActualizarCatalogo(codigo_catalogo, "U5" & i & "%", indexar)
                Next
                Exit Sub
            End If
            ' The D family mirrors U: six unchecked first-level masks, then ten checked
            ' second-level masks per digit.
            If mascara = "D%" Then
                For i As Integer = 0 To 5
                    ActualizarCatalogo(codigo_catalogo, "D" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "D0%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("D0" & i) Then ActualizarCatalogo(codigo_catalogo, "D0" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "D1%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("D1" & i) Then ActualizarCatalogo(codigo_catalogo, "D1" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "D2%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("D2" & i) Then ActualizarCatalogo(codigo_catalogo, "D2" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "D3%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("D3" & i) Then ActualizarCatalogo(codigo_catalogo, "D3" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "D4%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("D4" & i) Then ActualizarCatalogo(codigo_catalogo, "D4" & i & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "D5%" Then
                For i As Integer = 0 To 9
                    If pmt.ExisteConcepto("D5" & i) Then ActualizarCatalogo(codigo_catalogo, "D5" & i & "%", indexar)
                Next
                Exit Sub
            End If
            ' Third-level split by letter: Chr(65 + i) for i = 0 to 25 gives A to Z, so D04%
            ' becomes D04A%..D04Z%, again only for prefixes that exist as concepts. D16A%,
            ' D16.E1.C%, D27% and D43% split the same way.
            If mascara = "D04%" Then
                For i As Integer = 0 To 25
                    If pmt.ExisteConcepto("D04" & Chr(65 + i)) Then ActualizarCatalogo(codigo_catalogo, "D04" & Chr(65 + i) & "%", indexar)
                Next
                Exit Sub
            End If
            ' D16% is split into a fixed list instead of by digit. D16A% is split further below,
            ' D16AK% and D16D% are written directly, and D16.E% is split into fixed dotted
            ' sub-masks.
            If mascara = "D16%" Then
                ActualizarCatalogo(codigo_catalogo, "D16A%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16AK%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16D%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16.E%", indexar)
                Exit Sub
            End If
            If mascara = "D16A%" Then
                For i As Integer = 0 To 25
                    If pmt.ExisteConcepto("D16A" & Chr(65 + i)) Then ActualizarCatalogo(codigo_catalogo, "D16A" & Chr(65 + i) & "%", indexar)
                Next
                Exit Sub
            End If
            ' Dotted codes are listed by hand, and of these only D16.E1.C% is split further, by
            ' letter; the rest are written as they are.
            If mascara = "D16.E%" Then
                ActualizarCatalogo(codigo_catalogo, "D16.E1.C%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16.E1.H%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16.E1.P%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16.E1.W%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16.E1.X%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16.E1.Y%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16.E2.%", indexar)
                ActualizarCatalogo(codigo_catalogo, "D16.E4.%", indexar)
                Exit Sub
            End If
            If mascara = "D16.E1.C%" Then
                For i As Integer = 0 To 25
                    If pmt.ExisteConcepto("D16.E1.C" & Chr(65 + i)) Then ActualizarCatalogo(codigo_catalogo, "D16.E1.C" & Chr(65 + i) & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "D27%" Then
                For i As Integer = 0 To 25
                    If pmt.ExisteConcepto("D27" & Chr(65 + i)) Then ActualizarCatalogo(codigo_catalogo, "D27" & Chr(65 + i) & "%", indexar)
                Next
                Exit Sub
            End If
            If mascara = "D43%" Then
                For i As Integer = 0 To 25
                    If pmt.ExisteConcepto("D43" & Chr(65 + i)) Then ActualizarCatalogo(codigo_catalogo, "D43" & Chr(65 + i) & "%", indexar)
                Next
                Exit Sub
            End If
        End If
        ' KCO with no mask is split into six FP-prefixed masks, which match no further rule and
        ' are written directly. Any other catalogue, or KCO with a mask, goes straight to file
        ' generation.
        If codigo_catalogo = "KCO" Then
            If mascara = "" Then
                ActualizarCatalogo(codigo_catalogo, "FP0%", indexar)
                ActualizarCatalogo(codigo_catalogo, "FP1%", indexar)
                ActualizarCatalogo(codigo_catalogo, "FP2%", indexar)
                ActualizarCatalogo(codigo_catalogo, "FP3%", indexar)
                ActualizarCatalogo(codigo_catalogo, "FP4%", indexar)
                ActualizarCatalogo(codigo_catalogo, "FP5%", indexar)
                Exit Sub
            End If
        End If

        Dim fecha_actual As String = Now.ToString("yyyyMMdd")
        Dim ruta_update As String = pmt.rutaDirectorio & "\updates\" & fecha_actual & "\" & codigo_catalogo & "\"
        CrearCarpeta(ruta_update)
        Dim nombre_archivo_update As String
        If mascara = "" Then
            nombre_archivo_update = ruta_update & "update_" & pmt.titulo & ".sql"
        Else
            nombre_archivo_update = ruta_update & "update_" & pmt.titulo & "_" & mascara & ".sql"
        End If
        Dim archivo_update As System.IO.FileStream
        If ExisteArchivo(nombre_archivo_update) Then
            ' Answering No skips this mask only; sibling masks of a split still run and prompt on
            ' their own.
            If MessageBox.Show("El archivo " & nombre_archivo_update & " ya existe. ¿Desea reemplazarlo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If
        ' Create truncates any old file to zero length, and the file is then reopened with Open so
        ' the writer starts at offset 0 of an empty file. Encoding.UTF8 writes a byte-order mark
        ' first.
        archivo_update = New System.IO.FileStream(nombre_archivo_update, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        archivo_update.Close()
        archivo_update = New System.IO.FileStream(nombre_archivo_update, System.IO.FileMode.Open, System.IO.FileAccess.Write)

        Dim escritor_update As New System.IO.StreamWriter(archivo_update, System.Text.Encoding.UTF8)

        ' The wait cursor is reset only at the end of the method, and the early Exit Sub paths
        ' above return before it is set.
        frmMain.Cursor = Cursors.WaitCursor

        ' Index rows for the mask are removed before new ones are written further down. The three
        ' special masks are translated by hand into the output's backslash escapes: [%]% becomes
        ' '\%%', U[%]10 becomes 'U\%10', and [DU] becomes two exact-code deletes.
        If indexar Then
            If mascara <> "" Then
                If mascara = "[%]%" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Busqueda WHERE codigo LIKE '\%%';"
                ElseIf mascara = "U[%]10" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Busqueda WHERE codigo LIKE 'U\%10';"
                ElseIf mascara = "[DU]" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Busqueda WHERE codigo='D';"
                    escritor_update.WriteLine(sql)
                    sql = "DELETE FROM " & codigo_catalogo & "_Busqueda WHERE codigo='U';"
                Else
                    ' Generic masks pass through EscaparLiteralSQL, which leaves % and _ alone, so
                    ' they still act as LIKE wildcards in the script: D04A% gives LIKE 'D04A%'.
                    sql = "DELETE FROM " & codigo_catalogo & "_Busqueda WHERE codigo LIKE '" & EscaparLiteralSQL(mascara) & "';"
                End If
            Else
                ' With no mask, the catalogue's whole index table is emptied.
                sql = "DELETE FROM " & codigo_catalogo & "_Busqueda;"
            End If
            escritor_update.WriteLine(sql)
        End If

        ' For SNU the mask is a norma value rather than a code pattern. Concept rows carry it in
        ' the norma column, which the INSERT below fills from resumen, so old rows are removed by
        ' equality.
        If codigo_catalogo = "SNU" Then
            If mascara <> "" Then
                sql = "DELETE FROM " & codigo_catalogo & "_Conceptos WHERE norma='" & EscaparLiteralSQL(mascara) & "';"
                escritor_update.WriteLine(sql)
            End If
        End If

        ' With a mask, the same code pattern clears the catalogue's concept rows before they are
        ' rewritten, using the same three hand-translated special cases.
        If mascara <> "" Then
            If codigo_catalogo <> "SNU" Then

                If mascara = "[%]%" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Conceptos WHERE codigo LIKE '\%%';"
                ElseIf mascara = "U[%]10" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Conceptos WHERE codigo LIKE 'U\%10';"
                ElseIf mascara = "[DU]" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Conceptos WHERE codigo='D';"
                    escritor_update.WriteLine(sql)
                    sql = "DELETE FROM " & codigo_catalogo & "_Conceptos WHERE codigo='U';"
                Else
                    sql = "DELETE FROM " & codigo_catalogo & "_Conceptos WHERE codigo LIKE '" & EscaparLiteralSQL(mascara) & "';"
                End If
                escritor_update.WriteLine(sql)
            End If

            ' Image and attachment rows for the mask are cleared only when the attachments box is
            ' ticked, the same condition that controls the file export below.
            If frmWeb.cbAdjuntos.Checked Then

                If mascara = "[%]%" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Imagenes WHERE codigo LIKE '\%%';"
                ElseIf mascara = "U[%]10" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Imagenes WHERE codigo LIKE 'U\%10';"
                ElseIf mascara = "[DU]" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Imagenes WHERE codigo='D';"
                    escritor_update.WriteLine(sql)
                    sql = "DELETE FROM " & codigo_catalogo & "_Imagenes WHERE codigo='U';"
                Else
                    sql = "DELETE FROM " & codigo_catalogo & "_Imagenes WHERE codigo LIKE '" & EscaparLiteralSQL(mascara) & "';"
                End If
                escritor_update.WriteLine(sql)

                If mascara = "[%]%" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Adjuntos WHERE codigo LIKE '\%%';"
                ElseIf mascara = "U[%]10" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Adjuntos WHERE codigo LIKE 'U\%10';"
                ElseIf mascara = "[DU]" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Adjuntos WHERE codigo='D';"
                    escritor_update.WriteLine(sql)
                    sql = "DELETE FROM " & codigo_catalogo & "_Adjuntos WHERE codigo='U';"
                Else
                    sql = "DELETE FROM " & codigo_catalogo & "_Adjuntos WHERE codigo LIKE '" & EscaparLiteralSQL(mascara) & "';"
                End If
                escritor_update.WriteLine(sql)

            End If

            ' SNU selects concepts whose resumen equals the mask, plus their children found
            ' through Descomposiciones. Other catalogues select by code pattern with idx > 0.
            ' ORDER BY codigo puts a code before every longer code that begins with it.
            If codigo_catalogo = "SNU" Then
                sql = "SELECT idx FROM Conceptos WHERE (resumen=?) OR (idx IN (SELECT hijo FROM Descomposiciones WHERE [padre] IN (SELECT idx FROM Conceptos WHERE (resumen=?)))) AND (idx > 0) ORDER BY [codigo]"
            Else
                sql = "SELECT idx FROM Conceptos WHERE (codigo LIKE ?) AND (idx > 0) ORDER BY [codigo]"
            End If

        Else
            ' Full rebuild: attachment rows are cleared wholesale, and image rows only for AAA,
            ' KCO, NJT and SNU, the catalogues that write images to _Imagenes below. Concept rows
            ' are not cleared here; each one is deleted by code just before it is reinserted.
            If frmWeb.cbAdjuntos.Checked Then
                sql = "DELETE FROM " & codigo_catalogo & "_Adjuntos;"
                escritor_update.WriteLine(sql)
                If codigo_catalogo = "AAA" Or codigo_catalogo = "KCO" Or codigo_catalogo = "NJT" Or codigo_catalogo = "SNU" Then
                    sql = "DELETE FROM " & codigo_catalogo & "_Imagenes;"
                    escritor_update.WriteLine(sql)
                End If
            End If
            sql = "SELECT idx FROM Conceptos WHERE (idx > 0) ORDER BY [codigo]"
        End If

        ' OleDb parameters are bound by position, so the names are ignored and the SNU query needs
        ' the mask added twice, once for each ? in its text. With an empty mask the query has no
        ' placeholders and no parameters are added.
        Dim cmd As New OleDb.OleDbCommand(sql, pmt.cnn)
        If mascara <> "" Then
            cmd.Parameters.AddWithValue("@mascara", mascara)
            If codigo_catalogo = "SNU" Then
                cmd.Parameters.AddWithValue("@mascara2", mascara)
            End If
        End If
        Dim adp As New OleDb.OleDbDataAdapter(cmd)
        Dim ds As New DataSet

        Dim num As Long
        Dim parent_id As Long
        Dim dv As DataView
        Dim row As Integer
        Dim codigo_concepto As String
        Dim codigo_padre As String
        Dim codigo_bus As String

        Dim unidades As String
        Dim ud_ori As String
        Dim resumen As String
        Dim resumen_ori As String
        Dim info As String

        Dim ruta_ids As String = ""
        Dim ruta_codigos_form As String = ""

        Dim texto_corto As String
        Dim texto_corto_limpio As String
        Dim texto_titulo As String
        Dim texto_largo As String
        Dim texto_largo_limpio As String
        Dim info_limpio As String
        Dim tags As String
        Dim tags_form As String
        Dim buscar_tags As String

        Dim tipo As String
        Dim fecha_string As String
        Dim fecha As String
        Dim fecha_dp_string As String
        Dim fecha_dp As String
        Dim precio_string As String
        Dim precio As Decimal
        Dim esCapitulo As String
        Dim conSubcapitulos As String
        Dim ordinal As Integer
        Dim num_adjuntos As Integer
        Dim num_imagenes As Integer
        Dim visitas As Integer
        Dim nombre_archivo As String
        Dim titulo As String
        Dim adjs_dv As DataView
        Dim fecha_ud As String


        Dim icono As String
        Dim referencia As Long
        Dim nombre_archivo_original As String
        Dim extension As String
        Dim existe As Boolean
        Dim copiar_icono As Boolean
        Dim nombre_adjunto As String
        Dim general As Decimal
        Dim principales As Decimal

        Dim ruta_imagenes As String
        Dim ruta_miniaturas As String

        ' All matching idx values are loaded at once, and each concept's data is then fetched
        ' through pmt.Concepto inside the loop.
        adp.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))
        frmMain.IniciarBarraProgreso(dv.Count)

        For row = 0 To dv.Count - 1

            ' DoEvents lets the form repaint the progress bar and txtInfo during a long run, while
            ' the script file stays open.
            frmMain.AsignarPorcentajeProgreso(row)
            My.Application.DoEvents()

            num = CLng(dv.Item(row).Item("idx"))
            ' Web ids are offset per catalogue: if IdentificadorCatalogo returns 3, local concept
            ' 42 becomes 300042. Ids from different catalogues stay distinct only while local idx
            ' values stay below 100000.
            parent_id = IdentificadorCatalogo(codigo_catalogo) * 100000
            Dim id_concepto As Long = parent_id + num
            Dim conc As clsConcepto = pmt.Concepto(num)
            codigo_concepto = conc.GetDataCodigo()

            ' Code 0 gets no concept row, search words or files. It only sets ruta_ids to "/" and
            ' writes its decomposition rows below.
            If codigo_concepto = "0" Then
                ruta_ids = "/"
            Else

                unidades = conc.GetDataUnidades()
                texto_corto = conc.GetDataTextoCorto()
                resumen = conc.GetDataString("resumen")
                texto_largo = conc.GetDataTextoLargo()
                info = conc.GetDataString("info")
                buscar_tags = ""

                'Reparar padres perdidos
                If codigo_catalogo = "SNU" Then
                    ' An SNU concept with no resumen borrows the resumen of a parent found in
                    ' Descomposiciones. ExecuteScalar returns the first row if there are several
                    ' parents.
                    If resumen = "" Then
                        sql = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & num
                        Dim cmd2 As New OleDb.OleDbCommand(sql, pmt.cnn)
                        Dim padre As Long = CLng(cmd2.ExecuteScalar)
                        Dim conc2 As clsConcepto = pmt.Concepto(padre)
                        resumen = conc2.GetDataString("resumen")
                    End If
                End If

                ' Codes containing an underscore are written to _Conceptos but never indexed.
                ' Double quotes are stripped from the texts that feed the word index.
                If indexar And Not codigo_concepto.Contains("_") Then
                    texto_corto_limpio = texto_corto.Replace("""", "")
                    info_limpio = info.Replace("""", "")
                    texto_largo_limpio = texto_largo.Replace("""", "")

                    tags_form = ""
                    ' Search words are inherited from the nearest ancestor chapter, found by
                    ' dropping one character at a time down to three characters. D04AB1 tries
                    ' D04AB, D04A and D04, and takes the tags of the first one that exists and is
                    ' a chapter.
                    If codigo_concepto.Length > 3 Then
                        codigo_padre = codigo_concepto
                        While codigo_padre.Length > 3
                            codigo_padre = codigo_padre.Substring(0, codigo_padre.Length - 1)
                            If pmt.ExisteConcepto(codigo_padre) Then
                                Dim conc_padre As clsConcepto = pmt.Concepto(codigo_padre)
                                If conc_padre.esCapitulo = True Then
                                    tags_form = conc_padre.GetDataString("tags")
                                    Exit While
                                End If
                            End If
                        End While
                    End If

                    ' AAA only: the visit count goes into each index row, and short titles with
                    ' abbreviations are expanded from the long text.
                    If codigo_catalogo = "AAA" Then
                        visitas = pmt.Visitas(codigo_concepto)

                        ' Abbreviation expansion: each title word that appears in info followed by
                        ' a dot is replaced by the first word of the upper-cased long text that
                        ' starts with it and is longer than 3 characters. If Trocear yields HORM
                        ' and the long text has HORMIGON, HORM. ARMADO becomes HORMIGON  ARMADO,
                        ' and the double space is then collapsed in info. After that no "HORM." is
                        ' left, so later matching words change nothing and the first match wins.
                        If texto_corto.Contains(".") And texto_largo <> "" Then
                            If info = "" Then
                                info = texto_corto
                            End If
                            info_limpio = info.Replace("""", "")
                            texto_titulo = Trocear(texto_corto)
                            texto_titulo = texto_titulo.Replace("><", "[|]").Replace("<", "").Replace(">", "")
                            Dim buscar_titulo() As String = Split(texto_titulo, "[|]")
                            tags = "|"
                            Dim buscar_texto() As String = Split(texto_largo.ToUpper.Replace(",", " "), " ")
                            Dim indice_titulo As Integer
                            Dim indice_texto As Integer

                            For indice_titulo = 0 To buscar_titulo.Count - 1
                                Dim str As String = buscar_titulo(indice_titulo)
                                If info.Contains(str & ".") Then
                                    For indice_texto = 0 To buscar_texto.Count - 1
                                        If buscar_texto(indice_texto).StartsWith(str) And buscar_texto(indice_texto).Length > 3 Then
                                            info = info.Replace(str & ".", buscar_texto(indice_texto) & " ")
                                            info_limpio = info_limpio.Replace(str & ".", buscar_texto(indice_texto) & " ")
                                        End If
                                    Next
                                End If
                                info = info.Replace("  ", " ")
                            Next
                        End If

                        ' A non-blank info text replaces the short text as the indexed title and
                        ' is then blanked, so its words are not fed to Trocear twice.
                        If info_limpio.Trim <> "" Then
                            texto_corto_limpio = info_limpio
                            info_limpio = ""
                        End If

                    End If

                    ' tags combines inherited tags, title, long text and resumen in the bracketed
                    ' form that Trocear produces (<a><b>). buscar_tags, stored in the concept row,
                    ' keeps only title words as a comma list: <muro><ladrillo> becomes
                    ' muro,ladrillo. Codes with @ leave the ancestor's tags out of that list.
                    tags = Trocear(DeltaCase(tags_form & " " & texto_corto_limpio & " " & info_limpio & " " & texto_largo_limpio & " " & resumen))
                    If codigo_concepto.Contains("@") Then
                        buscar_tags = Trocear(DeltaCase(texto_corto_limpio)).Replace("><", ",").Replace("<", "").Replace(">", "")
                    Else
                        buscar_tags = Trocear(DeltaCase(tags_form & " " & texto_corto_limpio)).Replace("><", ",").Replace("<", "").Replace(">", "")
                    End If

                    ' Chapters keep their bracketed tags on the source concept, which is where
                    ' descendants read them during the ancestor lookup above. Because of the code
                    ' ordering, a chapter in this run is refreshed before its descendants.
                    If conc.esCapitulo Then
                        conc.SetDataString("tags", tags)
                    End If

                    ' The bracket list is split into words. Words of one character, or words that
                    ' contain a line break, get no index row.
                    tags = tags.Replace("><", "[|]").Replace("<", "").Replace(">", "")
                    Dim buscar() As String = Split(tags, "[|]")

                    tags = "|"

                    For indice_busqueda As Integer = 0 To buscar.Count - 1
                        Dim str_busqueda As String = buscar(indice_busqueda)
                        If str_busqueda.Length > 1 Then
                            If Not tags.Contains("|" & str_busqueda & "|") Then
                                If Not str_busqueda.Contains(vbNewLine) Then
                                    If codigo_catalogo = "AAA" Then
                                        sql = "INSERT INTO " & codigo_catalogo & "_Busqueda(codigo, palabra, visitas) VALUES('" & EscaparLiteralSQL(codigo_concepto) & "', '" & EscaparLiteralSQL(str_busqueda) & "', " & visitas & ");"
                                    Else
                                        sql = "INSERT INTO " & codigo_catalogo & "_Busqueda(codigo, palabra) VALUES('" & EscaparLiteralSQL(codigo_concepto) & "', '" & EscaparLiteralSQL(str_busqueda) & "');"
                                    End If
                                    escritor_update.WriteLine(sql)
                                End If
                            End If
                        End If
                    Next

                End If

                ' These four values are converted with THTML before they go into the concept row.
                ' The unconverted texts were already used for indexing above.
                unidades = THTML(unidades)
                texto_corto = THTML(texto_corto)
                texto_largo = THTML(texto_largo)
                info = THTML(info)

                tipo = conc.GetDataTipo()

                ' Empty dates are written as the zero datetime text 0000-00-00 00:00:00.
                fecha_string = conc.GetDataString("fecha")
                If fecha_string <> "" Then
                    fecha = FormatFechaSQL(CDate(fecha_string))
                Else
                    fecha = "0000-00-00 00:00:00"
                End If

                fecha_dp_string = conc.GetDataString("fecha_dp")
                If fecha_dp_string <> "" Then
                    ' 30/12/1899 0:00:00 is day zero of OLE Automation dates and is treated as no
                    ' date. The test compares exact text, so it depends on how the date string is
                    ' formatted.
                    If fecha_dp_string = "30/12/1899 0:00:00" Then
                        fecha_dp = "0000-00-00 00:00:00"
                    Else
                        fecha_dp = FormatFechaSQL(CDate(fecha_dp_string))
                    End If
                Else
                    fecha_dp = "0000-00-00 00:00:00"
                End If

                ' Codes containing @ never carry a fecha_dp.
                If codigo_concepto.Contains("@") Then
                    fecha_dp = "0000-00-00 00:00:00"
                End If

                ' Zero prices are written as an empty string. Other prices have the decimal comma
                ' swapped for a dot, so a comma culture writes 12.5 rather than 12,5.
                precio = conc.GetDataPrecio
                If precio = 0 Then
                    precio_string = ""
                Else
                    precio_string = precio.ToString.Replace(",", ".")
                End If

                If conc.esCapitulo Then
                    esCapitulo = "1"
                Else
                    esCapitulo = "0"
                End If
                If conc.contieneSubcapitulos Then
                    conSubcapitulos = "1"
                Else
                    conSubcapitulos = "0"
                End If

                ' ruta_ids comes from GetRutaBasePadre, and ruta_codigos_form is built from it
                ' with ShowCodesRoute2 plus the concept's own code and a slash. Outside AAA, the
                ' /0/ segment is shown as pmt.titulo, and ruta_ids is remapped through
                ' CodesRouteIds with this catalogue's offset.
                If codigo_catalogo = "AAA" Then
                    ruta_ids = pmt.GetRutaBasePadre(num, codigo_concepto)
                    ruta_codigos_form = pmt.ShowCodesRoute2(ruta_ids) & codigo_concepto & "/"
                Else
                    ruta_ids = pmt.GetRutaBasePadre(num, codigo_concepto)
                    ruta_codigos_form = pmt.ShowCodesRoute2(ruta_ids) & codigo_concepto & "/"
                    ruta_codigos_form = ruta_codigos_form.Replace("/0/", "/" & pmt.titulo & "/")
                End If

                If codigo_catalogo <> "AAA" Then
                    ruta_ids = pmt.CodesRouteIds(parent_id, ruta_ids)
                End If

                frmMain.txtInfo.Text = "Generando cátalogo " & codigo_catalogo & " » " & codigo_concepto

                ' On a full rebuild the old row is removed by code, because _Conceptos was not
                ' cleared up front. The delete by web id runs in every case, so re-running the
                ' script replaces the row instead of adding a second one.
                If mascara = "" Then

                    sql = "DELETE FROM " & codigo_catalogo & "_Conceptos WHERE codigo='" & EscaparLiteralSQL(codigo_concepto) & "';"
                    escritor_update.WriteLine(sql)

                End If

                sql = "DELETE FROM " & codigo_catalogo & "_Conceptos WHERE idx=" & id_concepto & ";"
                escritor_update.WriteLine(sql)

                ' Columns map by position: textocorto receives texto_corto, info receives
                ' texto_largo, resumen receives info, norma receives resumen, tags receives
                ' buscar_tags, and texto_menu is always the literal textocorto.
                sql = "INSERT INTO " & codigo_catalogo & "_Conceptos(idx, codigo, ud, textocorto, info, precio, esCap, conSC, tipo, fecha, resumen, fecha_dp, texto_menu, ruta_ids, ruta_texto, tags, norma) VALUES(" & id_concepto & ", '" & EscaparLiteralSQL(codigo_concepto) & "', '" & unidades & "', '" & texto_corto & "', '" & texto_largo & "', '" & precio_string & "', " & esCapitulo & ", " & conSubcapitulos & ", '" & EscaparLiteralSQL(tipo) & "', '" & fecha & "', '" & info & "', '" & fecha_dp & "', 'textocorto', '" & EscaparLiteralSQL(ruta_ids) & "', '" & EscaparLiteralSQL(ruta_codigos_form) & "', '" & EscaparLiteralSQL(buscar_tags) & "', '" & EscaparLiteralSQL(resumen) & "');"
                escritor_update.WriteLine(sql)

                ' Files are exported only when the attachments box on frmWeb is ticked. For AAA,
                ' KCO, NJT and SNU, existe starts False, so image files go to _Imagenes; for other
                ' catalogues it starts True and every file is an attachment.
                If frmWeb.cbAdjuntos.Checked Then
                    num_imagenes = 0
                    num_adjuntos = 0

                    If codigo_catalogo <> "AAA" And codigo_catalogo <> "KCO" And codigo_catalogo <> "NJT" And codigo_catalogo <> "SNU" Then
                        existe = True
                    Else
                        existe = False
                    End If
                    ' Source rows come ordered by posicion, and output positions are renumbered
                    ' from 1, separately for images and for attachments.
                    sql = "SELECT * FROM Adjuntos WHERE [id_concepto]= " & num & " ORDER BY [posicion]"
                    Dim cmd3 As New OleDb.OleDbCommand(sql, pmt.cnn)
                    Dim adp3 As New OleDb.OleDbDataAdapter(cmd3)
                    Dim ds3 As New DataSet

                    adp3.Fill(ds3, "Adjuntos")
                    adjs_dv = New DataView(ds3.Tables("Adjuntos"))
                    Dim cont As Integer

                    For cont = 0 To adjs_dv.Count - 1

                        nombre_archivo = CStr(adjs_dv.Item(cont).Item("nombre_archivo"))
                        titulo = CStr(adjs_dv.Item(cont).Item("titulo"))

                        frmMain.txtInfo.Text = "Generando cátalogo " & codigo_catalogo & " » " & codigo_concepto & " » " & nombre_archivo

                        ' A title of # marks a link-style entry: the file name is stored as the
                        ' description, # is stored as the file name, and no file is copied. It
                        ' also sets existe, so every later image of this concept is exported as an
                        ' attachment rather than to _Imagenes.
                        If titulo = "#" Then

                            existe = True
                            num_adjuntos = num_adjuntos + 1

                            sql = "INSERT INTO " & codigo_catalogo & "_Adjuntos(codigo, referencia, posicion, nombre_archivo, descripcion, icono) VALUES('" & EscaparLiteralSQL(codigo_concepto) & "', '" & EscaparLiteralSQL(codigo_concepto) & "', " & num_adjuntos & ", '#', '" & EscaparLiteralSQL(nombre_archivo) & "', 'null');"
                            escritor_update.WriteLine(sql)

                        Else
                            ' Files live under rutaAdjuntos\<id_referencia>\, so a concept can
                            ' show a file owned by another concept. codigo_padre is the owner's
                            ' code and names the export folder. An unknown owner shows a message
                            ' and falls back to the current code.
                            referencia = CLng(adjs_dv.Item(cont).Item("id_referencia"))

                            nombre_archivo_original = pmt.rutaAdjuntos & "\" & referencia & "\" & nombre_archivo

                            If num = referencia Then
                                codigo_padre = codigo_concepto
                            ElseIf pmt.ExisteConcepto(referencia) Then
                                codigo_padre = pmt.Concepto(referencia).GetDataCodigo()
                            Else
                                codigo_padre = codigo_concepto
                                MessageBox.Show("Error en concepto referencia: " & referencia)
                            End If

                            ' The extension includes the dot and is lower-cased, so Foto.JPG gives
                            ' .jpg. A name with no dot has no extension and becomes an attachment
                            ' with the generic icon.
                            If nombre_archivo.Contains(".") Then
                                extension = nombre_archivo.ToLower.Substring(nombre_archivo.LastIndexOf("."))
                            Else
                                extension = ""
                            End If

                            '.jpg .gif .bmp .png .tif                        Image Files

                            If Not existe And (extension = ".jpg" Or extension = ".gif" Or extension = ".bmp" Or extension = ".png" Or extension = ".tif") Then
                                num_imagenes = num_imagenes + 1

                                ' The + sign is removed from the exported name and from the row,
                                ' but nombre_archivo_original was built earlier, so the source
                                ' file is still found under its real name.
                                nombre_archivo = nombre_archivo.Replace("+", "")

                                sql = "INSERT INTO " & codigo_catalogo & "_Imagenes(codigo, referencia, posicion, nombre_archivo, descripcion, icono) VALUES('" & EscaparLiteralSQL(codigo_concepto) & "', '" & EscaparLiteralSQL(codigo_padre) & "', " & num_imagenes & ", '" & EscaparLiteralSQL(nombre_archivo) & "', '" & EscaparLiteralSQL(titulo) & "', 'imagen.gif');"
                                escritor_update.WriteLine(sql)

                                ' A copy is skipped when the target already exists, so a file
                                ' shared by several concepts is copied once per folder. The
                                ' thumbnail is created beside the source file if it is missing,
                                ' then copied to miniaturas as <name>.thumb.jpg.
                                CrearCarpeta(ruta_update & "imagenes\" & codigo_padre & "\")

                                ruta_imagenes = ruta_update & "imagenes\" & codigo_padre & "\" & nombre_archivo
                                ruta_miniaturas = ruta_update & "miniaturas\" & codigo_padre & "\" & nombre_archivo & ".thumb.jpg"

                                If ExisteArchivo(nombre_archivo_original) Then
                                    If Not ExisteArchivo(ruta_imagenes) Then
                                        CopiarArchivo(nombre_archivo_original, ruta_imagenes)
                                    End If
                                    If Not ExisteArchivo(nombre_archivo_original & ".thumb.jpg") Then
                                        CrearMiniatura(nombre_archivo_original)
                                    End If
                                Else
                                    Debug.Print("")
                                End If

                                If ExisteArchivo(nombre_archivo_original & ".thumb.jpg") Then
                                    If Not ExisteArchivo(ruta_miniaturas) Then
                                        CopiarArchivo(nombre_archivo_original & ".thumb.jpg", ruta_miniaturas)
                                    End If
                                Else
                                    Debug.Print("")
                                End If

                            Else
                                num_adjuntos = num_adjuntos + 1

                                ' With no title, the description is the file name minus its last
                                ' four characters, so plano.pdf gives plano.
                                If titulo = "" Then
                                    nombre_adjunto = nombre_archivo.Substring(0, nombre_archivo.Length - 4)
                                Else
                                    nombre_adjunto = titulo
                                End If

                                ' The icon is chosen by extension. An unknown extension also
                                ' replaces the description with the full file name, even when a
                                ' title was given. Image extensions reach this branch once existe
                                ' is True.
                                If extension.EndsWith(".pdf") Then
                                    icono = "PDFfile16.gif"
                                ElseIf extension.EndsWith(".dwg") Then
                                    icono = "icono_dwg.png"
                                ElseIf extension.EndsWith(".xls") Then
                                    icono = "XLSfile16.gif"
                                ElseIf extension.EndsWith(".ppt") Then
                                    icono = "PPTfile16.gif"
                                ElseIf extension.EndsWith(".mdb") Then
                                    icono = "MDBfile16.gif"
                                ElseIf extension.EndsWith(".exe") Then
                                    icono = "icono_exe.jpg"
                                ElseIf extension.EndsWith(".bc3") Then 'Bases de Costos
                                    icono = "BC3file32.gif"
                                ElseIf extension.EndsWith(".pmt") Then
                                    icono = "PMTfile32.gif"
                                ElseIf extension.EndsWith(".zip") Then 'Comprimidos
                                    icono = "ZIPfile16.gif"
                                ElseIf extension.EndsWith(".doc") Or extension.EndsWith(".rtf") Then
                                    icono = "DOCfile16.gif"
                                ElseIf extension.EndsWith(".jpg") Or extension.EndsWith(".gif") Or extension.EndsWith(".bmp") Or extension.EndsWith(".png") Or extension.EndsWith(".tif") Then
                                    icono = "imagen.gif"
                                Else
                                    icono = "icono_archivo.gif"
                                    nombre_adjunto = nombre_archivo
                                End If

                                If nombre_archivo.Contains("á") Or nombre_archivo.Contains("ó") Then
                                    Debug.Print("")
                                End If
                                nombre_archivo = nombre_archivo.Replace("+", "")

                                ' posicion is the running attachment counter shared with #
                                ' entries, so links and files are numbered in one sequence.
                                sql = "INSERT INTO " & codigo_catalogo & "_Adjuntos(codigo, referencia, posicion, nombre_archivo, descripcion, icono) VALUES('" & EscaparLiteralSQL(codigo_concepto) & "', '" & EscaparLiteralSQL(codigo_padre) & "', " & num_adjuntos & ", '" & EscaparLiteralSQL(nombre_archivo) & "', '" & EscaparLiteralSQL(nombre_adjunto) & "', '" & icono & "');"
                                escritor_update.WriteLine(sql)

                                CrearCarpeta(ruta_update & "adjuntos\" & codigo_padre & "\")

                                ruta_imagenes = ruta_update & "adjuntos\" & codigo_padre & "\" & nombre_archivo

                                If Not ExisteArchivo(ruta_imagenes) Then
                                    If Not ExisteArchivo(nombre_archivo_original) Then
                                        Debug.Print("")
                                    Else
                                        CopiarArchivo(nombre_archivo_original, ruta_imagenes)
                                    End If
                                End If

                            End If
                        End If

                    Next

                End If

            End If

            ' Decompositions are rewritten for every concept, including code 0: all rows of this
            ' parent are deleted, then each child row is deleted by id and inserted.
            ' ruta_ids_padre extends the concept's path with its own web id, so "/" and 300001
            ' give /300001/.
            sql = "DELETE FROM " & codigo_catalogo & "_Descomps WHERE padre=" & id_concepto & ";"
            escritor_update.WriteLine(sql)

            Dim ruta_ids_padre As String
            ruta_ids_padre = ruta_ids & id_concepto & "/"

            Dim dv_descomp As clsDescomposicion = conc.Descomposicion()

            Dim id_descomp As Long
            Dim id_padre_descomp As Long
            Dim id_hijo_descomp As Long
            Dim posicion As Integer
            Dim cantidad As Decimal
            Dim cant_string As String
            Dim importe As Decimal
            Dim imp_string As String

            Dim descomp_num As Integer

            Dim numHijos As Integer = dv_descomp.numeroHijos

            For descomp_num = 0 To numHijos - 1

                id_descomp = CLng(dv_descomp.data_view.Item(descomp_num).Item("idx"))

                Dim partida As clsPartida = pmt.Partida(id_descomp)

                id_hijo_descomp = CLng(dv_descomp.data_view.Item(descomp_num).Item("hijo"))
                posicion = CInt(dv_descomp.data_view.Item(descomp_num).Item("posicion"))
                ' Quantities and amounts go through TDec on their text form. Zero becomes an empty
                ' string, and a decimal comma becomes a dot, as with the price.
                cantidad = TDec(dv_descomp.data_view.Item(descomp_num).Item("cant_real").ToString)
                If cantidad = 0 Then
                    cant_string = ""
                Else
                    cant_string = cantidad.ToString.Replace(",", ".")
                End If

                importe = TDec(dv_descomp.data_view.Item(descomp_num).Item("imp_real").ToString)
                If importe = 0 Then
                    imp_string = ""
                Else
                    imp_string = importe.ToString.Replace(",", ".")
                End If

                ' The date comes from the decomposition's partida rather than from the child
                ' concept. fecha is reused here only after the concept row has been written.
                fecha_ud = partida.GetDataString("fecha")
                If fecha_ud <> "" Then
                    fecha = FormatFechaSQL(CDate(fecha_ud))
                Else
                    fecha = "0000-00-00 00:00:00"
                End If

                ' Decomposition and child ids get the same catalogue offset as concepts: with
                ' offset 300000, decomposition 7 linking to child 42 becomes idx 300007 with hijo
                ' 300042.
                id_descomp = parent_id + id_descomp
                id_padre_descomp = id_concepto
                id_hijo_descomp = parent_id + id_hijo_descomp

                sql = "DELETE FROM " & codigo_catalogo & "_Descomps WHERE idx=" & id_descomp & ";"
                escritor_update.WriteLine(sql)

                sql = "INSERT INTO " & codigo_catalogo & "_Descomps(idx, padre, hijo, posicion, cant_real, imp_real, fecha, ruta_ids) VALUES(" & id_descomp & ", " & id_padre_descomp & ", " & id_hijo_descomp & ", " & posicion & ", '" & cant_string & "', '" & imp_string & "', '" & fecha & "', '" & ruta_ids_padre & "');"
                escritor_update.WriteLine(sql)

            Next

            ' UpdateDataSet on Conceptos runs after the chapter tags were set on the concept above
            ' and before its cached table is cleared. Both caches and memory are then released
            ' before the next concept.
            pmt.UpdateDataSet("Conceptos")
            pmt.ClearDataSet("Conceptos")
            pmt.ClearDataSet("Descomposiciones")

            ClearMemory()
            My.Application.DoEvents()

        Next

        ' Closing the writer flushes the buffered SQL to the file; without it the end of the
        ' script would be lost. The stream Close that follows finds it already closed.
        frmMain.AsignarPorcentajeProgreso(dv.Count)

        escritor_update.Close()
        archivo_update.Close()

        frmMain.DesactivarBarraProgreso()
        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Escapes a value for a single-quoted literal in a dialect that treats backslash as an escape.
    ''' Backslashes are doubled first, then single quotes, so a\b'c becomes a\\b''c, and Nothing
    ''' becomes an empty string. % and _ are left untouched, so masks keep their wildcards.
    ''' </summary>
    Private Function EscaparLiteralSQL(ByVal valor As String) As String
        If valor Is Nothing Then Return ""
        Return valor.Replace("\", "\\").Replace("'", "''")
    End Function

End Module
