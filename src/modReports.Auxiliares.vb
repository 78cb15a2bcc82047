' Builds the auxiliary-breakdown report by filling a separate report database through informe_cnn,
' then loading its tables into informe_ds and opening the "DA" preview. CargarListado_Auxiliares
' stores the options and header rows and copies the chosen top-level chapters into Capitulos. It
' then walks each chapter with CargarPartidasListado_Auxiliares, which recurses into subchapters
' and passes each kept item to CargarAuxiliaresConcepto. For each component that has its own
' breakdown, that method writes a row with AgregarPartidaListado_Auxiliares and one line per child
' with AgregarLineaDescomposicion. A ByRef id counter ties PartidasCapitulos rows to
' LineasDescomposicion.padre, and two module strings act as sets of "<...>" tokens that stop
' duplicates.
Imports System.Data.OleDb

Partial Module modReports
#Region "1 SECCION: Declaraciones"

#End Region

#Region "EXPORTAR A AccessRuntime 2010"

    '===================================================================================================
    Public Sub CargarListado_Auxiliares()
        '===================================================================================================
        Try
            ' Progress bar and wait cursor are turned off both at the normal end and in the Catch
            ' block, so a failure still restores the UI.
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            'Load Cabecera
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            ' The third header falls back to the budget title and, like the other two, is cut to
            ' 100 characters by TLeft.
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha", "")
            numero_pagina = pmt.GetOtrosDatos("pagina", "1")

            ' A stored value of "#Null#" means there is no budget name; otherwise the third header
            ' doubles as nombre_presupuesto, which is written to otrosDatos.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If

            'Output options
            con_textos = pmt.GetOtrosDatos("con_textolargo", "NO") = "SI"

            ' Each flag is True only when the stored text is exactly "SI"; a missing value
            ' defaults to "NO" and any other text also counts as off.
            con_precios = pmt.GetOtrosDatos("con_precios", "NO") = "SI"

            con_lineas = pmt.GetOtrosDatos("con_lineas", "NO") = "SI"

            con_nulos = pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI"

            con_logo = pmt.GetOtrosDatos("con_logo", "NO") = "SI"

            'Load configuration data.
            'Construyo la base CNN
            CrearInformeBase_Descompuestos()
            'guardo informacion dela seleccion de preferencias en la base
            Dim s As String
            ' Concatenating a Boolean produces the words True or False, which Access SQL reads as
            ' boolean literals. Preferencias stores the flags with page numbering on, and
            ' PreferenciasSP stores the same flags with numbering off.
            ' CrearInformeBase_Descompuestos is called before this, the first statement run on
            ' informe_cnn.
            s = "INSERT INTO Preferencias(con_textolargo, con_precios, con_lineas, con_logo, con_numero_pagina) VALUES(" & con_textos & ", " & con_precios & ", " & con_lineas & ", " & con_logo & ", True)"
            Dim cmd = New OleDbCommand(s, informe_cnn)
            cmd.ExecuteNonQuery()

            s = "INSERT INTO PreferenciasSP(con_textolargo, con_precios, con_lineas, con_logo, con_numero_pagina) VALUES(" & con_textos & ", " & con_precios & ", " & con_lineas & ", " & con_logo & ", False)"
            cmd = New OleDbCommand(s, informe_cnn)
            cmd.ExecuteNonQuery()

            ' The logo path comes from the global setting when imgLogoAll is "SI", otherwise from
            ' the budget's own data. If that file is missing, the attachments folder "\0\" plus
            ' nombreImagenLogo is tried next.
            If con_logo Then
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If

                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
                End If

                ' When no logo file is found, or logos are off, the temp logo.jpg is deleted so
                ' one left by an earlier run is not shown. A logo that is found is copied to that
                ' fixed path.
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

            'Guardar Otros Datos para la tabla del presupuesto SQL...
            s = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina) VALUES(7, '" & Replace(nombre_presupuesto, "'", "''") & "', '" & Replace(cabecera1, "'", "''") & "', '" & Replace(cabecera2, "'", "''") & "', '" & Replace(fecha, "'", "''") & "', " & numero_pagina & ")"
            ' Text values have single quotes doubled so they survive the SQL literal.
            ' numero_pagina is inserted without quotes, so it must hold numeric text; its default
            ' is "1".
            cmd = New OleDbCommand(s, informe_cnn)
            cmd.ExecuteNonQuery()

            'CARGAR CAPITULOS---------------------------------------------------------------
            Dim sql As String
            If tipo_seleccion = "TODO" Then
                sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ElseIf tipo_seleccion = "INTERVALO" Then
                sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & "AND [posicion]<=" & capitulo_final & " ORDER BY posicion"
            Else
                ' The "(False" seed keeps the OR chain valid. With grid rows idx 12 and 40
                ' selected, the query becomes "WHERE (False OR ([idx]=12) OR ([idx]=40))". With
                ' nothing selected it matches no rows. Only rows 2 through Count-2 with idx > 0
                ' are scanned, and this branch does not filter on padre.
                sql = "SELECT idx FROM Descomposiciones WHERE (False"
                For i = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    Dim pos As Long
                    pos = frmGrid1.FlexGrid.GetData(i, "idx")
                    If pos > 0 And frmGrid1.FlexGrid.Rows(i).Selected Then
                        sql = sql & " OR ([idx]=" & pos & ")"
                    End If
                Next
                sql = sql & ") ORDER BY posicion"
            End If

            Dim cmd_sql As OleDbCommand
            Dim da As OleDbDataAdapter
            Dim ds As DataSet
            ' Chapters are read from the budget connection pmt.cnn, while every INSERT goes to
            ' informe_cnn.
            cmd_sql = New OleDbCommand(sql, pmt.cnn)
            da = New OleDbDataAdapter(cmd_sql)
            ds = New DataSet
            da.Fill(ds, "Capitulos")
            Dim dv As New DataView(ds.Tables("Capitulos"))
            For c = 0 To dv.Count - 1
                Dim capitulo_id As Long
                capitulo_id = dv(c)("idx")

                Dim capitulo As clsPartida
                capitulo = pmt.Partida(capitulo_id)
                Dim capitulo_hijo_id As Long
                capitulo_hijo_id = capitulo.GetDataLong("hijo")
                Dim conc As clsConcepto
                conc = pmt.Concepto(capitulo_hijo_id)
                Dim capitulo_hijo As String
                capitulo_hijo = conc.GetDataCodigo
                Dim capitulo_nombre As String
                capitulo_nombre = conc.GetDataTextoCorto
                Dim capitulo_importe As Decimal
                ' tipo_listado "REAL" uses real amounts; any other value uses the budgeted ones.
                ' The same rule decides the filters in the recursion.
                If tipo_listado = "REAL" Then
                    capitulo_importe = capitulo.GetDataDecimal("imp_real")
                Else
                    capitulo_importe = capitulo.GetDataDecimal("imp_tipo")
                End If
                Dim orden As Long

                ' The chapter's position is stored as Capitulos.id. Later it sets the chapter
                ' order and seeds the id block for that chapter's rows.
                orden = capitulo.GetDataPosicion


                'CARGAR LOS CAP EN LA TABLA
                sql = "INSERT INTO Capitulos(codigo, nombre, importe, id, esUltimo) VALUES('" & Replace(capitulo_hijo, "'", "''") & "', '" & Replace(capitulo_nombre, "'", "''") & "', '" & capitulo_importe & "', " & orden & ", False)"
                ' esUltimo starts False on every chapter, and only the last one is flagged after
                ' the load.
                cmd = New OleDbCommand(sql, informe_cnn)
                cmd.ExecuteNonQuery()

            Next

            'FIN DE CARGAR CAPITULOS-------------------------------------------------------
            '------------------------------------------------------------------------------
            'CARGAR LAS PARTIDAS "AUXILIARES"
            sql = "SELECT * FROM Capitulos ORDER BY id"
            ' Capitulos is read back from the report database in id order, so chapters are walked
            ' by position.
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            ds = New DataSet
            da.Fill(ds, "Capitulos")
            dv = New DataView(ds.Tables("Capitulos"))
            ' The duplicate-tracking sets are cleared for each run. CargarAuxiliaresConcepto and
            ' AgregarPartidaListado_Auxiliares append to them.
            partidas_introducidas = ""
            auxiliares_introducidos = ""

            ' Each chapter gets 100 progress units. With 4 chapters the scale is 0..400, and
            ' chapter c passes the range c*100..(c+1)*100 into the recursion.
            frmMain.IniciarBarraProgreso(dv.Count * 100)
            For c = 0 To dv.Count - 1
                frmMain.AsignarPorcentajeProgreso(c * 100)
                'Añade cada una de las partidas de cada capitulo
                Dim capitulo_id As Long
                capitulo_id = TLng(dv(c)("id").ToString)
                Dim capitulo_hijo As Long
                ' The row ids for a chapter start at position*10000+1, so the chapter at position
                ' 3 starts at 30001. Blocks stay apart only while a chapter uses fewer than 10000
                ' ids.
                capitulo_hijo = capitulo_id * 10000 + 1

                Dim capitulo_codigo As String
                Dim capitulo_importe As Decimal
                capitulo_codigo = dv(c)("codigo").ToString
                capitulo_importe = TDec(dv(c)("importe").ToString)
                ' A chapter with a zero amount is skipped unless null concepts are requested or
                ' the budget is a price base.
                If con_nulos Or pmt.esBasePrecios Or capitulo_importe <> 0 Then
                    CargarPartidasListado_Auxiliares(capitulo_codigo, capitulo_codigo, capitulo_id, 1, capitulo_hijo, c * 100, (c + 1) * 100)
                End If
                ' DoEvents lets the form repaint the progress bar during the long load.
                My.Application.DoEvents()
            Next
            frmMain.AsignarPorcentajeProgreso(dv.Count * 100)

            'FIN DE CARGA DE PATIDAS "AUXILIARES"------------------------------------------------------------------
            '------------------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------------------

            'ELIMINO LOS CAPITULOS QUE NO CONTIENEN PARTIDAS
            frmMain.txtInfo.Text = ""
            ' Removes chapters that received no PartidasCapitulos rows, such as zero chapters or
            ' ones whose items had no auxiliaries.
            sql = "DELETE * FROM Capitulos WHERE NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos)"
            cmd = New OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            '###########################################################################
            'INDICAR EN EL ULTIMO CAPITULO SI ES "esUltimo"

            sql = "SELECT * FROM Capitulos ORDER BY id DESC"
            ' Descending id order puts the last chapter in row 0. The command builder creates the
            ' UPDATE for da.Update, which needs Capitulos to expose a primary key or unique
            ' column.
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            Dim cb As OleDbCommandBuilder
            cb = New OleDbCommandBuilder(da)
            ds = New DataSet
            da.Fill(ds, "Capitulos")
            ' An empty Capitulos table leaves nothing to flag.
            If ds.Tables("Capitulos").Rows.Count > 0 Then
                Dim row As DataRow
                row = ds.Tables("Capitulos").Rows(0)
                row.Item("esUltimo") = True
                da.Update(ds, "Capitulos")
            End If
            '###########################################################################


            'Se carga el dataSet para hacer el listado
            informe_ds = New DataSet

            'vacio todas las tablas
            'Load datasource tables
            informe_ds.Tables.Clear()

            'Cargo la tabla capitulos
            sql = "SELECT * FROM Capitulos"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            ' Each Fill names its DataTable after the source table, so informe_ds ends up with six
            ' tables of the same names.
            da.Fill(informe_ds, "Capitulos")

            'Cargo la tabal descomposicion
            sql = "SELECT * FROM LineasDescomposicion"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "LineasDescomposicion")

            'Cargo la tabla de otrosDatos
            sql = "SELECT * FROM otrosDatos"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "otrosDatos")

            'Cargo la tabla PartidasCapitulos
            sql = "SELECT * FROM PartidasCapitulos"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "PartidasCapitulos")

            'Cargo la tabla de preferencias
            sql = "SELECT * FROM Preferencias"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "Preferencias")

            'Cargo la tabla de preferenciasSP
            sql = "SELECT * FROM PreferenciasSP"
            cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "PreferenciasSP")

            frmMain.DesactivarBarraProgreso()
            ' The progress bar is turned off before the preview opens, and "DA" selects which
            ' preview is loaded.
            CargarVistaPrevia("DA")
            '======================================================================
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            ' Any error ends the load with a generic message and writes the detail to the log.
            ' Rows already inserted into the report database stay there.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_Auxiliares: " & ex.Message)
        End Try
        '======================================================================
    End Sub
    '===================================================================================================
    Private Sub CargarPartidasListado_Auxiliares(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByVal prof As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)
        '===================================================================================================
        Dim i As Integer
        ' Recursively walks one chapter or subchapter breakdown, writing title rows for
        ' subchapters and sending items to CargarAuxiliaresConcepto. capitulo_padre stays the top
        ' chapter code at every depth, so nested rows are filed under it.
        Dim desc As clsDescomposicion
        Dim conc As clsConcepto
        Dim codigo As String
        Dim pos, capitulo_hijo_id As Long
        Dim partida As clsPartida
        Dim introduce As Boolean
        Dim cmd As OleDbCommand
        Dim sql As String
        Dim inc_progreso As Decimal
        Dim progreso_capitulo_actual, progreso_capitulo_siguiente As Integer

        desc = pmt.Concepto(capitulo_hijo).Descomposicion
        Dim num_desc As Integer
        num_desc = desc.numeroHijos
        Dim dif_inicio_fin_progreso As Integer
        dif_inicio_fin_progreso = fin_progreso - inicio_progreso
        ' The guard avoids dividing by zero. With no children the loop does not run and
        ' inc_progreso is unused.
        If num_desc > 0 Then
            inc_progreso = CDec(dif_inicio_fin_progreso) / num_desc
        End If
        For i = 0 To num_desc - 1
            ' With range 100..200 and 4 children, inc_progreso is 25. Child 2 reports 150 and, if
            ' it is a subchapter, passes the range 150..175 down.
            progreso_capitulo_actual = inicio_progreso + Floor(i * inc_progreso)
            frmMain.AsignarPorcentajeProgreso(progreso_capitulo_actual)

            ' The data_view column "idx" holds the partida id, and the partida's "hijo" field
            ' holds the concept id.
            pos = desc.data_view(i)("idx")
            partida = pmt.Partida(pos)
            introduce = False

            capitulo_hijo_id = partida.GetDataLong("hijo")
            conc = pmt.Concepto(capitulo_hijo_id)
            codigo = conc.GetDataCodigo

            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo

            ' A subchapter is kept when null concepts are requested, the budget is a price base,
            ' or its amount is nonzero.
            If conc.esCapitulo Then
                introduce = False
                If con_nulos Or pmt.esBasePrecios Then
                    introduce = True
                Else
                    If tipo_listado = "REAL" Then
                        If partida.GetDataDecimal("imp_real") <> 0 Then
                            introduce = True
                        End If
                    Else
                        If partida.GetDataDecimal("imp_tipo") <> 0 Then
                            introduce = True
                        End If
                    End If
                End If

                If introduce Then
                    Dim textocorto As String
                    textocorto = conc.GetDataTextoCorto

                    sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, esCap, ud, prof, id) VALUES('-', '" & _
                    Replace(capitulo_padre, "'", "''") & "', '" & Replace(codigo, "'", "''") & "', '" & Replace(textocorto, "'", "''") & "', True, 'tit', " & prof & ", " & id & ")"
                    ' Writes a title row ('tit', esCap True) at the current depth, plus a blank
                    ' LineasDescomposicion row whose padre is this id.
                    cmd = New OleDbCommand(sql, informe_cnn)
                    cmd.ExecuteNonQuery()

                    sql = "INSERT INTO LineasDescomposicion(padre, codigo, id) VALUES (" & id & ", '' , " & 1 & ")"
                    cmd = New OleDbCommand(sql, informe_cnn)
                    cmd.ExecuteNonQuery()
                    My.Application.DoEvents()
                    ' id moves past the title before recursing. Because id is ByRef, it comes back
                    ' already past every row the subchapter wrote.
                    id = id + 1
                    progreso_capitulo_siguiente = inicio_progreso + Floor((i + 1) * inc_progreso)
                    CargarPartidasListado_Auxiliares(capitulo_padre, codigo, pos_cap_padre, prof + 1, id, progreso_capitulo_actual, progreso_capitulo_siguiente)
                Else
                    ' A skipped subchapter still uses an id here and another at the end of the
                    ' loop.
                    id = id + 1
                End If
            Else
                ' Items are filtered on quantity (cant_real or cant_tipo) rather than on amount.
                introduce = False
                If con_nulos Or pmt.esBasePrecios Then
                    introduce = True
                Else
                    If tipo_listado = "REAL" Then
                        If partida.GetDataDecimal("cant_real") <> 0 Then
                            introduce = True
                        End If
                    Else
                        If partida.GetDataDecimal("cant_tipo") <> 0 Then
                            introduce = True
                        End If
                    End If
                End If

                If introduce Then
                    ' Only the item's auxiliaries are written here; the item itself gets no row.
                    CargarAuxiliaresConcepto(conc, capitulo_padre, prof, id)
                End If
            End If
            ' Every child, written or not, moves the counter forward by one.
            id = id + 1
            My.Application.DoEvents()
        Next
    End Sub
    '===================================================================================================
    Private Sub CargarAuxiliaresConcepto(ByRef concepto As clsConcepto, ByVal capitulo_padre As String, ByVal prof As Integer, ByRef id As Long)
        '===================================================================================================
        Dim codigo As String
        ' Walks a concept's breakdown depth first and writes only children that have their own
        ' breakdown. The partidas_introducidas check applies across all chapters, while
        ' auxiliares_introducidos is keyed per chapter.
        codigo = concepto.GetDataCodigo

        ' Wrapping codes in "<" and ">" stops partial matches, so "<A1>" is not found inside
        ' "<A10>".
        If partidas_introducidas.Contains("<" & codigo & ">") Then
            'Si la partida ya ha sido introducida regreso
            Exit Sub
        End If

        Dim desc As clsDescomposicion
        desc = concepto.Descomposicion()

        Dim i As Integer
        Dim pos As Long

        For i = 0 To desc.numeroHijos - 1
            ' In this breakdown "hijo" gives the concept id directly, unlike the "idx" partida
            ' lookup in CargarPartidasListado_Auxiliares.
            pos = desc.data_view(i)("hijo")
            Dim concepto_siguiente As clsConcepto
            concepto_siguiente = pmt.Concepto(pos)

            If concepto_siguiente.Descomposicion.numeroHijos > 0 Then
                Dim codigo_concepto_siguiente As String
                codigo_concepto_siguiente = concepto_siguiente.GetDataCodigo()

                If Not auxiliares_introducidos.Contains("<" & capitulo_padre & "|" & codigo_concepto_siguiente & ">") Then
                    ' The row is written, id is advanced, then the child's own auxiliaries follow
                    ' at the same prof. Nested auxiliaries therefore appear after their parent in
                    ' id order, without extra indentation.
                    AgregarPartidaListado_Auxiliares(concepto_siguiente, capitulo_padre, prof, id)
                    id = id + 1
                    CargarAuxiliaresConcepto(concepto_siguiente, capitulo_padre, prof, id)
                End If
            End If
        Next

        ' The concept is marked only after all its children are walked.
        partidas_introducidas = partidas_introducidas & "<" & codigo & ">"
    End Sub
    '===================================================================================================
    Private Sub AgregarPartidaListado_Auxiliares(ByRef concepto As clsConcepto, ByVal capitulo_padre As String, ByVal prof As Integer, ByVal id As Long)
        '===================================================================================================
        Dim cmd As OleDbCommand
        Dim sql As String
        Dim desc As clsDescomposicion
        Dim codigo As String
        Dim pos_concepto_siguiente, idx_concepto As Long
        Dim i As Integer

        ' Writes one PartidasCapitulos row, records the chapter|code pair, and adds a
        ' LineasDescomposicion row for each child. id is ByVal, and every line uses it as padre.
        idx_concepto = concepto.GetDataLong("idx")
        codigo = concepto.GetDataCodigo()
        Dim ud, textocorto, textolargo As String
        ud = concepto.GetDataUnidades()
        textocorto = concepto.GetDataTextoCorto()
        ' textocorto is cut to 100 characters; textolargo is stored in full.
        If textocorto.Length > 100 Then
            textocorto = textocorto.Substring(0, 100)
        End If
        textolargo = concepto.GetDataTextoLargo
        'CODIGO INCLUIDO PARA QUE NO SUPERE LOS 100 CARACTERES
        Dim precio As Decimal
        precio = concepto.GetDataPrecio

        sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, precio, esCap, ud, prof, id) VALUES('-', '" & Replace(capitulo_padre, "'", "''") & "', '" & Replace(codigo, "'", "''") & "', '" & Replace(textocorto, "'", "''") & "', '" & Replace(textolargo, "'", "''") & "', '" & precio & "', False, '" & Replace(ud, "'", "''") & "', " & prof & ", " & id & ")"

        cmd = New OleDbCommand(sql, informe_cnn)
        cmd.ExecuteNonQuery()
        auxiliares_introducidos = auxiliares_introducidos & "<" & capitulo_padre & "|" & codigo & ">"
        desc = concepto.Descomposicion

        For i = 0 To desc.numeroHijos - 1
            ' The child's partida idx is passed; AgregarLineaDescomposicion resolves it to the
            ' partida and its concept.
            pos_concepto_siguiente = desc.data_view(i)("idx")
            AgregarLineaDescomposicion(id, pos_concepto_siguiente)
        Next
    End Sub

    '===================================================================================================
    Private Sub AgregarLineaDescomposicion(ByVal padre As Long, ByVal id_partida As Long)
        '===================================================================================================
        Dim cmd As OleDbCommand
        Dim sql As String
        Dim partida As clsPartida
        Dim capitulo_hijo_id As Long
        Dim codigo As String
        Dim conc As clsConcepto
        Dim ud, textocorto As String
        Dim cantidad, importe As Decimal
        Dim pos As Integer

        ' Quantity and amount come from the real fields whatever tipo_listado is. The line id is
        ' the partida position, so lines sort by position under each parent.
        partida = pmt.Partida(id_partida)

        capitulo_hijo_id = partida.GetDataLong("hijo")
        conc = pmt.Concepto(capitulo_hijo_id)
        codigo = conc.GetDataCodigo

        ud = conc.GetDataUnidades()
        textocorto = conc.GetDataTextoCorto
        Dim precio As Decimal
        precio = conc.GetDataPrecio

        cantidad = partida.GetDataDecimal("cant_real")
        importe = partida.GetDataDecimal("imp_real")
        pos = partida.GetDataPosicion

        ' Numeric values are passed as quoted text, like the other numeric inserts in this module.
        sql = "INSERT INTO LineasDescomposicion(padre, codigo, ud, textocorto, cantidad, precio, importe, id) VALUES (" & padre & ", '" & Replace(codigo, "'", "''") & "', '" & Replace(ud, "'", "''") & "', '" & Replace(textocorto, "'", "''") & "', '" & cantidad & "', '" & precio & "', '" & importe & "', " & pos & ")"

        cmd = New OleDbCommand(sql, informe_cnn)
        cmd.ExecuteNonQuery()
    End Sub

#End Region

End Module
