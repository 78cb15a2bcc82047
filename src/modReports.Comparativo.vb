' Builds the data behind a comparative report of budgeted ("real") versus certified quantities and
' amounts, then opens its preview. CargarListado_Comparativo reads the header settings and the
' logo choice, and calls CrearInformeBase_Comparativo to open informe_cnn and create the report
' tables. It then picks the top-level lines according to tipo_seleccion and writes them to
' Capitulos. For each chapter it walks the concept tree through the recursive
' CargarPartidasListado_Comparativo, which writes title and total rows and hands leaf items to
' AgregarPartidaListado_Comparativo. Finally it deletes chapters that got no rows, loads all five
' tables into informe_ds and calls CargarVistaPrevia("PC"), relying on module-level state such as
' informe_cnn, tipo_seleccion and indices_por_codigo.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing
Imports System.Data.OleDb


Partial Module modReports

#Region "Temas de Comparativas"
    Public Sub CargarListado_Comparativo()
        ' Any exception during the whole build lands in the Catch below, which closes the progress
        ' bar, restores the cursor, shows a message and logs the text.
        Try
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            'Obtenemos los datos de cabecera
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            ' The third header falls back to the budget title; the limit of 100 passed to TLeft
            ' matches the TEXT(100) columns of otrosDatos.
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha", "")
            ' CInt throws on a non-numeric stored page number, which ends the build in the Catch.
            numero_pagina = CInt(pmt.GetOtrosDatos("pagina", "1"))
            nombre_presupuesto = pmt.titulo
            titulo = pmt.GetOtrosDatos("tituloRes", "")
            ' These flags are only true for the exact stored text "SI"; anything else, including
            ' the default, gives False.
            indices_por_codigo = pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI"
            con_nulos = pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI"
            con_logo = pmt.GetOtrosDatos("con_logo", "NO") = "SI"

            ' Must run before any INSERT below, since it opens informe_cnn and creates the tables
            ' they write to.
            CrearInformeBase_Comparativo()

            'Obtenemos la ruta del logo
            If con_logo Then
                ' The imgLogoAll setting picks one application-wide logo path over the path stored
                ' with this budget.
                Dim logo_all As Boolean = GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI"
                If logo_all Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If
                If Not ExisteArchivo(ruta_logo) Then
                    ' Fallback: subfolder 0 of the budget's attachments folder plus the stored
                    ' logo file name.
                    ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
                End If
                ' The report reads the logo from a fixed temp file, so when no file is found the
                ' old copy is deleted rather than left for this report to show.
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

            'Obtenemos los datos del presupuesto para las cabeceras
            Dim txt_sql As String = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo) VALUES(4, ?, ?, ?, ?, " & _
                numero_pagina & ", ?)"
            ' OleDb binds ? markers by position, so the AddWithValue calls must follow the order
            ' of the ? in the SQL; numListado is fixed at 4 and the page number is written inline
            ' as an integer.
            Dim cmd As New OleDbCommand(txt_sql, informe_cnn)
            ' If(x, "") replaces Nothing with an empty string so every parameter gets a value.
            cmd.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
            cmd.Parameters.AddWithValue("@cab1", If(cabecera1, ""))
            cmd.Parameters.AddWithValue("@cab2", If(cabecera2, ""))
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@titulo", If(titulo, ""))
            cmd.ExecuteNonQuery()

            'Los tenemos que mostrar siempre en los listados entre capítulos
            con_totales = True

            Dim spanivel1 As OleDbDataAdapter
            Dim ds_spanivel1 As DataSet

            'Seleccionamos las partidas que tienen que ir en el listado
            If tipo_seleccion = "TODO" Then
                txt_sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ElseIf tipo_seleccion = "INTERVALO" Then
                ' INTERVALO keeps top-level lines whose position lies between the two bounds, both
                ' included.
                txt_sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & "AND [posicion]<=" & capitulo_final & " ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_CAPITULOS" Then
                ' Starting from (False lets each selected row add an OR term; with rows idx 7 and
                ' 9 selected the filter becomes (False OR ([idx]=7) OR ([idx]=9)), and with none
                ' selected it returns no rows.
                txt_sql = "SELECT idx FROM Descomposiciones WHERE (False"
                Dim fila As Integer
                Dim clave As Long
                ' Only grid rows 2 to Count-2 are scanned, so the first two rows and the last row
                ' are never taken.
                For fila = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    clave = CLng(frmGrid1.FlexGrid.GetData(fila, "idx"))
                    If clave > 0 And frmGrid1.FlexGrid.Rows(fila).Selected Then txt_sql &= " OR ([idx]=" & clave & ")"
                Next
                txt_sql &= ") ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_PARTIDAS" Then
                ' SELECCION_PARTIDAS takes the line whose hijo is the last node of ruta_grid1, and
                ' chapter totals are switched off for this case.
                txt_sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & CStr(CLng(GetLastNode(ruta_grid1)))
                con_totales = False
            End If

            ' This query runs on the budget database (pmt.cnn), not on the report database.
            cmd = New OleDbCommand(txt_sql, pmt.cnn)
            spanivel1 = New OleDbDataAdapter(cmd)
            ds_spanivel1 = New DataSet
            spanivel1.Fill(ds_spanivel1, "Capitulos")

            Dim dv_spanivel1 As New DataView(ds_spanivel1.Tables("Capitulos"))
            Dim p As clsPartida
            Dim id_partida As Long
            Dim pos_capitulo As Long
            Dim imp_real, imp_cert As Decimal
            Dim codigo, textocorto As String
            Dim concepto As clsConcepto
            Dim hijo As Long
            Dim cod_padre As String
            Dim i As Integer
            Dim id As Long

            'Metemos los capitulos en la tabla Capitulos
            For i = 0 To dv_spanivel1.Count - 1
                ' For each selected line the concept supplies code and short text, the line
                ' supplies real and certified amounts, and its position becomes Capitulos.id.
                id_partida = CLng(dv_spanivel1(i)("idx"))
                p = pmt.Partida(id_partida)

                hijo = p.GetDataLong("hijo")

                concepto = pmt.Concepto(hijo)
                codigo = concepto.GetDataCodigo
                textocorto = TLeft(concepto.GetDataTextoCorto, 100)

                imp_real = p.GetDataDecimal("imp_real")
                imp_cert = p.GetDataDecimal("imp_cert")
                pos_capitulo = p.GetDataPosicion()

                ' Amounts go inline as quoted text into DOUBLE columns; codigo is UNIQUE, so a
                ' repeated chapter code makes this INSERT throw.
                txt_sql = "INSERT INTO Capitulos(codigo, nombre, importe, importeCert, id) VALUES(?, ?, '" & imp_real & "', '" & imp_cert & "', " & pos_capitulo & ")"
                cmd = New OleDbCommand(txt_sql, informe_cnn)
                cmd.Parameters.AddWithValue("@codigo", If(codigo, ""))
                cmd.Parameters.AddWithValue("@nombre", If(textocorto, ""))
                cmd.ExecuteNonQuery()
            Next

            'BARRA DE PROGRESO CAPITULOS
            'Ahora rellenamos la tabla de partidas
            txt_sql = "SELECT * FROM Capitulos ORDER BY id"
            ' Re-reading Capitulos ordered by id walks the chapters in budget position order.
            cmd = New OleDbCommand(txt_sql, informe_cnn)
            spanivel1 = New OleDbDataAdapter(cmd)
            ds_spanivel1 = New DataSet
            spanivel1.Fill(ds_spanivel1, "Capitulos")
            dv_spanivel1 = New DataView(ds_spanivel1.Tables("Capitulos"))

            ' Each chapter owns 100 progress units; with 3 chapters the bar spans 300 and chapter
            ' 1 covers 100 to 200.
            frmMain.IniciarBarraProgreso(dv_spanivel1.Count * 100)

            Dim sub_id As Integer

            For i = 0 To dv_spanivel1.Count - 1
                frmMain.AsignarPorcentajeProgreso(i * 100)

                pos_capitulo = TLng(dv_spanivel1(i)("id").ToString)
                ' Row ids in PartidasCapitulos start at position times 10000 plus 1, so a chapter
                ' at position 3 starts at 30001, keeping chapters in separate id ranges.
                id = pos_capitulo * 10000 + 1
                ' Item numbering restarts at 1 per chapter and, being ByRef below, carries on
                ' through all nested sub-chapters of that chapter.
                sub_id = 1
                cod_padre = dv_spanivel1(i)("codigo").ToString()
                ' The chapter code is both the code every row is filed under and the first concept
                ' whose children are walked, at depth 1.
                CargarPartidasListado_Comparativo(cod_padre, cod_padre, pos_capitulo, sub_id, 1, id, i * 100, (i + 1) * 100)

                ' Lets the window repaint the progress bar and info text during the loop.
                System.Windows.Forms.Application.DoEvents()
            Next
            frmMain.txtInfo.Text = ""

            'Eliminar todos los capitulos de cada tabla que no tengan hijos
            txt_sql = "DELETE * FROM Capitulos WHERE NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos)"
            ' Removes chapters that produced no rows, for instance when none of their items were
            ' selected.
            cmd = New OleDbCommand(txt_sql, informe_cnn)
            cmd.ExecuteNonQuery()

            'Agregamos las preferencias en la tabla Preferencias
            txt_sql = "INSERT INTO Preferencias(con_logo, con_numero_pagina, con_totales) VALUES(" &
                    con_logo & ", " &
                    "True, " &
                    con_totales & ")"
            ' Preferencias and PreferenciasSP differ only in con_numero_pagina (True versus
            ' False); the Booleans are concatenated as the words True/False, which Jet reads as
            ' logical literals.
            cmd = New OleDbCommand(txt_sql, informe_cnn)
            cmd.ExecuteNonQuery()
            txt_sql = "INSERT INTO PreferenciasSP(con_logo, con_numero_pagina, con_totales) VALUES(" &
                    con_logo & ", " &
                    "False, " &
                    con_totales & ")"
            cmd = New OleDbCommand(txt_sql, informe_cnn)
            cmd.ExecuteNonQuery()

            'Creamos el DataSet que se va a utilizar en el Informe
            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            '1. Datos generales del presupuesto
            txt_sql = "SELECT * FROM Capitulos"
            cmd = New OleDbCommand(txt_sql, informe_cnn)
            Dim da As New OleDbDataAdapter(cmd)
            ' Each report table is loaded into informe_ds under its own name for the report to
            ' bind to.
            da.Fill(informe_ds, "Capitulos")

            txt_sql = "SELECT * FROM otrosDatos"
            cmd = New OleDbCommand(txt_sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "otrosDatos")

            txt_sql = "SELECT * FROM PartidasCapitulos"
            cmd = New OleDbCommand(txt_sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "PartidasCapitulos")

            txt_sql = "SELECT * FROM Preferencias"
            cmd = New OleDbCommand(txt_sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "Preferencias")

            txt_sql = "SELECT * FROM PreferenciasSP"
            cmd = New OleDbCommand(txt_sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "PreferenciasSP")

            'Cerramos la barra de progreso
            frmMain.DesactivarBarraProgreso()

            'Cargamos la vista previa del listado
            CargarVistaPrevia("PC")

            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            ' Cleanup on failure mirrors the normal end: progress bar off and default cursor.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_Comparativo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens informe_cnn with the Jet 4.0 provider on ruta_informe_base after CrearInformeBase,
    ''' then creates the five tables and two indexes the comparative build writes to; Jet's CREATE
    ''' TABLE throws if a table of that name already exists in the file.
    ''' </summary>
    Private Sub CrearInformeBase_Comparativo()
        'Creamos la base de datos donde se almacenan los datos que se van a 
        'usar en la generacion del informe de comparativa
        CrearInformeBase()

        informe_cnn = New OleDbConnection
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        'Creamos la tabla de "Capitulos"
        Dim txt_sql As String = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, [nombre] TEXT(100), " &
                    "[importe] DOUBLE, [importeCert] DOUBLE, [id] LONG)"
        ' codigo is UNIQUE, so each chapter code can appear only once.
        Dim cmd As New OleDbCommand(txt_sql, informe_cnn)
        cmd.ExecuteNonQuery()

        'Creamos la tabla de "PartidasCapitulos"
        txt_sql = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), [capitulo] TEXT(30), [partida] TEXT(30), [ud] TEXT(3), " &
                    "[textocorto] TEXT(100), [cantidad] DOUBLE, [cantidadCert] DOUBLE, [precio] DOUBLE, [importe] DOUBLE, " &
                    "[importeCert] DOUBLE, [esCap] LOGICAL, [prof] LONG, [id] LONG UNIQUE)"
        ' PartidasCapitulos holds three kinds of row: chapter titles (esCap True, ud 'tit'),
        ' chapter totals (esCap True, ud 'tot') and items (esCap False); the UNIQUE id gives their
        ' order.
        cmd = New OleDbCommand(txt_sql, informe_cnn)
        cmd.ExecuteNonQuery()

        'Dos indices
        txt_sql = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
        ' Indexes on idCap and capitulo; capitulo is the column the final DELETE checks chapters
        ' against.
        cmd = New OleDbCommand(txt_sql, informe_cnn)
        cmd.ExecuteNonQuery()

        txt_sql = "CREATE INDEX indice2 ON PartidasCapitulos(capitulo)"
        cmd = New OleDbCommand(txt_sql, informe_cnn)
        cmd.ExecuteNonQuery()

        'Creamos la tabla donde se guarda toda la información "Otros datos"
        txt_sql = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100))"
        ' otrosDatos receives one header row per build.
        cmd = New OleDbCommand(txt_sql, informe_cnn)
        cmd.ExecuteNonQuery()

        'Creamos la tabla donde se guarda toda la información "Preferencias"
        txt_sql = "CREATE TABLE Preferencias([con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_totales] LOGICAL)"
        ' Two preference tables with the same columns, filled with different page-number flags.
        cmd = New OleDbCommand(txt_sql, informe_cnn)
        cmd.ExecuteNonQuery()
        txt_sql = "CREATE TABLE PreferenciasSP([con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_totales] LOGICAL)"
        cmd = New OleDbCommand(txt_sql, informe_cnn)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Walks the children of concept capitulo_hijo in order: a sub-chapter gets a title row, a
    ''' recursive walk of its own children and a total row; a leaf item is written only if selected.
    ''' id and sub_id are ByRef so numbering continues across recursion levels.
    ''' </summary>
    Private Sub CargarPartidasListado_Comparativo(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, _
                           ByRef sub_id As Integer, ByVal prof As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)

        Dim p As clsPartida
        Dim imp_real, imp_cert As Decimal
        Dim codigo, textocorto As String
        Dim concepto As clsConcepto
        Dim hijo As Long
        Dim i, j As Integer
        Dim ya As Boolean
        Dim hijo_idx As Long
        Dim cancapitulo As Integer

        Dim descomposicion As clsDescomposicion
        descomposicion = pmt.Concepto(capitulo_hijo).Descomposicion()

        Dim incremento_barra_progreso As Decimal
        Dim total_rango_progreso As Integer
        Dim porcentaje_real As Integer
        Dim incremento_progreso As Integer

        cancapitulo = descomposicion.numeroHijos()

        'BARRA DE PROGRESO
        total_rango_progreso = fin_progreso - inicio_progreso
        ' Guards against dividing by zero; with no children the loop below does not run.
        If cancapitulo > 0 Then
            incremento_barra_progreso = CDec(total_rango_progreso) / cancapitulo
        End If

        For i = 0 To cancapitulo - 1

            'BARRA DE PROGRESO
            porcentaje_real = inicio_progreso + Floor(i * incremento_barra_progreso)
            ' With a range of 0 to 100 and 4 children the step is 25, so child 2 sets the bar to
            ' 50.
            frmMain.AsignarPorcentajeProgreso(porcentaje_real)

            hijo_idx = CLng(descomposicion.data_view(i)("idx"))
            p = pmt.Partida(hijo_idx)

            hijo = p.GetDataLong("hijo")

            concepto = pmt.Concepto(hijo)

            codigo = concepto.GetDataCodigo
            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo
            ' Sub-chapter branch: the title row is written before its children and the total row
            ' after them.
            If concepto.esCapitulo Then
                textocorto = TLeft(concepto.GetDataTextoCorto, 100)
                imp_real = p.GetDataDecimal("imp_real")
                imp_cert = p.GetDataDecimal("imp_cert")
                ' The title row carries no amounts; idCap is '-' and prof is the current depth.
                Dim txt_sql As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, esCap, ud, prof, id) VALUES('-', ?, ?, ?, True, 'tit', " &
                                prof & ", " & id & ")"
                Dim cmd = New OleDbCommand(txt_sql, informe_cnn)
                cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
                cmd.Parameters.AddWithValue("@partida", If(codigo, ""))
                cmd.Parameters.AddWithValue("@textocorto", If(textocorto, ""))
                cmd.ExecuteNonQuery()

                ' Advancing id here makes the sub-chapter's children follow its title row.
                id += 1

                'BARRA DE PROGRESO
                incremento_progreso = inicio_progreso + Floor((i + 1) * incremento_barra_progreso)

                ' The child's progress range runs from this child's start to the next child's
                ' start; capitulo_padre and pos_cap_padre pass through unchanged, so nested rows
                ' stay filed under the top chapter.
                CargarPartidasListado_Comparativo(capitulo_padre, codigo, pos_cap_padre, sub_id, prof + 1, id, porcentaje_real, incremento_progreso)

                ' Written after the recursion returns, so its id comes after every nested row;
                ' amounts come from the sub-chapter's own line.
                txt_sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importe, importeCert, esCap, ud, prof, id) VALUES('-', ?, ?, ?, '" &
                                imp_real & "', '" & imp_cert &
                                "', True, 'tot', " & prof & ", " & id & ")"
                cmd = New OleDbCommand(txt_sql, informe_cnn)
                cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
                cmd.Parameters.AddWithValue("@partida", If(codigo, ""))
                cmd.Parameters.AddWithValue("@textocorto", If(textocorto, ""))
                cmd.ExecuteNonQuery()
            Else
                ' For SELECCION_PARTIDAS an item is kept only if the grid row at its position plus
                ' 1 is selected.
                If tipo_seleccion = "SELECCION_PARTIDAS" Then
                    j = p.GetDataPosicion + 1
                    ya = frmGrid1.FlexGrid.Rows(j).Selected
                Else
                    ya = True
                End If

                If ya Then
                    AgregarPartidaListado_Comparativo(p, capitulo_padre, capitulo_hijo, pos_cap_padre, sub_id, prof, id)
                    ' sub_id grows only for added items, so skipped items and sub-chapters leave
                    ' no gaps in item numbering.
                    sub_id += 1
                End If
            End If

            ' id grows for every child; tracing from 20001: item at 20001, then a sub-chapter
            ' whose title is 20002, its one item 20003 and its total 20004, with the next child at
            ' 20005.
            id += 1
        Next
    End Sub

    ''' <summary>
    ''' Writes one item row; sub_id and id are ByVal here, so the counters are advanced only by the
    ''' caller.
    ''' </summary>
    Private Sub AgregarPartidaListado_Comparativo(ByRef partida As clsPartida, ByVal capitulo_padre As String, ByVal capitulo_hijo As String, _
                            ByVal pos_cap_padre As Long, ByVal sub_id As Integer, ByVal prof As Integer, ByVal id As Long)

        Dim codigo, textocorto, str_idx As String
        Dim concepto As clsConcepto
        Dim hijo As Long
        Dim unidades As String
        Dim cant_real, cant_cert As Decimal
        Dim imp_real, imp_cert, precio As Decimal

        ' With indices_por_codigo the index is the immediate sub-chapter code, a dot and Format3N
        ' of sub_id; otherwise it starts with the top chapter's position, for example "3." for
        ' position 3.
        If indices_por_codigo Then
            str_idx = capitulo_hijo & "." & Format3N(sub_id.ToString())
        Else
            str_idx = pos_cap_padre.ToString & "." & Format3N(sub_id.ToString())
        End If
        hijo = partida.GetDataLong("hijo")
        concepto = pmt.Concepto(hijo)
        codigo = concepto.GetDataCodigo
        unidades = concepto.GetDataUnidades
        textocorto = concepto.GetDataTextoCorto
        ' Cut to 100 characters to fit the TEXT(100) column.
        If textocorto.Length > 100 Then
            textocorto = textocorto.Substring(0, 100)
        End If

        cant_real = partida.GetDataDecimal("cant_real")
        cant_cert = partida.GetDataDecimal("cant_cert")
        imp_real = partida.GetDataDecimal("imp_real")
        imp_cert = partida.GetDataDecimal("imp_cert")
        ' Price comes from the concept, while quantities and amounts come from this budget line.
        precio = concepto.GetDataPrecio

        ' Numbers go inline as quoted text; the five ? markers are idCap, capitulo, partida,
        ' textocorto and ud, matching the AddWithValue order below.
        Dim txt_sql As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, cantidad, cantidadCert, precio, importe, importeCert, esCap, ud, prof, id) VALUES(?, ?, ?, ?, '" & _
                                cant_real & "', '" & cant_cert & "', '" & _
                                precio & "', '" & imp_real & "', '" & imp_cert & "', False, ?, " & _
                                prof & ", " & id & ")"

        Dim cmd As New OleDbCommand(txt_sql, informe_cnn)
        cmd.Parameters.AddWithValue("@idCap", If(str_idx, ""))
        cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
        cmd.Parameters.AddWithValue("@partida", If(codigo, ""))
        cmd.Parameters.AddWithValue("@textocorto", If(textocorto, ""))
        cmd.Parameters.AddWithValue("@ud", If(unidades, ""))
        cmd.ExecuteNonQuery()
    End Sub

#End Region

End Module
