' Builds the measurement listing's report data and exposes it through informe_ds.
' CargarListado_MedicionesLC first reads header text and listing options from pmt.GetOtrosDatos
' into module-level fields and calls CrearInformeBase_Mediciones before any insert through
' informe_cnn. It then selects root-level rows from Descomposiciones on pmt.cnn and writes one
' Capitulos row per chapter. A second pass over Capitulos hands each chapter to
' CargarPartidasListado_Mediciones. Finally it prunes chapters with no entries, flags the last
' one, stores preferences and copies six tables into informe_ds.
Imports System.Data.OleDb
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Module modReports


    'configuracion del informe actual, de clsInforme


    Public Sub CargarListado_MedicionesLC()

        ' cmd is reassigned for every statement, so each assignment replaces the previous command.
        Dim cmd As OleDbCommand
        Dim sSQL As String
        Dim g As clsPartida

        Dim i1 As Integer, i2 As Long, rc_hijo As Long, rc_posicion As Long, imp As Decimal, i_capitulo As Integer
        Dim nota_inferior As String
        Dim rc_codigo As String
        Dim texto_corto As String

        Try
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            'cargando el informe
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)   'redimensionamiento, arreglo temporal
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)   'redimensionamiento, arreglo temporal
            ' The third header falls back to pmt.titulo when no "NombreCabecera" value is stored.
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)  'redimensionamiento, arreglo temporal
            fecha = pmt.GetOtrosDatos("fecha", "")
            ' CInt throws on a non-numeric stored value, which sends control to the Catch block
            ' and abandons the whole listing.
            numero_pagina = CInt(pmt.GetOtrosDatos("pagina", "1"))
            ' The "#Null#" marker text becomes an empty budget name.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If
            'buscando opciones de listado
            nota_inferior = pmt.GetOtrosDatos("nota_inferior0", "")

            ' Each option is true only when its stored value equals "SI", and the default argument
            ' decides missing options, so only con_textos and con_precios are on by default.
            formato_compacto = (pmt.GetOtrosDatos("formato_compacto", "NO") = "SI")
            con_textos = (pmt.GetOtrosDatos("con_textolargo", "SI") = "SI")
            con_precios = (pmt.GetOtrosDatos("con_precios", "SI") = "SI")
            con_lineas = (pmt.GetOtrosDatos("con_lineas", "NO") = "SI")
            con_observaciones = (pmt.GetOtrosDatos("con_observaciones", "NO") = "SI")
            indices_por_codigo = (pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI")
            con_nulos = (pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI")
            con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")
            ' add_gg_bi is forced off for this listing whatever is stored.
            add_gg_bi = False

            CrearInformeBase_Mediciones()

            'cargando logo
            If con_logo Then
                ' The logo comes from the application-wide setting when imgLogoAll is "SI",
                ' otherwise from the budget's own data.
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If
                ' Second candidate: the stored file name inside the "\0\" folder under
                ' pmt.rutaAdjuntos.
                If Not ExisteArchivo(ruta_logo) Then ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
                ' With no existing file the fixed temp logo is deleted, so a copy left by an
                ' earlier run is not shown; otherwise the found file is copied there.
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
            'insertando informacion general en otrosdatos
            sSQL = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, nota) VALUES(0, ?, ?, ?, ?, " & numero_pagina & ", '', ?)"
            ' OleDb binds "?" markers by position, so the AddWithValue calls must stay in the same
            ' order as the markers; the "@" names are not used for matching.
            cmd = New OleDbCommand(sSQL, informe_cnn)
            ' If(x, "") turns Nothing into an empty string for every text parameter.
            cmd.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
            cmd.Parameters.AddWithValue("@cab1", If(cabecera1, ""))
            cmd.Parameters.AddWithValue("@cab2", If(cabecera2, ""))
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@nota", If(nota_inferior, ""))
            cmd.ExecuteNonQuery()

            ' Totals stay on for every selection type except SELECCION_PARTIDAS.
            con_totales = True


            'IMPORTANT
            'todo el tema de seleccion no esta preparado para el MSAccess usado, solo para las selecciones en el editor
            If tipo_seleccion = "TODO" Then
                sSQL = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ElseIf tipo_seleccion = "INTERVALO" Then
                sSQL = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & "AND [posicion]<=" & capitulo_final & " ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_CAPITULOS" Then
                ' The clause starts at "(False" and gains one OR per selected row, so an empty
                ' selection returns no chapters; selecting idx 5 and 9 gives "WHERE (False OR
                ' ([idx]=5) OR ([idx]=9)) ORDER BY posicion".
                sSQL = "SELECT idx FROM Descomposiciones WHERE (False"
                ' Only grid rows from 2 to Rows.Count - 2 are examined, and rows whose idx is not
                ' positive are ignored.
                For i1 = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    i2 = CLng(frmGrid1.FlexGrid.GetData(i1, "idx"))
                    If i2 > 0 And frmGrid1.FlexGrid.Rows(i1).Selected Then
                        sSQL = sSQL & " OR ([idx]=" & i2 & ")"
                    End If
                Next
                sSQL = sSQL & ") ORDER BY posicion"
                'no necesita preparacion para nuevos totales
            ElseIf tipo_seleccion = "SELECCION_PARTIDAS" Then
                ' Only rows whose hijo equals the value GetLastNode returns for ruta_grid1 are
                ' taken.
                sSQL = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & CLng(GetLastNode(ruta_grid1))
                'no necesita preparacion para nuevos totales
                con_totales = False
            End If

            ' The selection runs on the budget connection pmt.cnn, while all inserts go to
            ' informe_cnn.
            cmd = New OleDbCommand(sSQL, pmt.cnn)


            Dim da_aux1 As New OleDbDataAdapter(cmd)
            Dim ds_aux1 As New DataSet : da_aux1.Fill(ds_aux1, "Capitulos")
            Dim dv_aux1 As New DataView(ds_aux1.Tables("Capitulos"))
            For i_capitulo = 0 To dv_aux1.Count - 1

                i2 = CLng(dv_aux1.Item(i_capitulo).Item("idx"))

                g = pmt.Partida(i2)
                rc_hijo = g.GetDataLong("hijo")

                Dim h As clsConcepto : h = pmt.Concepto(rc_hijo)
                rc_codigo = h.GetDataCodigo()
                texto_corto = h.GetDataTextoCorto()


                ' The amount is imp_real when tipo_listado is "REAL", otherwise imp_tipo.
                If tipo_listado = "REAL" Then
                    imp = g.GetDataDecimal("imp_real")
                Else
                    imp = g.GetDataDecimal("imp_tipo")
                End If
                rc_posicion = g.GetDataPosicion()

                'dando de alta partidas de nivel 1

                sSQL = "INSERT INTO Capitulos(codigo, nombre, importe, id, esUltimo, formula) VALUES(?, ?, ?, " & rc_posicion & ", False, '')"
                ' The chapter's posicion becomes id, which later orders chapters and builds group
                ' numbers; every row starts with esUltimo False.
                cmd = New OleDbCommand(sSQL, informe_cnn)
                cmd.Parameters.AddWithValue("@codigo", If(rc_codigo, ""))
                cmd.Parameters.AddWithValue("@nombre", If(texto_corto, ""))
                ' The amount is stored as text and read back with TDec in the second pass.
                cmd.Parameters.AddWithValue("@importe", CStr(imp))
                cmd.ExecuteNonQuery()

            Next

            frmMain.DesactivarBarraProgreso()

            sSQL = "SELECT * FROM Capitulos ORDER BY id"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            Dim da_rutas_partida As New OleDbDataAdapter(cmd)
            Dim ds_rutas_partida As New DataSet : da_rutas_partida.Fill(ds_rutas_partida, "Capitulos")
            Dim dv As New DataView(ds_rutas_partida.Tables("Capitulos"))
            ' The progress bar gets 100 units per chapter.
            frmMain.IniciarBarraProgreso(dv.Count * 100)

            Dim i, j As Integer
            Dim grupo As Long
            For i = 0 To dv.Count - 1
                frmMain.AsignarPorcentajeProgreso(i * 100)
                ' The group number is id * 10000 + 1, so id 3 gives 30001.
                rc_posicion = TLng(dv.Item(i).Item("id").ToString)
                'detectando capitulos nulos
                grupo = rc_posicion * 10000 + 1

                j = 1

                rc_codigo = dv.Item(i).Item("codigo").ToString
                imp = TDec(dv.Item(i).Item("importe").ToString)
                ' A zero-amount chapter is skipped unless con_nulos is set or pmt.esBasePrecios is
                ' true; a chapter at 0 with both off is skipped here and then removed by the
                ' DELETE below.
                If con_nulos Or pmt.esBasePrecios Or imp <> 0 Then
                    ' The chapter code goes in twice, with level 1, counter j = 1, and the
                    ' progress slice i * 100 to (i + 1) * 100; chapter 2, for example, gets 200 to
                    ' 300.
                    CargarPartidasListado_Mediciones(rc_codigo, rc_codigo, rc_posicion, j, 1, grupo, i * 100, (i + 1) * 100)
                End If

                ' DoEvents lets the form repaint the progress bar between chapters.
                My.Application.DoEvents()
            Next
            frmMain.AsignarPorcentajeProgreso(dv.Count * 100)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents() ''''''IMPORTANT''''''

            ' Chapters whose code never appears in PartidasCapitulos are removed, so pruning
            ' happens after all chapters are processed.
            sSQL = "DELETE * FROM Capitulos WHERE NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos)"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            cmd.ExecuteNonQuery()

            'reconstruyendo trigger de la tabla capitulos para actualizar el campo esultimo
            sSQL = "SELECT * FROM Capitulos ORDER BY id DESC"
            ' With descending id, Rows(0) is the highest-id chapter; the command builder supplies
            ' the UPDATE that writes its esUltimo flag, and nothing is updated when no chapter
            ' survived.
            cmd = New OleDbCommand(sSQL, informe_cnn)
            da_rutas_partida = New OleDbDataAdapter(cmd)
            Dim cb_rutas_partida As New OleDbCommandBuilder(da_rutas_partida)
            ds_rutas_partida = New DataSet : da_rutas_partida.Fill(ds_rutas_partida, "Capitulos")
            If ds_rutas_partida.Tables("Capitulos").Rows.Count > 0 Then
                Dim dr_rutas_partida As DataRow
                dr_rutas_partida = ds_rutas_partida.Tables("Capitulos").Rows(0)
                dr_rutas_partida.Item("esUltimo") = True
                da_rutas_partida.Update(ds_rutas_partida, "Capitulos")
            End If

            ' The Boolean fields are concatenated as "True"/"False" text; this row has
            ' con_numero_pagina True, while the PreferenciasSP row below is identical except that
            ' it is False.
            sSQL = "INSERT INTO Preferencias(con_codigos, con_textolargo, con_precios, con_lineas, con_cantidad, con_porcentajes, con_logo, con_numero_pagina, con_totales) VALUES(True, " & con_textos & ", " & con_precios & ", " & con_lineas & ", False, False, " & con_logo & ", True, " & con_totales & ")"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            cmd.ExecuteNonQuery()

            sSQL = "INSERT INTO PreferenciasSP(con_codigos, con_textolargo, con_precios, con_lineas, con_cantidad, con_porcentajes, con_logo, con_numero_pagina, con_totales) VALUES(True, " & con_textos & ", " & con_precios & ", " & con_lineas & ", False, False, " & con_logo & ", False, " & con_totales & ")"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            cmd.ExecuteNonQuery()


            'creando dataset global para el informe usado
            informe_ds = New DataSet : informe_ds.Tables.Clear()
            ' Each of the six tables is copied into informe_ds under the same name it has in the
            ' report database.
            sSQL = "SELECT * FROM Capitulos"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            Dim da_tmp As New OleDbDataAdapter(cmd) : da_tmp.Fill(informe_ds, "Capitulos")
            sSQL = "SELECT * FROM LineasMedicion"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            da_tmp = New OleDbDataAdapter(cmd) : da_tmp.Fill(informe_ds, "LineasMedicion")
            sSQL = "SELECT * FROM otrosDatos"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            da_tmp = New OleDbDataAdapter(cmd) : da_tmp.Fill(informe_ds, "otrosDatos")
            sSQL = "SELECT * FROM PartidasCapitulos"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            da_tmp = New OleDbDataAdapter(cmd) : da_tmp.Fill(informe_ds, "PartidasCapitulos")
            sSQL = "SELECT * FROM Preferencias"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            da_tmp = New OleDbDataAdapter(cmd) : da_tmp.Fill(informe_ds, "Preferencias")
            sSQL = "SELECT * FROM PreferenciasSP"
            cmd = New OleDbCommand(sSQL, informe_cnn)
            da_tmp = New OleDbDataAdapter(cmd) : da_tmp.Fill(informe_ds, "PreferenciasSP")

            ' On success the progress bar and cursor are reset here; the Catch block repeats both
            ' steps.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            ' Any failure shows one generic message and logs the exception text, leaving whatever
            ' rows were already written in the report database.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_MedicionesLC: " & ex.Message)
        End Try

    End Sub

    'creando informe a partir de clsReporte
    Private Sub CrearInformeBase()
        ' The file name combines Now.Ticks with a random number up to 999999, so two reports
        ' created in the same tick still get different names unless the random draw also repeats.
        Dim rnd As New System.Random
        ruta_informe_base = My.Application.Info.DirectoryPath & "\Temp\listados\informe_" & Now.Ticks & "_" & rnd.Next(0, 999999) & ".mdb"
        informe_cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ruta_informe_base & ";")
        ' Closing the catalog's connection right after Create leaves the new .mdb file without an
        ' open connection from this catalog.
        informe_cat.ActiveConnection.Close()
    End Sub
End Module
