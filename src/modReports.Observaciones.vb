' Builds the observations listing. It creates a fresh report database, fills it from the open
' budget, exports it to XML with its schema and opens the preview. CargarListado_Observaciones
' drives the flow: it calls CrearInformeBase_Observaciones to create the tables, writes the
' preference and header rows, and inserts one Capitulos row per selected top-level chapter. It
' then walks each chapter through the recursive CargarPartidasListado_Observaciones, which hands
' each item that passes the filter to AgregarPartidaListado_Observaciones. Module state such as
' informe_cnn, the con_* flags, indices_por_codigo and tipo_seleccion is assigned before the walk
' and read inside it, so the loaders must run after those are set.
Partial Module modReports

    ''' <summary>
    ''' Creates the base report file with an Opciones table and an otrosDatos table. It replaces
    ''' informe_cnn with a new open connection, which any later inserts on that field will use.
    ''' </summary>
    Private Sub CrearInformeBase_OpcionesAuto()

        Dim cmd As System.Data.OleDb.OleDbCommand, sqlquery As String

        ' creamos el fichero base
        CrearInformeBase()

        ' establecemos la conexión al informe base
        informe_cnn = New System.Data.OleDb.OleDbConnection
        ' The connection points at ruta_informe_base, the file CrearInformeBase just produced, and
        ' must be open before the CREATE TABLE commands run.
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        sqlquery = "CREATE TABLE Opciones([datos] LONGTEXT, [esTitulo] LOGICAL, [esSubtitulo] LOGICAL)"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.ExecuteNonQuery()

        ' This otrosDatos has a different column set from the one CrearInformeBase_Observaciones
        ' defines, so the two builders produce tables that cannot be used interchangeably.
        sqlquery = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [supConstruida] TEXT(50), [presupuestoTipo] TEXT(50), [costeMetro2] TEXT(50), [baseTipo] TEXT(50))"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Entry point for the observations listing. Any exception, including a failed insert or a
    ''' non-numeric page setting, lands in the catch, which resets the cursor and progress bar,
    ''' shows a message and logs; the preview is then not opened.
    ''' </summary>
    Public Sub CargarListado_Observaciones()

        Dim cmd As System.Data.OleDb.OleDbCommand, sqlquery As String
        Dim concepto As clsConcepto
        Dim data_view As System.Data.DataView
        Dim i As Integer
        Dim id_concepto_hijo, pos_partida, pos_cap_padre As Long
        Dim imp As Decimal
        Dim sub_id As Integer
        Dim cod_partida, txt_partida, txt_observaciones As String
        Dim partida As clsPartida
        Dim id_capitulo_padre As Long
        Dim data_adapter As OleDb.OleDbDataAdapter
        Dim data_set As DataSet

        Try

            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' cargamos los datos de la cabecera del listado
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            ' The third header falls back to pmt.titulo. Like the other two headers, it is cut to
            ' 100 characters to fit the TEXT(100) columns of otrosDatos.
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha", "")
            ' CInt throws on a non-numeric stored page value, which aborts the whole listing
            ' through the catch.
            numero_pagina = CInt(pmt.GetOtrosDatos("pagina", "1"))

            ' The literal #Null# marker is treated as having no budget name.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If

            ' cargamos las variables booleanas de inicio
            con_observaciones = IIf(pmt.GetOtrosDatos("con_observaciones", "NO") = "SI", True, False)
            ' Each option is True only for the exact stored value SI; any other value, or a
            ' missing key that yields the NO default, gives False.
            con_adjuntos = IIf(pmt.GetOtrosDatos("con_adjuntos", "NO") = "SI", True, False)
            con_textos = IIf(pmt.GetOtrosDatos("con_textolargo", "NO") = "SI", True, False)
            con_precios = IIf(pmt.GetOtrosDatos("con_precios", "NO") = "SI", True, False)
            con_lineas = IIf(pmt.GetOtrosDatos("con_lineas", "NO") = "SI", True, False)
            ' indices_por_codigo switches item indices from position-based to chapter-code-based
            ' in both loaders below. con_nulos makes every item print regardless of notes or
            ' attachments.
            indices_por_codigo = IIf(pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI", True, False)
            con_nulos = IIf(pmt.GetOtrosDatos("todas_partidas", "NO") = "SI", True, False)
            con_logo = IIf(pmt.GetOtrosDatos("con_logo", "NO") = "SI", True, False)

            ' crea la base
            CrearInformeBase_Observaciones()

            ' cargamos las preferencias
            sqlquery = "INSERT INTO Preferencias(con_textolargo, con_precios, con_observaciones, con_adjuntos, con_logo, con_numero_pagina) VALUES(" _
                    & con_textos & ", " & con_precios & ", " & con_observaciones & ", " & con_adjuntos & ", " _
                    & con_logo & ", True)"
            ' Preferencias and PreferenciasSP receive the same flags and differ only in
            ' con_numero_pagina, which is True here and False in the second row; the Booleans are
            ' concatenated into the SQL as text.
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            cmd.ExecuteNonQuery()

            sqlquery = "INSERT INTO PreferenciasSP(con_textolargo, con_precios, con_observaciones, con_adjuntos, con_logo, con_numero_pagina) VALUES(" _
                    & con_textos & ", " & con_precios & ", " & con_observaciones & ", " & con_adjuntos & ", " _
                    & con_logo & ", False)"
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            cmd.ExecuteNonQuery()

            ' The logo is resolved in up to three steps: the global setting path when imgLogoAll
            ' is SI, otherwise the budget's own path, then a file of the stored name in folder 0
            ' of the budget's attachments. A found file is copied to a fixed temp file; when none
            ' exists, that temp file is deleted so a previous logo cannot reappear.
            If con_logo Then
                ' cargamos la imagen del logo
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If
                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
                End If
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

            ' otros datos
            sqlquery = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo) VALUES(11, ?, ?, ?, ?, " _
                    & numero_pagina & ", '')"
            ' OleDb binds ? placeholders by position and ignores the names, so the AddWithValue
            ' calls must follow the order of the ? marks. If(x, "") turns Nothing into an empty
            ' string, while numListado 11 and the page number go in as literals.
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            cmd.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
            cmd.Parameters.AddWithValue("@cab1", If(cabecera1, ""))
            cmd.Parameters.AddWithValue("@cab2", If(cabecera2, ""))
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.ExecuteNonQuery()

            ' Vemos que parte del presupuesto imprimimos
            If tipo_seleccion = "TODO" Then
                sqlquery = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ElseIf tipo_seleccion = "INTERVALO" Then
                sqlquery = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & " AND [posicion]<=" & capitulo_final & " ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_CAPITULOS" Then
                ' The leading False lets each selected row be appended as OR ([idx]=n). With
                ' nothing selected the query stays valid and returns no rows. Rows 2 to Count-2
                ' are scanned, so the first two and the last grid rows are never considered, and
                ' rows with idx 0 or less are skipped.
                sqlquery = "SELECT idx FROM Descomposiciones WHERE (False"
                For i = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    id_concepto_hijo = frmGrid1.FlexGrid.GetData(i, "idx")
                    If id_concepto_hijo > 0 And frmGrid1.FlexGrid.Rows.Item(i).Selected Then
                        sqlquery &= " OR ([idx]=" & id_concepto_hijo & ")"
                    End If
                Next
                sqlquery &= ") ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_PARTIDAS" Then 'tomamos un solo nivel
                ' For item selection, only rows whose hijo is the last node of ruta_grid1 are
                ' taken, so a single chapter level is listed and totals are turned off.
                sqlquery = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & CLng(GetLastNode(ruta_grid1))
                con_totales = False
            End If

            ' creamos data_view con los capitulos
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, pmt.cnn)
            data_adapter = New System.Data.OleDb.OleDbDataAdapter(cmd)
            data_set = New DataSet
            data_adapter.Fill(data_set, "Capitulos")
            data_view = New DataView(data_set.Tables("Capitulos"))

            ' rellenamos Capitulos
            For i = 0 To data_view.Count - 1

                ' cargamos las partidas del capitulo
                id_concepto_hijo = data_view.Item(i)("idx")

                ' cargamos la partida
                partida = pmt.Partida(id_concepto_hijo)

                ' hallamos la clave foránea a concepto
                id_concepto_hijo = partida.GetDataLong("hijo")

                ' cargamos el concepto hijo que es el capítulo buscado
                concepto = pmt.Concepto(id_concepto_hijo)

                ' hallamos el código y el nombre del concepto hijo
                cod_partida = concepto.GetDataCodigo
                ' The chapter's code and short text come from the concept, while its notes come
                ' from the partida row that links to it.
                txt_partida = concepto.GetDataTextoCorto
                txt_observaciones = partida.GetDataString("notas")

                ' hallamos los importes
                If tipo_listado = "REAL" Then
                    imp = partida.GetDataDecimal("imp_real")
                Else
                    imp = partida.GetDataDecimal("imp_tipo")
                End If

                ' hallamos la posición
                pos_partida = partida.GetDataPosicion()

                ' introducimos los datos en la tabla capitulos
                sqlquery = "INSERT INTO Capitulos(codigo, nombre, id, observaciones) VALUES(?, ?, " & pos_partida & ", ?)"
                ' Capitulos.id receives the chapter's position, which later becomes the numeric
                ' base for item ids and indices. Because codigo is UNIQUE, a chapter code that
                ' appears twice makes this insert throw and ends the listing.
                cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
                cmd.Parameters.AddWithValue("@codigo", If(cod_partida, ""))
                cmd.Parameters.AddWithValue("@nombre", If(txt_partida, ""))
                cmd.Parameters.AddWithValue("@observaciones", If(txt_observaciones, ""))
                cmd.ExecuteNonQuery()

            Next i

            ' cargamos en un dataview los capitulos
            sqlquery = "SELECT * FROM Capitulos ORDER BY id"
            ' Re-reading from the report database returns the chapters sorted by position,
            ' regardless of the selection query's order.
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            data_adapter = New System.Data.OleDb.OleDbDataAdapter(cmd)
            data_set = New DataSet
            data_adapter.Fill(data_set, "Capitulos")
            data_view = New DataView(data_set.Tables("Capitulos"))

            ' inicio de la barra de progreso
            frmMain.IniciarBarraProgreso(data_view.Count * 100)

            ' cargamos las partidas de los capitulos principales
            For i = 0 To data_view.Count - 1
                ' Each chapter owns a 100-unit slice of the bar. For example, with 5 chapters the
                ' total is 500, and the chapter at i=2 spans 200 to 300.
                frmMain.AsignarPorcentajeProgreso((i) * 100)
                pos_cap_padre = TLng(data_view.Item(i).Item("id").ToString) ' base 1
                ' Item ids start at position*10000+1, e.g. 30001 for chapter position 3.
                ' PartidasCapitulos.id therefore stays unique across chapters only while a chapter
                ' uses fewer than 10000 ids.
                id_capitulo_padre = pos_cap_padre * 10000 + 1
                ' sub_id restarts at 1 for each top-level chapter and is passed ByRef, so
                ' numbering continues through all of that chapter's subchapters.
                sub_id = 1
                cod_partida = data_view.Item(i).Item("codigo").ToString
                ' The chapter code is passed twice: once as the fixed top-level chapter stored in
                ' every row, and once as the first node to expand.
                CargarPartidasListado_Observaciones(cod_partida, cod_partida, pos_cap_padre, sub_id, 1, id_capitulo_padre, (i) * 100, (i + 1) * 100)
                ' DoEvents lets the form repaint the progress bar and info text between chapters.
                My.Application.DoEvents()
            Next i

            ' terminamos la barra de progreso
            frmMain.AsignarPorcentajeProgreso(data_view.Count * 100)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            ' borramos los capitulos vacios
            sqlquery = "DELETE * FROM Capitulos WHERE (NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos))"
            ' Chapters whose code never appears in PartidasCapitulos.capitulo are dropped. A
            ' chapter whose items all fail the filter therefore disappears, unless an empty
            ' subchapter under it left a placeholder row; an empty chapter keeps its own
            ' placeholder and stays.
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            cmd.ExecuteNonQuery()

            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            sqlquery = "SELECT * FROM PartidasCapitulos"
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            data_adapter = New System.Data.OleDb.OleDbDataAdapter(cmd)
            ' The five report tables are loaded into informe_ds under their own names, and
            ' WriteXml then stores schema and data together in the file ruta_informe_base plus
            ' .xml.
            data_adapter.Fill(informe_ds, "PartidasCapitulos")

            sqlquery = "SELECT * FROM Capitulos"
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            data_adapter = New System.Data.OleDb.OleDbDataAdapter(cmd)
            data_adapter.Fill(informe_ds, "Capitulos")

            sqlquery = "SELECT * FROM Preferencias"
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            data_adapter = New System.Data.OleDb.OleDbDataAdapter(cmd)
            data_adapter.Fill(informe_ds, "Preferencias")

            sqlquery = "SELECT * FROM PreferenciasSP"
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            data_adapter = New System.Data.OleDb.OleDbDataAdapter(cmd)
            data_adapter.Fill(informe_ds, "PreferenciasSP")

            sqlquery = "SELECT * FROM otrosDatos"
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            data_adapter = New System.Data.OleDb.OleDbDataAdapter(cmd)
            data_adapter.Fill(informe_ds, "otrosDatos")


            ' escribimos el XML
            informe_ds.WriteXml(ruta_informe_base & ".xml", System.Data.XmlWriteMode.WriteSchema)

            ' terminamos la barra de progreso
            frmMain.DesactivarBarraProgreso()

            ' cargamos el informe
            CargarVistaPrevia("LO")

            frmMain.Cursor = Cursors.Default

        Catch ex As Exception

            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' The user sees only a generic message, while the exception text goes to the log.
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_Observaciones: " & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Creates the base file and the five tables used by the observations listing on a new
    ''' informe_cnn connection. Because Capitulos.codigo and PartidasCapitulos.id are UNIQUE,
    ''' duplicate chapter codes or repeated item ids make later inserts fail.
    ''' </summary>
    Private Sub CrearInformeBase_Observaciones()

        Dim cmd As System.Data.OleDb.OleDbCommand, sqlquery As String

        ' creamos el fichero base
        CrearInformeBase()

        ' establecemos la conexión al informe base
        informe_cnn = New System.Data.OleDb.OleDbConnection
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        sqlquery = "CREATE TABLE Capitulos([codigo] TEXT(30) UNIQUE, [nombre] TEXT(100), [id] LONG, [observaciones] LONGTEXT)"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.ExecuteNonQuery()

        ' capitulo holds the top-level chapter code and idCap the printed index. Both are indexed
        ' below, and capitulo is the column the empty-chapter delete matches against.
        sqlquery = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), [capitulo] TEXT(30), [partida] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [textolargo] LONGTEXT, [precio] DOUBLE, [cantidad] DOUBLE,  [cantidadCert] DOUBLE, [esCap] LOGICAL, [prof] LONG, [observaciones] LONGTEXT, [archivos_adjuntos] LONGTEXT, [id] LONG UNIQUE)"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.ExecuteNonQuery()

        sqlquery = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.ExecuteNonQuery()

        sqlquery = "CREATE INDEX indice2 ON PartidasCapitulos(capitulo)"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.ExecuteNonQuery()

        sqlquery = "CREATE TABLE Preferencias([con_textolargo] LOGICAL, [con_precios] LOGICAL, [con_observaciones] LOGICAL, " _
                & "[con_adjuntos] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.ExecuteNonQuery()

        sqlquery = "CREATE TABLE PreferenciasSP([con_textolargo] LOGICAL, [con_precios] LOGICAL, [con_observaciones] LOGICAL, " _
                & "[con_adjuntos] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.ExecuteNonQuery()

        sqlquery = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), " _
                & "[fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100))"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Expands one chapter node recursively. capitulo_padre stays the top-level code at every
    ''' depth, and capitulo_hijo is the node being expanded. sub_id and id are ByRef counters shared
    ''' with the caller, so numbering continues across subchapters, and inicio_progreso to
    ''' fin_progreso bounds this node's slice of the progress bar.
    ''' </summary>
    Private Sub CargarPartidasListado_Observaciones(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, ByVal prof As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)

        ' cargamos las partidas del capitulo_padre
        ' es recursiva para cargar los subcapitulos

        Dim flag As Boolean, partida As clsPartida
        Dim cmd As System.Data.OleDb.OleDbCommand, sqlquery, aux As String
        Dim concepto, capitulo_padre_concepto As clsConcepto
        Dim descomposicion As clsDescomposicion
        Dim posicion As Integer
        Dim id_concepto_hijo As Long
        Dim j, l As Integer
        Dim codigo_partida, observaciones As String
        Dim incremento_progreso As Decimal
        Dim progreso, progreso_sig As Integer
        Dim length As Integer

        ' cargamos la descomposición del capítulo
        capitulo_padre_concepto = pmt.Concepto(capitulo_hijo)
        ' The node is looked up by its code rather than by id, and its descomposicion supplies the
        ' child rows read in the loop.
        descomposicion = capitulo_padre_concepto.Descomposicion

        length = descomposicion.numeroHijos

        ' hallamos el incremento de cada partida en la barra de progreso
        l = fin_progreso - inicio_progreso
        ' The slice is split evenly among the children; for example, 200..300 with 4 children
        ' gives 25 per child. With no children the increment stays 0 and is not used.
        If length > 0 Then incremento_progreso = CDec(l) / length

        ' cargamos el indice
        If length = 0 Then
            ' A node with no children gets a placeholder row with empty texts, zero amounts, depth
            ' 0 and the current id. This row keeps an empty top-level chapter from being removed
            ' by the later delete; sub_id is not advanced here.
            If indices_por_codigo Then
                aux = capitulo_hijo & "." & Format3N(sub_id.ToString)
            Else
                aux = pos_cap_padre.ToString & "." & Format3N(sub_id.ToString)
            End If
            sqlquery = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, cantidad, precio, " _
                    & "cantidadCert, esCap, ud, prof, id, observaciones, archivos_adjuntos) VALUES(?, ?, '" _
                    & "', '" & "', '" & "', '" & "0" & "', '" & "0" & "', '" & "0" & "', " & False & ", '" & "', " _
                    & 0 & ", " & id & ", '" & "', '')"
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
            ' Only idCap and capitulo are bound as parameters; every other value is a literal in
            ' the SQL.
            cmd.Parameters.AddWithValue("@idCap", aux)
            cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
            cmd.ExecuteNonQuery()
        End If

        ' cargamos las partidas en descomposiciones
        For j = 0 To length - 1

            ' calculamos el porcentaje del progreso real
            progreso = inicio_progreso + Floor(j * incremento_progreso)
            ' Child j reports the slice start plus floor(j*increment); for example, 200 +
            ' floor(2*25) = 250.
            frmMain.AsignarPorcentajeProgreso(progreso)
            ' id_concepto_hijo is reused: it first holds the descomposition row's idx, then the
            ' partida's hijo key to the concept.
            id_concepto_hijo = descomposicion.data_view.Item(j)("idx")

            ' cargamos la partida j
            partida = pmt.Partida(id_concepto_hijo)
            flag = False

            ' hallamos la clave foránea a concepto
            id_concepto_hijo = partida.GetDataLong("hijo")

            ' cargamos el concepto hijo
            concepto = pmt.Concepto(id_concepto_hijo)

            ' hallamos el código de la partida
            codigo_partida = concepto.GetDataCodigo

            ' actualizamos frmMain.txtInfo
            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo_partida

            ' hallamos pos_partida
            If concepto.esCapitulo Then

                ' éste es un capítulo

                id += 1
                ' A subchapter gets the sub-slice from its own progress to the next child's, e.g.
                ' 250 to 275, and is expanded one level deeper with the same top-level code and
                ' shared counters. id is advanced before the call and again after it, so the
                ' subchapter itself consumes one id.
                progreso_sig = inicio_progreso + Floor((j + 1) * incremento_progreso)
                CargarPartidasListado_Observaciones(capitulo_padre, codigo_partida, pos_cap_padre, sub_id, prof + 1, id, progreso, progreso_sig)

            Else

                ' ésta no es un capítulo

                ' definimos si cumple la codición de ser impresa 
                flag = False
                ' For item selection, the grid row is the stored position plus one, and only
                ' selected rows print.
                If tipo_seleccion = "SELECCION_PARTIDAS" Then
                    posicion = partida.GetDataPosicion + 1
                    flag = frmGrid1.FlexGrid.Rows.Item(posicion).Selected
                Else
                    If con_nulos Then ' se imprimen todas
                        flag = True
                    Else
                        ' Without con_nulos, the filter depends on two flags. With observations
                        ' off, only items with attachments print, including when both flags are
                        ' off. With attachments off, only items with non-empty notes print. With
                        ' both on, either condition is enough.
                        If Not con_observaciones Then
                            flag = concepto.tieneAdjuntos
                        ElseIf Not con_adjuntos Then
                            observaciones = partida.GetDataString("notas")
                            flag = Not (observaciones = "")
                        Else
                            observaciones = partida.GetDataString("notas")
                            flag = Not (observaciones = "") Or concepto.tieneAdjuntos
                        End If
                    End If
                End If

                If flag Then
                    ' sub_id and id are passed by value here, so the inserted row uses their
                    ' current values without changing the counters.
                    AgregarPartidaListado_Observaciones(partida, capitulo_padre, capitulo_hijo, pos_cap_padre, sub_id, prof, id)
                End If

                ' sub_id advances for every non-chapter item, printed or not, so indices have gaps
                ' where items were filtered out.
                sub_id += 1

            End If

            ' id advances for every child, so filtered-out items also consume an id.
            id += 1

        Next j

    End Sub

    ''' <summary>
    ''' Writes one item row to PartidasCapitulos using the index counters it is given. Code, unit,
    ''' texts and price come from the concept behind the partida, while quantities and notes come
    ''' from the partida row.
    ''' </summary>
    Private Sub AgregarPartidaListado_Observaciones(ByRef partida As clsPartida, _
        ByVal capitulo_padre As String, _
        ByVal capitulo_hijo As String, _
        ByVal pos_cap_padre As Long, _
        ByVal sub_id As Integer, _
        ByVal prof As Integer, _
        ByVal id As Long)

        ' agregamos la partida al listado

        Dim id_concepto_hijo As Long
        Dim texto_corto, texto_largo As String, aux As String
        Dim concepto As clsConcepto
        Dim cmd As System.Data.OleDb.OleDbCommand, sqlquery As String
        Dim cantidad, cantidadCert As Decimal
        Dim precio As Decimal
        Dim identificador, codigo_partida, unidades, observaciones As String
        Dim data_adapter As OleDb.OleDbDataAdapter
        Dim data_set As DataSet
        Dim adjuntos As DataView
        Dim nombre_archivo As String
        Dim i As Integer

        ' The index prefix is the node code when indices_por_codigo is set, otherwise the top
        ' chapter position. The prefix is followed by a dot and the Format3N form of sub_id,
        ' matching the placeholder rows of the recursive loader.
        If indices_por_codigo Then
            identificador = capitulo_hijo & "." & Format3N(sub_id.ToString)
        Else
            identificador = pos_cap_padre.ToString & "." & Format3N(sub_id.ToString)
        End If

        ' cargamos el concepto hijo
        id_concepto_hijo = partida.GetDataLong("hijo")
        concepto = pmt.Concepto(id_concepto_hijo)

        ' hallamos el código de la partida
        codigo_partida = concepto.GetDataCodigo

        ' hallamos las unidades de la partida
        unidades = concepto.GetDataUnidades

        ' hallamos el texto corto
        texto_corto = concepto.GetDataTextoCorto
        ' The short text is cut to 100 characters to fit its TEXT(100) column.
        If texto_corto.Length > 100 Then texto_corto = texto_corto.Substring(0, 100)

        ' hallamos el texto largo
        texto_largo = concepto.GetDataTextoLargo

        ' hallamos las cantidades
        cantidad = partida.GetDataDecimal("cant_real")
        ' cantidad comes from cant_real and cantidadCert from cant_cert, both read from the
        ' partida row rather than the concept.
        cantidadCert = partida.GetDataDecimal("cant_cert")

        ' hallamos el precio
        precio = concepto.GetDataPrecio

        ' hallamos las observaciones
        observaciones = partida.GetDataString("notas")

        ' hallamos los archivos adjuntos sueltos
        aux = ""
        ' Attachment names are listed one per line, numbered in posicion order. For example, two
        ' files give "1) a.pdf", CRLF, "2) b.jpg"; the trailing CRLF is trimmed so the field has
        ' no empty last line.
        If concepto.tieneAdjuntos Then
            sqlquery = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & id_concepto_hijo & " ORDER BY [posicion]"
            cmd = New System.Data.OleDb.OleDbCommand(sqlquery, pmt.cnn)
            data_adapter = New System.Data.OleDb.OleDbDataAdapter(cmd)
            data_set = New DataSet
            data_adapter.Fill(data_set, "Adjuntos")
            adjuntos = New DataView(data_set.Tables("Adjuntos"))
            ' cargamos los nombres de los archivos adjuntos
            For i = 0 To adjuntos.Count - 1
                nombre_archivo = adjuntos(i)("nombre_archivo")
                aux &= (i + 1) & ") " & nombre_archivo & vbCrLf
            Next
            ' Eliminamos los retornos de carro y avances de línea finales si existen
            aux = aux.TrimEnd(ControlChars.Cr, ControlChars.Lf)
        End If

        ' Quantities and price are concatenated into the SQL as quoted text, while the texts go
        ' through eight ? parameters whose order must match the AddWithValue calls below.
        sqlquery = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, cantidad, precio, " _
                & "cantidadCert, esCap, ud, prof, id, observaciones, archivos_adjuntos) VALUES(?, ?, ?, ?, ?, '" _
                & cantidad & "', '" & precio & "', '" & cantidadCert & "', " & False & ", ?, " _
                & prof & ", " & id & ", ?, ?)"
        cmd = New System.Data.OleDb.OleDbCommand(sqlquery, informe_cnn)
        cmd.Parameters.AddWithValue("@idCap", identificador)
        cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
        cmd.Parameters.AddWithValue("@partida", If(codigo_partida, ""))
        cmd.Parameters.AddWithValue("@textocorto", texto_corto)
        cmd.Parameters.AddWithValue("@textolargo", If(texto_largo, ""))
        cmd.Parameters.AddWithValue("@ud", If(unidades, ""))
        cmd.Parameters.AddWithValue("@observaciones", If(observaciones, ""))
        cmd.Parameters.AddWithValue("@archivos_adjuntos", aux)
        cmd.ExecuteNonQuery()

    End Sub

End Module
