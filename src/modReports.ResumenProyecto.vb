' Builds two reports from budget files. CargarListado_ResumenProyecto reads its options from the
' registry and has CrearInformeBase_ResumenProyecto open informe_cnn with empty tables. It then
' inserts preferences, header data, coefficients, one chapter per .pm7 file in a configured folder
' and its detail rows, loads every table into informe_ds and opens the preview.
' CargarListado_ComparativaTextos picks top-level chapters from pmt according to tipo_seleccion
' and builds HTML with bracket placeholders that are replaced at the end. It saves the page in the
' budget's attachments folder and opens it in the browser. Both share module state, and on any
' exception they reset the progress bar and cursor, show a message and log.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Module modReports

    'variables necesarias para el fill del informe

    'variables de instancias de clases no cerradas al momento de llamar a un procedimiento

#Region "resumen_proyecto"

    ''' <summary>
    ''' Fills the summary report. The table-creation step must run before any INSERT because it is
    ''' what opens informe_cnn. Every setting used here carries the suffix 18, matching the
    ''' numListado value stored in otrosDatos.
    ''' </summary>
    Public Sub CargarListado_ResumenProyecto()

        Try
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor
            fecha = GetSetting("NORNEDOR", "Variables", "fecha18", "")
            ' CInt throws on a non-numeric stored page, and the Catch below handles it like any
            ' other error.
            numero_pagina = CInt(GetSetting("NORNEDOR", "Variables", "pagina18", "1"))
            titulo = GetSetting("NORNEDOR", "Variables", "titulo18", "")
            Dim cmd As OleDbCommand
            ' Each flag is stored as text, and only the exact value "SI" turns it on. Any other
            ' text, including lower-case "si", leaves the option off.
            con_porcentajes = (GetSetting("NORNEDOR", "Variables", "con_porcentajes18", "SI") = "SI")
            con_capitulos = (GetSetting("NORNEDOR", "Variables", "con_capitulos18", "NO") = "SI")
            con_logo = (GetSetting("NORNEDOR", "Variables", "con_logo18", "NO") = "SI")
            Dim con_pch As Boolean = (GetSetting("NORNEDOR", "Variables", "con_pch18", "NO") = "SI")
            ' Option Strict Off lets the stored string convert implicitly to Decimal, and
            ' non-numeric text throws. This value is the denominator for every chapter percentage
            ' below.
            Dim total18 As Decimal = GetSetting("NORNEDOR", "Variables", "total18", "0")

            Dim gg18 As String
            Dim bi18 As String
            Dim baja18 As String
            Dim ic18 As String
            Dim hp18 As String
            Dim hdo18 As String
            Dim hdeo18 As String
            Dim ih18 As String

            ' When con_pch is off, every coefficient is written as "0", so the report receives
            ' zeros instead of the stored values.
            If con_pch Then
                gg18 = GetSetting("NORNEDOR", "Variables", "gg18", "0")
                bi18 = GetSetting("NORNEDOR", "Variables", "bi18", "0")
                baja18 = GetSetting("NORNEDOR", "Variables", "baja18", "0")
                ic18 = GetSetting("NORNEDOR", "Variables", "ic18", "0")
                hp18 = GetSetting("NORNEDOR", "Variables", "hp18", "0")
                hdo18 = GetSetting("NORNEDOR", "Variables", "hdo18", "0")
                hdeo18 = GetSetting("NORNEDOR", "Variables", "hdeo18", "0")
                ih18 = GetSetting("NORNEDOR", "Variables", "ih18", "0")
            Else
                gg18 = "0"
                bi18 = "0"
                ic18 = "0"
                baja18 = "0"
                hp18 = "0"
                hdo18 = "0"
                hdeo18 = "0"
                ih18 = "0"
            End If

            'se crea base de datos
            CrearInformeBase_ResumenProyecto()

            'añadimos las opciones al informe
            Dim cadena_opciones As String = "INSERT INTO Preferencias(con_porcentajes, con_logo, con_numero_pagina, con_puntos, con_pch) " & _
            " VALUES(" & con_porcentajes & ", " & con_logo & ", True, True, " & con_pch & ")"
            ' The Booleans are concatenated as the words True and False, which Jet accepts as
            ' literals for the LOGICAL columns.
            cmd = New OleDbCommand(cadena_opciones, informe_cnn)
            cmd.ExecuteNonQuery()

            ' PreferenciasSP receives the same row with page numbering and dots both forced to
            ' False, giving the report a second set of preferences.
            cadena_opciones = "INSERT INTO PreferenciasSP(con_porcentajes, con_logo, con_numero_pagina, con_puntos, con_pch) " & _
            " VALUES(" & con_porcentajes & ", " & con_logo & ", False, False, " & con_pch & ")"
            cmd = New OleDbCommand(cadena_opciones, informe_cnn)
            cmd.ExecuteNonQuery()

            'añadimos logotipo
            If con_logo Then

                ' When imgLogoAll is on, the shared logo path replaces whatever ruta_logo already
                ' held. Otherwise the existing module-level value is used.
                Dim imgLogoAll As Boolean = (GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI")
                If imgLogoAll Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                End If
                ' A missing logo file clears the path and deletes the temp copy, so no earlier
                ' logo remains for the report to pick up.
                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = ""
                    EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
                Else
                    CopiarArchivo(ruta_logo, "C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
                End If

            Else
                ruta_logo = ""
                EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
            End If

            'añadimos datos útiles (fecha y pagina)
            cadena_opciones = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, nota, notaSup, total_en_letra)" & _
            " VALUES(18, '', '', '', ?, " & numero_pagina & ", ?,'', '', '')"
            ' OleDb binds ? placeholders by position, not by name, so the parameters must be added
            ' in the same order as the placeholders: fecha first, then titulo.
            cmd = New OleDbCommand(cadena_opciones, informe_cnn)
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@titulo", If(titulo, ""))
            cmd.ExecuteNonQuery()

            cadena_opciones = "INSERT INTO Coeficientes(gg, bi, iva, hp, hdo, hdeo, ivah, baja, ret, ded)" & _
            " VALUES(?,?,?,?,?,?,?" & _
            ", ?, '0', '0')"
            ' The eight parameters follow the column list in order. The iva column receives ic18
            ' and ivah receives ih18, while ret and ded are fixed to '0'.
            cmd = New OleDbCommand(cadena_opciones, informe_cnn)
            cmd.Parameters.AddWithValue("@gg", If(gg18, ""))
            cmd.Parameters.AddWithValue("@bi", If(bi18, ""))
            cmd.Parameters.AddWithValue("@iva", If(ic18, ""))
            cmd.Parameters.AddWithValue("@hp", If(hp18, ""))
            cmd.Parameters.AddWithValue("@hdo", If(hdo18, ""))
            cmd.Parameters.AddWithValue("@hdeo", If(hdeo18, ""))
            cmd.Parameters.AddWithValue("@ivah", If(ih18, ""))
            cmd.Parameters.AddWithValue("@baja", If(baja18, ""))
            cmd.ExecuteNonQuery()

            Dim id As Long
            Dim hijo As Long
            Dim idx As Long
            Dim texto18 As String
            ' id keeps counting across every file and chapter, because PartidasCapitulos.id is
            ' declared UNIQUE and a repeated value would make the insert fail.
            id = 1
            Dim ruta18 As String = GetSetting("NORNEDOR", "Variables", "rutaDir18", "")

            Dim codigo As String
            Dim importe As Decimal
            Dim concepto As clsConcepto
            Dim descomp As clsDescomposicion
            Dim partida As clsPartida
            Dim pmt_archivo As clsPMTv8
            Dim f As String
            Dim index As Integer

            ' With no source folder the procedure stops early. It closes informe_cnn and restores
            ' the cursor and progress bar itself, because the normal cleanup at the end is
            ' skipped.
            If ruta18 = "" Then
                MessageBox.Show("No se encuentra el directorio origen", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                informe_cnn.Close()
                frmMain.DesactivarBarraProgreso()
                frmMain.Cursor = Cursors.Default
                Exit Sub
            End If

            index = 0

            Dim formula As String
            Dim porc As Decimal
            Dim total As Decimal

            ' Only files directly in the folder are scanned. Names must end in .pm7 and contain no
            ' tilde, and each such file becomes one chapter.
            For Each f In My.Computer.FileSystem.GetFiles(ruta18, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly)

                If f.EndsWith(".pm7") And Not f.Contains("~") Then

                    ' index numbers the chapters from 1 in the order the files are enumerated. It
                    ' serves as both codigo, which is UNIQUE, and id of the chapter row.
                    index += 1

                    pmt_archivo = New clsPMTv8(f, f)

                    ' The decomposition of concept 0 is taken as the file's root, and its direct
                    ' children are the items listed under the chapter.
                    descomp = pmt_archivo.Concepto(0).Descomposicion

                    'se requiere el uso del descomposicion.CalcularTotales porque sino, si los totales globales no probocan calculos al consultarlos en el resto de spls (p.e. en la pantalla de detalle de partida en rtaR y rtaP), el valor que aparece en la columna importe de capitulos de la BD (grid superior de presentación de este listado) es cero
                    descomp.CalcularTotales()

                    ' The file total is read from total_real, total_tipo or total_cert right after
                    ' CalcularTotales. Any tipo_listado other than REAL or TIPO falls back to the
                    ' certified total.
                    If tipo_listado = "REAL" Then
                        total = total_real
                    ElseIf tipo_listado = "TIPO" Then
                        total = total_tipo
                    Else
                        total = total_cert
                    End If

                    ' A zero grand total gives an empty formula, which avoids dividing by zero,
                    ' and a zero chapter total shows "0 %". Otherwise the share is rounded to 0,
                    ' then 1, then 2 decimals until it is non-zero. For example, 30 of 10000 is
                    ' 0.3, which rounds to 0 at no decimals, so it is retried and shows " 0.3%".
                    ' Decimal.ToString follows the current culture's separator.
                    If total18 = 0 Then
                        formula = ""
                    ElseIf total = 0 Then
                        formula = "0 %"
                    Else
                        porc = RoundDec(100 * (total / total18), 0)
                        If porc = 0 Then
                            porc = RoundDec(100 * (total / total18), 1)
                        End If
                        If porc = 0 Then
                            porc = RoundDec(100 * (total / total18), 2)
                        End If
                        formula = " " & porc.ToString & "%"
                    End If

                    texto18 = pmt_archivo.titulo

                    cadena_opciones = "INSERT INTO Capitulos(codigo, nombre, importe, id, formula)" & _
                    " VALUES('" & index & "', ?, '" & total & "', " & index & ", '" & formula & "')"
                    cmd = New OleDbCommand(cadena_opciones, informe_cnn)
                    cmd.Parameters.AddWithValue("@nombre", If(texto18, ""))
                    cmd.ExecuteNonQuery()

                    ' With con_capitulos every child of the root is listed. Otherwise a single
                    ' blank row with importe 0 is inserted, so each chapter still has exactly one
                    ' row in PartidasCapitulos.
                    If con_capitulos Then

                        ' Each child goes through a lookup chain: the data_view row gives idx, idx
                        ' gives the partida, its hijo gives the concept, and the concept supplies
                        ' the code and short text.
                        For i As Integer = 0 To descomp.numeroHijos() - 1

                            idx = descomp.data_view.Item(i).Item("idx")
                            partida = pmt_archivo.Partida(idx)
                            hijo = partida.GetDataLong("hijo")
                            concepto = pmt_archivo.Concepto(hijo)
                            codigo = concepto.GetDataCodigo()
                            texto18 = concepto.GetDataTextoCorto()

                            ' The amount column is chosen by the same tipo_listado rule used for
                            ' the chapter total, so detail rows and chapter totals stay
                            ' consistent.
                            If tipo_listado = "REAL" Then
                                importe = partida.GetDataDecimal("imp_real")
                            ElseIf tipo_listado = "TIPO" Then
                                importe = partida.GetDataDecimal("imp_tipo")
                            Else
                                importe = partida.GetDataDecimal("imp_cert")
                            End If

                            cadena_opciones = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id)" & _
                            " VALUES('" & index & "', ?, ?, '" & importe & "', " & id & ")"
                            cmd = New OleDbCommand(cadena_opciones, informe_cnn)
                            cmd.Parameters.AddWithValue("@partida", If(codigo, ""))
                            cmd.Parameters.AddWithValue("@textocorto", If(texto18, ""))
                            cmd.ExecuteNonQuery()

                            id += 1

                        Next

                    Else

                        cadena_opciones = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id)" & _
                        " VALUES('" & index & "', '', '', '0', " & id & ")"
                        cmd = New OleDbCommand(cadena_opciones, informe_cnn)
                        cmd.ExecuteNonQuery()

                        id += 1

                    End If

                    ' Each file is closed before the next one is opened.
                    pmt_archivo.Cerrar()

                End If

                ' DoEvents runs once per directory entry, including skipped ones, to keep the
                ' window responsive during the scan.
                My.Application.DoEvents()

            Next

            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            'se rellena el dataset que contiene los datos a mostrar en el informe
            informe_ds = New DataSet

            'so hace necesario que se reinicie el DataSet (dudo si por el Clear que contiene)
            informe_ds.Tables.Clear()

            Dim da As OleDbDataAdapter
            Dim sql As String

            ' Each table is loaded into informe_ds under its own name, and the preview opened with
            ' "RY" reads the report data from this DataSet.
            sql = "SELECT * FROM Capitulos"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "Capitulos")

            sql = "SELECT * FROM PartidasCapitulos"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "PartidasCapitulos")

            sql = "SELECT * FROM Coeficientes"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "Coeficientes")

            sql = "SELECT * FROM otrosDatos"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "otrosDatos")

            sql = "SELECT * FROM Preferencias"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "Preferencias")

            sql = "SELECT * FROM PreferenciasSP"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "PreferenciasSP")

            'mostrar documento de información
            frmMain.DesactivarBarraProgreso()

            CargarVistaPrevia("RY")

            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            ' The handler restores the cursor and progress bar, tells the user, and logs the
            ' message prefixed with the procedure name.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_ResumenProyecto: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares the summary report's database. It calls CrearInformeBase, opens informe_cnn on
    ''' ruta_informe_base with the Jet 4.0 provider and creates six tables, leaving the connection
    ''' open for the caller's inserts.
    ''' </summary>
    Private Sub CrearInformeBase_ResumenProyecto()

        CrearInformeBase()
        informe_cnn = New OleDbConnection
        ' Jet 4.0 is the provider used for the file at ruta_informe_base.
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        Dim sql_tabla As String
        Dim cmd As OleDbCommand

        'Creación de tablas
        sql_tabla = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, [nombre] TEXT(100), [importe] DOUBLE, [id] LONG, [formula] TEXT(100))"
        cmd = New OleDbCommand(sql_tabla, informe_cnn)
        cmd.ExecuteNonQuery()

        sql_tabla = "CREATE TABLE PartidasCapitulos([capitulo] TEXT(15), [partida] TEXT(30), [textocorto] TEXT(100), [importe] DOUBLE, [id] LONG UNIQUE)"
        cmd = New OleDbCommand(sql_tabla, informe_cnn)
        cmd.ExecuteNonQuery()

        ' The index on capitulo supports looking up detail rows by their chapter code.
        sql_tabla = "CREATE INDEX indice1 ON PartidasCapitulos(capitulo)"
        cmd = New OleDbCommand(sql_tabla, informe_cnn)
        cmd.ExecuteNonQuery()

        ' The caller fills only gg, bi, iva, hp, hdo, hdeo, ivah, baja, ret and ded. The remaining
        ' columns stay null for this report.
        sql_tabla = "CREATE TABLE Coeficientes([gg] TEXT(10), [bi] TEXT(10), [iva] TEXT(10), [hp] TEXT(10), [hdo] TEXT(10), [hdeo] TEXT(10), [ivah] TEXT(10), [baja] TEXT(10), [ret] TEXT(10), [ded] TEXT(50), [textoNP1] TEXT(100), [textoNP2] TEXT(100), [ambitoNP1] TEXT(10), [ambitoNP2] TEXT(10), [np1] TEXT(10), [np2] TEXT(10), [textoND1] TEXT(100), [textoND2] TEXT(100), [ambitoND1] TEXT(10), [ambitoND2] TEXT(10), [nd1] TEXT(10), [nd2] TEXT(10))"
        cmd = New OleDbCommand(sql_tabla, informe_cnn)
        cmd.ExecuteNonQuery()

        sql_tabla = "CREATE TABLE Preferencias([con_porcentajes] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_puntos] LOGICAL, [con_pch] LOGICAL)"
        cmd = New OleDbCommand(sql_tabla, informe_cnn)
        cmd.ExecuteNonQuery()

        sql_tabla = "CREATE TABLE PreferenciasSP([con_porcentajes] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_puntos] LOGICAL, [con_pch] LOGICAL)"
        cmd = New OleDbCommand(sql_tabla, informe_cnn)
        cmd.ExecuteNonQuery()

        ' The porcentaje column is not part of the caller's insert into otrosDatos, so it stays
        ' null.
        sql_tabla = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100), [nota] LONGTEXT, [notaSup] LONGTEXT, [porcentaje] TEXT(50), [total_en_letra] TEXT(255))"
        cmd = New OleDbCommand(sql_tabla, informe_cnn)
        cmd.ExecuteNonQuery()

    End Sub

#End Region

#Region "comparación_textos"

    ''' <summary>
    ''' Builds an HTML text-comparison listing for the selected chapters, comparing pmt against a
    ''' second budget opened as pmtB from rutaB. Any failure, including an unrecognised
    ''' tipo_seleccion that leaves the query empty, ends in the Catch handler.
    ''' </summary>
    Public Sub CargarListado_ComparativaTextos()

        Try

            Dim contenido As String
            Dim sql As String
            Dim p As String = ""
            Dim cmd As OleDbCommand
            Dim concepto As clsConcepto
            Dim dv As DataView
            Dim i As Integer

            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' rutaB is the file path later passed to the clsPMTv8 constructor for pmtB.
            rutaB = GetSetting("NORNEDOR", "Variables", "rutaB", "REAL")

            ' Placeholders stand in for characters awkward to write in VB strings: [=] for a line
            ' break, ['] for a double quote, [»] for a tab and [ ] for a non-breaking space. They
            ' are all replaced just before saving.
            contenido = "<HTML><HEAD><TITLE>Comparativa de textos</TITLE><HEAD>[=]"
            contenido &= "<BODY style=[']background:white[']>[=]"

            'definimos el sql que determina los capitulos (padres) a listar
            If tipo_seleccion = "TODO" Then
                p = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ElseIf tipo_seleccion = "INTERVALO" Then
                ' capitulo_inicial and capitulo_final are concatenated as numbers, and both ends
                ' of the position range are inclusive.
                p = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & " AND [posicion]<=" & capitulo_final & " ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_CAPITULOS" Then
                ' Starting from "(False" lets each selected chapter simply append an OR term. With
                ' idx 5 and 9 selected the condition becomes (False OR ([idx]=5) OR ([idx]=9)),
                ' and with nothing selected no rows match.
                p = "SELECT idx FROM Descomposiciones WHERE (False"
                Dim idx_capitulo As Long
                ' The loop runs from row 2 to Count-2, so the first two grid rows and the last row
                ' are never considered. Rows with idx 0 or less are ignored.
                For i = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    idx_capitulo = CLng(frmGrid1.FlexGrid.GetData(i, "idx"))
                    If idx_capitulo > 0 And frmGrid1.FlexGrid.Rows(i).Selected Then
                        p &= " OR ([idx]=" & idx_capitulo & ")"
                    End If
                Next
                p &= ") ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_PARTIDAS" Then
                ' For a single item, the only row selected is the one whose hijo equals the last
                ' node of ruta_grid1. Totals are switched off for this mode.
                p = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & CLng(GetLastNode(ruta_grid1))
                con_totales = False
            End If

            'instanciamos pmt
            pmtB = New clsPMTv8(rutaB, rutaB)

            'seleccionamos los capitulos (padres)
            cmd = New OleDbCommand(p, pmt.cnn)
            ' The chapter query runs against pmt.cnn, the main budget, not against pmtB.
            Dim da As New OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Capitulos")

            dv = New DataView(ds.Tables("Capitulos"))

            Dim hijo As Long
            Dim idx As Long
            Dim codigo As String
            Dim texto_corto As String
            Dim id As Long
            Dim partida As clsPartida
            Dim posicion As Long

            'recorremos los capitulos
            For i = 0 To dv.Count - 1

                idx = CLng(dv.Item(i).Item("idx"))

                partida = pmt.Partida(idx)
                hijo = partida.GetDataLong("hijo")
                concepto = pmt.Concepto(hijo)

                codigo = concepto.GetDataCodigo()
                texto_corto = concepto.GetDataTextoCorto()

                posicion = partida.GetDataPosicion()

                ' The per-chapter id starts at posicion times 10000 plus 1, so chapter position 3
                ' starts at 30001.
                id = posicion * 10000 + 1

                'actualizamos el contenido llamando al procedimiento correspondiente
                Dim cont As Integer = 1
                ' Each chapter also receives its own numeric span, i*100 to (i+1)*100, for example
                ' 200 to 300 for the third row. An empty result means the chapter has nothing to
                ' list.
                sql = Listado_ComparativaTextos_Capitulo(codigo, codigo, posicion, cont, 1, id, i * 100, (i + 1) * 100)

                'si hay elementos a listar se incluye el capitulo
                If sql <> "" Then
                    ' The dark header bar holding the chapter code and short text is added only
                    ' when the chapter produced content.
                    contenido &= "<br/><div style=[']padding:3px;background:darkblue;color:white;width:900px;text-indent:10px;[']>"
                    contenido &= "<span style=[']font-family:tahoma;font-size:18px;font-weight:bold[']>[=]"
                    contenido &= codigo & " " & texto_corto & "</span></div>[=]"
                    contenido &= sql
                End If

                My.Application.DoEvents()

            Next

            ' Progress is set from capitulo_final and capitulo_inicial whatever the selection mode
            ' was.
            frmMain.AsignarPorcentajeProgreso(capitulo_final - capitulo_inicial + 1)

            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            contenido &= "</BODY></HTML>"

            ' The placeholders are expanded only after the whole page is assembled, so text taken
            ' from the budgets is expanded along with the markup.
            contenido = contenido.Replace("[»]", vbTab)
            contenido = contenido.Replace("[']", """")
            contenido = contenido.Replace("[=]", vbCrLf)
            contenido = contenido.Replace("[ ]", "&nbsp;")

            'comprobamos existencia de carpeta adjunta en destino del presupuesto
            If Not ExisteCarpeta(pmt.rutaAdjuntos) Then CrearCarpeta(pmt.rutaAdjuntos)

            'definimos nombre del archivo en el directorio adjuntos
            Dim archivo_listado As String = pmt.rutaAdjuntos & "\listado_comparativa_textos.html"

            'creamos y/o abrimos archivo para escribirr el contenido en archivo html
            Dim fs As System.IO.FileStream
            ' Opening with Create and closing at once leaves an empty file, truncating any earlier
            ' listing before it is reopened for writing.
            fs = New IO.FileStream(archivo_listado, IO.FileMode.Create, IO.FileAccess.Write)
            fs.Close()
            fs = New IO.FileStream(archivo_listado, IO.FileMode.Open, IO.FileAccess.Write)

            'creamos un elemento para escribir en el fichero abierto anteriormente
            Dim sw As IO.StreamWriter
            ' Code page 1252 is the Windows ANSI code page.
            sw = New IO.StreamWriter(fs, System.Text.Encoding.GetEncoding(1252))

            'se escribe el archivo
            sw.Write(contenido)
            ' The writer is closed before the stream, and Run_Explorer is called only after both
            ' are closed.
            sw.Close()
            fs.Close()

            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            My.Application.DoEvents()

            'se inicia el explorador con el listado
            Dim titulo_explorador, tipo_explorador As String 'son necesarios para solucionar fallo del explorador si recibe 4 parámetros 
            titulo_explorador = "" 'o más
            tipo_explorador = ""
            ' Opens the saved HTML file in the browser.
            Run_Explorer(archivo_listado, titulo_explorador, tipo_explorador)

        Catch ex As Exception
            ' Restores the UI and logs the exception message under this procedure's name.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_ComparativaTextos: " & ex.Message)
        End Try

    End Sub

#End Region

End Module
