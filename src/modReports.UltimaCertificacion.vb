' Builds the "last certification" comparison report by filling a scratch Jet database with one row
' per selected top-level chapter and one row per nested subchapter or item, then loading those
' tables into informe_ds and opening preview "UC". CargarListado_UltimaCertificacion reads the
' options, calls CrearInformeBase_UltimaCertificacion to open informe_cnn and create the tables,
' writes the chapter rows, then calls CargarPartidasListado_UltimaCertificacion for each chapter.
' That method walks the decomposition tree recursively, writes subchapter rows itself and passes
' items to AgregarPartidaListado_UltimaCertificacion. The helpers read the module-level flags set
' at the start, and a ByRef id counter keeps PartidasCapitulos.id distinct across the recursion.
Partial Module modReports

    ''' <summary>
    ''' Any exception raised here or in the helpers ends up in the Catch, which clears the progress
    ''' bar and cursor, shows a generic message and logs the text, so a half-filled report is never
    ''' previewed.
    ''' </summary>
    Public Sub CargarListado_UltimaCertificacion()
        Try
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            Dim cabecera1, cabecera2 As String
            ' Headers are cut to 100 characters because the cab1 and cab2 columns of otrosDatos
            ' are TEXT(100).
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            Dim fecha As String = pmt.GetOtrosDatos("fecha", "")
            ' A non-numeric "pagina" value makes CInt throw, which is handled by the outer Catch.
            Dim pagina As Integer = CInt(pmt.GetOtrosDatos("pagina", "1"))
            Dim nombre_presupuesto As String = pmt.titulo
            titulo = "COMPARATIVA CERTIFICACIÓN " + pmt.GetOtrosDatos("tituloCert", "")

            ' Options are stored as "SI"/"NO" text, and any value other than exactly "SI" turns
            ' the flag off; con_nulos, indices_por_codigo and con_logo are read again later in
            ' this module.
            con_porcentajes = pmt.GetOtrosDatos("con_porcentajes", "NO") = "SI"
            con_cantidades = pmt.GetOtrosDatos("con_cantidades", "NO") = "SI"
            indices_por_codigo = (pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI")
            con_nulos = pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI"
            con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")

            ' Must run before any insert below, because it opens informe_cnn and creates every
            ' table they write to.
            CrearInformeBase_UltimaCertificacion()
            ' Preferencias and PreferenciasSP get the same flags and differ only in
            ' con_numero_pagina, True in the first and False in the second.
            Dim sql As String = "INSERT INTO Preferencias(con_cantidad, con_porcentajes, con_logo, con_numero_pagina) VALUES(" & con_cantidades & ", " & con_porcentajes & ", " & con_logo & ", True)"
            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()
            sql = "INSERT INTO PreferenciasSP(con_cantidad, con_porcentajes, con_logo, con_numero_pagina) VALUES(" & con_cantidades & ", " & con_porcentajes & ", " & con_logo & ", False)"
            cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            ' Picks the top-level rows (padre=0) to report, according to tipo_seleccion, always
            ' ordered by posicion.
            If tipo_seleccion = "TODO" Then
                sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ElseIf tipo_seleccion = "INTERVALO" Then
                sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & " AND [posicion]<=" & capitulo_final & " ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_CAPITULOS" Then
                ' The query starts with "(False" so that each selected grid row can append " OR
                ' (...)"; with nothing selected it returns no chapters. Only rows 2 through
                ' Rows.Count-2 are scanned, and rows with idx <= 0 are ignored.
                sql = "SELECT idx FROM Descomposiciones WHERE (False"
                For i As Integer = 2 To (frmGrid1.FlexGrid.Rows.Count - 2)
                    Dim id As Long = frmGrid1.FlexGrid.GetData(i, "idx")
                    If (id > 0) And frmGrid1.FlexGrid.Rows(i).Selected Then
                        sql += " OR ([idx]=" & id & ")"
                    End If
                Next
                sql += ") ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_PARTIDAS" Then
                ' In item-selection mode, the only top-level row taken is the one whose hijo is
                ' the last node of ruta_grid1, and totals are turned off.
                sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & CLng(GetLastNode(ruta_grid1))
                con_totales = False
            End If

            Dim tot_real_gen, tot_cert_gen As Decimal

            Dim padre As Long
            Dim cap_hijo As clsConcepto
            Dim id_hijo As Long
            Dim partida As clsPartida
            Dim nom_2 As String, ir, ic, impInt As Decimal, nom_21 As String
            Dim porc_actual As String
            Dim ipc As Decimal
            Dim pos As Long

            tot_real_gen = 0
            tot_cert_gen = 0
            ' This query reads the budget database (pmt.cnn), not the report database.
            cmd = New System.Data.OleDb.OleDbCommand(sql, pmt.cnn)
            Dim adp As New System.Data.OleDb.OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            Dim count As Integer
            adp.Fill(ds, "Capitulos")

            Dim dv As DataView
            dv = New DataView(ds.Tables("Capitulos"))
            For i As Integer = 0 To dv.Count - 1
                ' Each idx identifies a link row (partida) whose hijo is the chapter concept that
                ' supplies code and short text.
                padre = dv(i).Item("idx")
                partida = pmt.Partida(padre)
                id_hijo = partida.GetDataLong("hijo")
                cap_hijo = pmt.Concepto(id_hijo)
                nom_2 = cap_hijo.GetDataCodigo()
                nom_21 = cap_hijo.GetDataTextoCorto()
                ' The "tipo" amount is only used when more than one certification exists;
                ' otherwise importeTipo is written as 0.
                If num_cert > 1 Then
                    impInt = partida.GetDataDecimal("imp_tipo")
                Else
                    impInt = 0
                End If
                ir = partida.GetDataDecimal("imp_real")
                ic = partida.GetDataDecimal("imp_cert")
                pos = partida.GetDataPosicion

                ' Percentage rule: no real amount gives blank, no certified amount gives "0%",
                ' otherwise the value is rounded to a whole number. Example: ir=2000, ic=500 gives
                ' "25%".
                If ir = 0 Then
                    porc_actual = ""
                Else
                    If ic = 0 Then
                        porc_actual = "0%"
                    Else
                        ipc = RoundDec(100 * (ic / ir), 0)
                        porc_actual = ipc.ToString + "%"
                    End If
                End If

                tot_real_gen += ir
                tot_cert_gen += ic

                ' The id column holds the chapter position, which sets the order and seeds the
                ' item ids later. codigo is UNIQUE, so a repeated chapter code makes this insert
                ' throw into the Catch.
                sql = "INSERT INTO Capitulos(codigo, nombre, importe, importeCert, importeTipo, id, formula) VALUES(?, ?, '" & ir & "', '" & ic & "', '" & impInt & "', " & pos & ", '" & porc_actual & "')"
                cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
                cmd.Parameters.AddWithValue("@codigo", If(nom_2, ""))
                cmd.Parameters.AddWithValue("@nombre", If(nom_21, ""))
                cmd.ExecuteNonQuery()
            Next

            ' The chapters are re-read from the report database, ordered by position, so the items
            ' are generated in chapter order.
            sql = "SELECT * FROM Capitulos ORDER BY id"
            cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            adp = New System.Data.OleDb.OleDbDataAdapter(cmd)
            ds = New DataSet
            adp.Fill(ds, "Capitulos")
            dv = New DataView(ds.Tables("Capitulos"))
            ' Each chapter gets 100 progress units, [i*100, (i+1)*100), which the recursion splits
            ' among its children.
            frmMain.IniciarBarraProgreso(dv.Count * 100)
            For i As Integer = 0 To dv.Count - 1
                frmMain.AsignarPorcentajeProgreso(i * 100)
                pos = TLng(dv(i).Item("id").ToString)
                ' Each chapter gets its own block of row ids; for example, position 3 starts at
                ' 30001. The ids stay distinct only while a chapter uses fewer than 10000 values.
                id_hijo = pos * 10000 + 1
                ' count is passed ByRef as sub_id and numbers the items of this chapter,
                ' restarting at 1 for each chapter.
                count = 1
                nom_2 = dv(i).Item("codigo").ToString
                impInt = TDec(dv(i).Item("importe").ToString)
                ' Here "importe" holds the real amount, so chapters with a zero real amount are
                ' skipped unless null concepts are requested.
                If con_nulos Or (impInt <> 0) Then
                    ' The chapter code is passed as both parent and child: the child is the node
                    ' to expand, while the parent stays fixed as the top-level code stored in
                    ' every nested row.
                    CargarPartidasListado_UltimaCertificacion(nom_2, nom_2, pos, count, id_hijo, i * 100, (i + 1) * 100)
                End If

                ' Lets the UI repaint the progress bar between chapters.
                My.Application.DoEvents()
            Next

            frmMain.AsignarPorcentajeProgreso(dv.Count * 100)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            ' The overall percentage uses the same rule as each row, applied to the summed totals,
            ' for example 500 of 2000 giving "25%".
            If tot_real_gen = 0 Then
                porc_actual = ""
            Else
                If tot_cert_gen = 0 Then
                    porc_actual = "0%"
                Else
                    porc_actual = RoundDec((100 * tot_cert_gen / tot_real_gen), 0) & "%"
                End If
            End If

            ' The logo is taken from the global setting or from the budget's own setting, with the
            ' attachments folder "\0\" as a fallback. If no file exists, the temporary logo is
            ' deleted; otherwise it is copied to that fixed temporary file.
            If con_logo = True Then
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

            ' numListado is fixed at 10. totalReal comes from pmt.totalReal(), not from
            ' tot_real_gen, which only sums the selected chapters.
            sql = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, porcentaje, totalReal) VALUES(10, ?, ?, ?, ?, " & pagina & ", ?, '" & porc_actual & "', '" & pmt.totalReal() & "')"
            cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            cmd.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
            cmd.Parameters.AddWithValue("@cab1", If(cabecera1, ""))
            cmd.Parameters.AddWithValue("@cab2", If(cabecera2, ""))
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@titulo", If(titulo, ""))
            cmd.ExecuteNonQuery()

            frmMain.txtInfo.Text = ""

            ' Removes chapters that ended up with no rows in PartidasCapitulos, for example when
            ' every item was filtered out. This must run after all items are written.
            sql = "DELETE * FROM Capitulos WHERE NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos)"
            cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()


            ' A fresh DataSet is built, and all five report tables are loaded under their own
            ' table names.
            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            sql = "SELECT * FROM Capitulos"
            cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            adp = New System.Data.OleDb.OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "Capitulos")
            sql = "SELECT * FROM otrosDatos"
            cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            adp = New System.Data.OleDb.OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "otrosDatos")
            sql = "SELECT * FROM PartidasCapitulos"
            cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            adp = New System.Data.OleDb.OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "PartidasCapitulos")
            sql = "SELECT * FROM Preferencias"
            cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            adp = New System.Data.OleDb.OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "Preferencias")
            sql = "SELECT * FROM PreferenciasSP"
            cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
            adp = New System.Data.OleDb.OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "PreferenciasSP")
            frmMain.DesactivarBarraProgreso()

            ' Runs only after every table has been loaded and the progress bar has been hidden.
            CargarVistaPrevia("UC")

            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_UltimaCertificacion: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Creates the report schema on informe_cnn, a Jet 4.0 connection to ruta_informe_base that is
    ''' opened after CrearInformeBase runs and left open for the inserts that follow.
    ''' </summary>
    Private Sub CrearInformeBase_UltimaCertificacion()

        CrearInformeBase()

        informe_cnn = New System.Data.OleDb.OleDbConnection
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        ' codigo is UNIQUE, so each chapter code can appear only once.
        Dim sql As String = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, [nombre] TEXT(100), [importe] DOUBLE, [importeCert] DOUBLE, [importeTipo] DOUBLE, [id] LONG, [formula] TEXT(100))"
        Dim cmd As New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
        cmd.ExecuteNonQuery()

        ' id is UNIQUE, which is why callers give out ids from a shared counter. ud is only 3
        ' characters, enough for the "tit" marker written on subchapter rows.
        sql = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), [capitulo] TEXT(30), [partida] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [cantidad] DOUBLE, [cantidadCert] DOUBLE, [cantidadTipo] DOUBLE, [precio] DOUBLE, [importe] DOUBLE, [importeCert] DOUBLE, [importeTipo] DOUBLE, [esCap] LOGICAL, [condiciones] TEXT(100), [formula] TEXT(100), [id] LONG UNIQUE)"
        cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
        cmd.ExecuteNonQuery()
        sql = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
        cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
        cmd.ExecuteNonQuery()
        sql = "CREATE INDEX indice2 ON PartidasCapitulos(capitulo)"
        cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
        cmd.ExecuteNonQuery()

        sql = "CREATE TABLE Preferencias([con_cantidad] LOGICAL, [con_porcentajes] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
        cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
        cmd.ExecuteNonQuery()
        sql = "CREATE TABLE PreferenciasSP([con_cantidad] LOGICAL, [con_porcentajes] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
        cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
        cmd.ExecuteNonQuery()

        sql = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100), [porcentaje] TEXT(50), [totalReal] DOUBLE)"
        cmd = New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Recursively writes the children of capitulo_hijo. sub_id and id are ByRef so that numbering
    ''' continues across every nesting level, and [inicio_progreso, fin_progreso) is the progress
    ''' range handed to this node.
    ''' </summary>
    Private Sub CargarPartidasListado_UltimaCertificacion(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)

        Dim descomposicion As clsDescomposicion = pmt.Concepto(capitulo_hijo).Descomposicion
        Dim hijos As Integer = descomposicion.numeroHijos
        Dim idx, partida As Long
        Dim imp_real, imp_cert As Decimal
        Dim es_partida As Boolean
        Dim dif_prog As Integer = fin_progreso - inicio_progreso
        Dim inc_prog As Decimal
        ' The range is split evenly among the children; for example, 100 units and 4 children give
        ' 25 each, so child 2 starts at 50. The guard avoids dividing by zero when there are no
        ' children.
        If hijos > 0 Then inc_prog = CDec(dif_prog) / hijos
        Dim idx_padre As Integer
        Dim partida_obj As clsPartida
        Dim concepto_obj As clsConcepto
        Dim cod As String

        For i As Integer = 0 To hijos - 1
            idx_padre = inicio_progreso + Floor(i * inc_prog)
            frmMain.AsignarPorcentajeProgreso(idx_padre)
            idx = descomposicion.data_view(i)("idx")
            partida_obj = pmt.Partida(idx)

            es_partida = False
            partida = partida_obj.GetDataLong("hijo")
            concepto_obj = pmt.Concepto(partida)
            cod = concepto_obj.GetDataCodigo()
            frmMain.txtInfo.Text = capitulo_hijo & "." & cod
            ' A subchapter is included when null concepts are requested or its certified amount is
            ' nonzero (top-level chapters are tested on the real amount instead).
            If concepto_obj.esCapitulo Then
                es_partida = False
                If con_nulos Or (partida_obj.GetDataDecimal("imp_cert") <> 0) Then es_partida = True
                If es_partida Then

                    'insertamos el capítulo (partida multiconcepto) 
                    Dim impInt As Decimal
                    Dim nom_21 As String
                    nom_21 = concepto_obj.GetDataTextoCorto()
                    If num_cert > 1 Then
                        impInt = partida_obj.GetDataDecimal("imp_tipo")
                    Else
                        impInt = 0
                    End If
                    imp_real = partida_obj.GetDataDecimal("imp_real")
                    imp_cert = partida_obj.GetDataDecimal("imp_cert")

                    Dim porc_actual As String
                    If imp_real = 0 Then
                        porc_actual = ""
                    Else
                        If imp_cert = 0 Then
                            porc_actual = "0%"
                        Else
                            Dim pd As Decimal = RoundDec((100 * (imp_cert / imp_real)), 0)
                            porc_actual = pd.ToString + "%"
                        End If
                    End If


                    Dim sql As String
                    ' Subchapter rows use idCap "-", esCap True and ud "tit", and their capitulo
                    ' is the top-level code, not the direct parent.
                    sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importe, importeCert, importeTipo, esCap, ud, id, formula) VALUES('" + "-" + "', ?, ?, ?, '" & imp_real & "', '" & imp_cert & "', '" & impInt & "', True, '" & "tit" & "', " & id & ", '" + porc_actual + "')"
                    Dim cmd As New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
                    cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
                    cmd.Parameters.AddWithValue("@partida", If(cod, ""))
                    cmd.Parameters.AddWithValue("@textocorto", If(nom_21, ""))
                    cmd.ExecuteNonQuery()
                    id += 1

                    Dim idx_padre_f As Integer = inicio_progreso + Floor((i + 1) * inc_prog)
                    ' Recurses into this subchapter with its own slice of the progress range, so
                    ' its items keep the same top-level capitulo and keep sharing the counters.
                    CargarPartidasListado_UltimaCertificacion(capitulo_padre, cod, pos_cap_padre, sub_id, id, idx_padre, idx_padre_f)
                Else
                    id += 1
                End If
            Else
                'partida
                es_partida = False
                ' In item-selection mode, inclusion follows the grid row at position+1; otherwise
                ' an item is included if null concepts are requested or its certified quantity is
                ' nonzero.
                If tipo_seleccion = "SELECCION_PARTIDAS" Then
                    Dim pos As Integer = partida_obj.GetDataPosicion + 1
                    es_partida = frmGrid1.FlexGrid.Rows(pos).Selected
                Else
                    If con_nulos Or (partida_obj.GetDataDecimal("cant_cert") <> 0) Then es_partida = True
                End If



                If es_partida Then AgregarPartidaListado_UltimaCertificacion(partida_obj, capitulo_padre, capitulo_hijo, pos_cap_padre, sub_id, id)
                ' sub_id increases for every item visited, included or not, so the numbers keep
                ' gaps. For example, with the second of three items excluded, the written rows are
                ' numbered 1 and 3.
                sub_id += 1
            End If
            ' Each child uses at least one id, whether or not a row was written.
            id += 1


        Next

    End Sub

    ''' <summary>
    ''' Writes one item row using the id and sub_id chosen by the caller. It does not change either
    ''' counter, because the caller advances them.
    ''' </summary>
    Private Sub AgregarPartidaListado_UltimaCertificacion(ByRef partida As clsPartida, ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByVal sub_id As Integer, ByVal id As Long)


        Dim cantidadCert, cantidadTipo, cantidad, precio As Decimal
        Dim impInt As Decimal

        Dim idp As String
        ' The index prefix is either the code of the direct (sub)chapter or the position of the
        ' top-level chapter, followed by sub_id formatted by Format3N.
        If indices_por_codigo Then
            idp = capitulo_hijo & "." & Format3N(sub_id.ToString)
        Else
            idp = pos_cap_padre.ToString & "." & Format3N(sub_id.ToString)
        End If

        Dim hijo As Long
        hijo = partida.GetDataLong("hijo")

        Dim partida_obj As clsConcepto = pmt.Concepto(hijo)
        Dim codPartida As String = partida_obj.GetDataCodigo()
        Dim ud As String = partida_obj.GetDataUnidades()
        Dim nom_21 As String = partida_obj.GetDataTextoCorto()
        ' The text is cut to fit the TEXT(100) textocorto column.
        If nom_21.Length > 100 Then nom_21 = nom_21.Substring(0, 100)

        ' Quantities come from the link row, while the unit price comes from the item concept.
        cantidad = partida.GetDataDecimal("cant_real")
        cantidadCert = partida.GetDataDecimal("cant_cert")
        precio = partida_obj.GetDataPrecio

        ' With a single certification, both "tipo" values are written as 0.
        If num_cert > 1 Then
            cantidadTipo = partida.GetDataDecimal("cant_tipo")
            impInt = partida.GetDataDecimal("imp_tipo")
        Else
            cantidadTipo = 0
            impInt = 0
        End If
        Dim impr As Decimal = partida.GetDataDecimal("imp_real")
        Dim impc As Decimal = partida.GetDataDecimal("imp_cert")

        Dim ipc As Decimal
        Dim porc_actual As String
        ' Same percentage rule as the chapters; for example, impr=1200 and impc=300 give "25%".
        If impr = 0 Then
            porc_actual = ""
        Else
            If impc = 0 Then
                porc_actual = "0%"
            Else
                ipc = RoundDec((100 * impc / impr), 0)
                porc_actual = ipc.ToString + "%"
            End If
        End If

        Dim sql As String
        ' esCap False marks an item row, as opposed to the True used for subchapter rows.
        sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, cantidad, cantidadCert, cantidadTipo, precio, importe, importeCert, importeTipo, esCap, ud, id, formula) VALUES(?, ?, ?, ?, '" & cantidad & "', '" & cantidadCert & "', '" & cantidadTipo & "', '" & precio & "', '" & impr & "', '" & impc & "', '" & impInt & "', False, ?, " & id & ", '" & porc_actual & "')"
        Dim cmd As New System.Data.OleDb.OleDbCommand(sql, informe_cnn)
        cmd.Parameters.AddWithValue("@idCap", If(idp, ""))
        cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
        cmd.Parameters.AddWithValue("@partida", If(codPartida, ""))
        cmd.Parameters.AddWithValue("@textocorto", If(nom_21, ""))
        cmd.Parameters.AddWithValue("@ud", If(ud, ""))
        cmd.ExecuteNonQuery()

    End Sub

End Module
