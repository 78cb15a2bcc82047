' Builds the data for two reports: a time-plan listing and an automatic-options listing. Each is
' written into a newly created report database over informe_cnn, read back into informe_ds, and
' passed to CargarVistaPrevia with a report code. For the time plan, CargarListado_PlanTiempos
' reads options from pmt and calls CrearInformeBase_PlanTiempos to open the connection and create
' the tables. It then walks the chapter tree through the recursive
' CargarCapitulosListado_PlanTiempos, which shares the module-level fecha_final_anterior and a
' ByRef row counter, and adds optional milestone and certificate rows. The options listing needs
' CrearInformeBase_OpcionesAuto to run before its first insert. Both entry points catch any
' exception, restore the progress bar and cursor, show a message and log the error.
Imports System.Data.OleDb

Partial Module modReports

#Region "Listado Plan Tiempos"

    ''' <summary>
    ''' Fills the Tiempos, Hitos and ImporteCertificado tables from the open budget in pmt, saves
    ''' the three tables as XML with schema next to the report base, and opens the preview with code
    ''' "PT".
    ''' </summary>
    Public Sub CargarListado_PlanTiempos()
        Try
            Dim dsHitos As DataSet = New DataSet
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' The "#Null#" sentinel returned by GetOtrosDatos means no heading is stored, so an
            ' empty name is saved to the NORNEDOR registry key.
            cabecera3 = pmt.GetOtrosDatos("NombreCabecera", pmt.titulo)
            If cabecera3 = "#Null#" Then nombre_presupuesto = "" Else nombre_presupuesto = cabecera3
            SaveSetting("NORNEDOR", "Variables", "nombrePresupuesto", nombre_presupuesto)

            Dim fecha_inicio_o As String = pmt.GetOtrosDatos("fechaInicioObra", "")
            Dim fecha_fin_o As String = pmt.GetOtrosDatos("fechaFinObra", "")
            ' With no stored end date the end equals the start, so both saved values are always
            ' filled.
            If fecha_fin_o = "" Then fecha_fin_o = fecha_inicio_o


            ' CDate throws on an empty or unparsable start date, and the outer Catch then abandons
            ' the whole listing.
            Dim fecha_inicio_o_d As Date = CDate(fecha_inicio_o)
            Dim mes_actual As Integer = fecha_inicio_o_d.Month
            Dim anyo_actual As Integer = fecha_inicio_o_d.Year

            ' The stored text converts implicitly to Integer, defaulting to 24 and raised to at
            ' least 6; it only sets how many certificate months are written below.
            Dim durPlanning As Integer = pmt.GetOtrosDatos("durPlanning", "24")
            If durPlanning < 6 Then durPlanning = 6

            ' Each flag is true only when the stored value is exactly "SI"; a missing or different
            ' value gives false. con_logo comes from the registry, not the budget.
            con_importes = (pmt.GetOtrosDatos("con_importes", "NO") = "SI")
            con_fechas = (pmt.GetOtrosDatos("con_fechas", "NO") = "SI")
            con_hitos = (pmt.GetOtrosDatos("con_hitos", "NO") = "SI")
            con_porcentajes = (pmt.GetOtrosDatos("con_porcentajes", "NO") = "SI")
            con_certificados = (pmt.GetOtrosDatos("con_certs", "NO") = "SI")
            con_logo = (GetSetting("NORNEDOR", "Variables", "con_logo9", "NO") = "SI")
            ' Must run before any insert, because it opens informe_cnn and creates the three
            ' tables.
            CrearInformeBase_PlanTiempos()

            ' The logo path is looked up in order: the registry path when imgLogoAll is "SI",
            ' otherwise the budget's imagenLogo, then the attachments folder "\0\" plus
            ' nombreImagenLogo. A file that exists is copied to the fixed temp logo.jpg; otherwise
            ' that temp file is deleted, so a logo from an earlier run is not left behind.
            If con_logo Then
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If
                If Not ExisteArchivo(ruta_logo) Then ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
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



            ' Seeds the shared end date with the works start, so the first item with no planned
            ' start of its own begins at the works start.
            fecha_final_anterior = fecha_inicio_o


            ' Passed ByRef through every recursion level, so rows are numbered 1, 2, 3 in visit
            ' order and stay unique as the Tiempos id column requires.
            Dim id As Long = 1  'acumulador de filas
            ' Starts at root concept 0. The reference date is the first of the start month, so
            ' chapter weeks count from that day: a start on 17 March gives a reference of 1 March.
            CargarCapitulosListado_PlanTiempos(0, DateSerial(anyo_actual, mes_actual, 1), id)


            'Guardamos las fechas en variables para volver a poder usarlas
            SaveSetting("NORNEDOR", "Variables", "fechaInicioObra", fecha_inicio_o)
            SaveSetting("NORNEDOR", "Variables", "fechaFinObra", fecha_fin_o)


            ' Each milestone row is inserted with only num and then updated one field at a time
            ' using num as the key. If two milestones share a num, each update reaches both rows.
            If con_hitos Then
                Dim tt As DataView = New DataView(pmt.dataset.Tables("Hitos"))
                Dim daHitos As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM Hitos", informe_cnn)
                Dim cbHitos As OleDbCommandBuilder = New OleDbCommandBuilder(daHitos)
                daHitos.Fill(dsHitos, "Hitos")
                Dim sqlStmt     As String           'puntero sobre strings
                Dim Stmt        As OleDbCommand     'puntero sobre comandos
                Dim i As Integer
                For i = 0 To tt.Count - 1
                    Dim num As String = tt(i).Item("num").ToString
                    Dim descripcion As String = tt(i).Item("descripcion").ToString
                    Dim fecha As String = tt(i).Item("fecha").ToString
                    Dim fecha_d As Date = Nothing
                    Dim semana As Integer
                    Try
                        fecha_d = CDate(fecha)
                        ' Milestone weeks are measured from the exact works start, not from the
                        ' first of the month. Example: 15 days after the start gives intervalo 15,
                        ' duracionI 16, and 16 / 7.6041… ≈ 2.10, which is then passed to Over.
                        Dim intervalo As TimeSpan = fecha_d.Subtract(fecha_inicio_o_d)
                        Dim duracionI As Long = intervalo.TotalDays + 1
                        semana = Over(CDec(duracionI) / 7.60416666666667D)
                    Catch ex As Exception
                        semana = 0
                    End Try
                    ' The implicit string-to-Integer conversion throws on a non-numeric position,
                    ' which aborts the listing through the outer Catch.
                    Dim posicion As Integer = tt(i).Item("posicion").ToString
                    Dim capitulo_id As Long = TLng(tt(i).Item("capitulo").ToString)
                    Dim capitulo_codigo As String
                    ' A chapter id of zero or below is stored with an empty chapter code.
                    If capitulo_id > 0 Then
                        capitulo_codigo = pmt.Concepto(capitulo_id).GetDataCodigo
                    Else
                        capitulo_codigo = ""
                    End If
                    ' OleDb binds ? placeholders by position and ignores the parameter names, so
                    ' the Add calls must follow the placeholder order.
                    sqlStmt = "INSERT INTO Hitos(num) VALUES(?)"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.Parameters.AddWithValue("@num", num)
                    Stmt.ExecuteNonQuery()
                    sqlStmt = "UPDATE Hitos SET [desc]=? WHERE [num]=?"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.Parameters.AddWithValue("@desc", descripcion)
                    Stmt.Parameters.AddWithValue("@num", num)
                    Stmt.ExecuteNonQuery()
                    sqlStmt = "UPDATE Hitos SET [fecha]=? WHERE [num]=?"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.Parameters.AddWithValue("@fecha", fecha)
                    Stmt.Parameters.AddWithValue("@num", num)
                    Stmt.ExecuteNonQuery()
                    ' semana and posicion are numbers and are joined into the SQL text; the text
                    ' fields go through parameters.
                    sqlStmt = "UPDATE Hitos SET [semana]=" & semana & " WHERE [num]=?"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.Parameters.AddWithValue("@num", num)
                    Stmt.ExecuteNonQuery()
                    sqlStmt = "UPDATE Hitos SET [posicion]=" & posicion & " WHERE [num]=?"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.Parameters.AddWithValue("@num", num)
                    Stmt.ExecuteNonQuery()
                    sqlStmt = "UPDATE Hitos SET [capitulo]=? WHERE [num]=?"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.Parameters.AddWithValue("@capitulo", If(capitulo_codigo, ""))
                    Stmt.Parameters.AddWithValue("@num", num)
                    Stmt.ExecuteNonQuery()
                Next
            End If

            ' Writes one row for each month from 1 to durPlanning, taking the amount from the "MES
            ' n" element of the importesCertificados XML.
            If con_certificados Then
                Dim importesCertificados As String = pmt.GetOtrosDatos("importesCertificados", "")
                Dim i As Integer
                For i = 1 To durPlanning
                    Dim importeCertificado As Decimal = TDec(GetValueXML(importesCertificados, "MES " & i))
                    Dim sqlStmt     As String           'puntero sobre strings
                    Dim Stmt        As OleDbCommand     'puntero sobre comandos
                    sqlStmt = "INSERT INTO ImporteCertificado(mes, importe) VALUES(" & i & ", '" & importeCertificado & "')"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.ExecuteNonQuery()
                Next
            End If

            ' A new DataSet is created after all inserts, so it holds the chapter, milestone and
            ' certificate rows of this run only.
            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            'load the data by using data adapter and fill the
            'dataset object
            'loading the Tiempos table
            Dim sqlString As String = "SELECT * FROM Tiempos"
            Dim CmdObject As OleDbCommand = New OleDbCommand(sqlString, informe_cnn)
            Dim reportDA As OleDbDataAdapter = New OleDbDataAdapter(CmdObject)
            reportDA.Fill(informe_ds, "Tiempos")

            'loading the ImporteCertificado table
            sqlString = "SELECT * FROM ImporteCertificado"
            CmdObject = New OleDbCommand(sqlString, informe_cnn)
            reportDA = New OleDbDataAdapter(CmdObject)
            reportDA.Fill(informe_ds, "ImporteCertificado")

            'loading the Hitos table
            sqlString = "SELECT * FROM Hitos"
            CmdObject = New OleDbCommand(sqlString, informe_cnn)
            reportDA = New OleDbDataAdapter(CmdObject)
            reportDA.Fill(informe_ds, "Hitos")

            'saving the dataset as xml schema
            informe_ds.WriteXml(ruta_informe_base & ".xml", XmlWriteMode.WriteSchema)

            frmMain.DesactivarBarraProgreso()
            CargarVistaPrevia("PT")
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_PlanTiempos: " & ex.Message)
        End Try
    End Sub

    ''Variables locales para almacenar las opciones
    Private Sub CrearInformeBase_PlanTiempos()
        ' Runs the shared base step first, then opens informe_cnn on ruta_informe_base with the
        ' Jet 4.0 OLE DB provider. The connection stays open for the inserts and reads made by the
        ' caller.
        CrearInformeBase()
        Dim sqlStmt     As String           'puntero sobre strings
        Dim Stmt        As OleDbCommand     'puntero sobre comandos
        'creacion de la tabla de tiempos
        informe_cnn = New OleDbConnection
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()
        ' id is UNIQUE, so every row needs a distinct counter value. CSC marks chapter rows.
        ' id_padre receives the parent's concept id, not a row id.
        sqlStmt = "CREATE TABLE Tiempos([id] LONG UNIQUE, [codigo] TEXT(15), [nombre] TEXT(100), [CSC] LOGICAL, [importe] DOUBLE, [semanaI] LONG, [duracionI] LONG, [semanaR] LONG, [duracionR] LONG, [id_padre] LONG)"
        Stmt = New OleDbCommand(sqlStmt, informe_cnn)
        Stmt.ExecuteNonQuery()
        'creacion de la tabla de certificaciones
        sqlStmt = "CREATE TABLE ImporteCertificado([mes] INTEGER, [importe] DOUBLE)"
        Stmt = New OleDbCommand(sqlStmt, informe_cnn)
        Stmt.ExecuteNonQuery()
        'creacion de la tabla de hitos
        sqlStmt = "CREATE TABLE Hitos([num] TEXT(5), [desc] TEXT(100), [fecha] TEXT(100), [semana] INTEGER, [posicion] INTEGER, [capitulo] TEXT(15))"
        Stmt = New OleDbCommand(sqlStmt, informe_cnn)
        Stmt.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Walks the children of concept id_padre depth first. A concept with subchapters becomes a
    ''' chapter row and is expanded before its next sibling, so each chapter row comes right before
    ''' its contents. Any other concept becomes a timed row with its start week, durations, optional
    ''' resumption and amount. fecha_inicio is the fixed reference date for every week number.
    ''' </summary>
    Private Sub CargarCapitulosListado_PlanTiempos(id_padre As Long, fecha_inicio As Date, ByRef id As Long)
        Dim descomposicion As clsDescomposicion = pmt.Concepto(id_padre).Descomposicion
        Dim i As Integer
        For i = 0 To descomposicion.numeroHijos - 1
            ' The "hijo" column of the decomposition view holds the child's concept id.
            Dim hijo_id As Long = CLng(descomposicion.data_view.Item(i).Item("hijo"))
            Dim concepto As clsConcepto = pmt.Concepto(hijo_id)
            Dim concepto_codigo As String = concepto.GetDataCodigo
            Dim concepto_texto_corto As String = concepto.GetDataTextoCorto

            If concepto.contieneSubcapitulos Then
                Dim sqlStmt     As String           'puntero sobre strings
                Dim Stmt        As OleDbCommand     'puntero sobre comandos
                'INSERCION del concepto capitulo con una duración 0
                sqlStmt = "INSERT INTO Tiempos(id, codigo, nombre, CSC, semanaI, semanaR, id_padre) VALUES(" & id & ", ?, ?, True, 0, 0, " & id_padre & ")"
                Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                Stmt.Parameters.AddWithValue("@codigo", If(concepto_codigo, ""))
                Stmt.Parameters.AddWithValue("@nombre", If(concepto_texto_corto, ""))
                Stmt.ExecuteNonQuery()
                ' The counter is advanced before recursing, so children receive higher ids than
                ' their chapter.
                id = id + 1
                CargarCapitulosListado_PlanTiempos(hijo_id, fecha_inicio, id)
            Else
                ' Despite its name, fecha_fin here holds the item's planned start. An empty date,
                ' or usar_tiemposNORNEDOR being set, replaces it with the end of the previously
                ' visited item.
                Dim fecha_fin As Date = pmt.GetPlanTiemposDate(hijo_id, "fecha_inicio")
                If fecha_fin = Nothing Or usar_tiemposNORNEDOR Then
                    'No esta realizado el planning, escogemos la opción del anterior
                    fecha_fin = fecha_final_anterior
                End If
                ' Example: reference 1 March and start 16 March give 15 days, dias 16, and 16 /
                ' 7.6041… ≈ 2.10 before Over.
                Dim intervaloI As TimeSpan = fecha_fin.Subtract(fecha_inicio)
                Dim dias As Long = intervaloI.TotalDays + 1
                Dim semanaI As Long = Over(CDec(dias) / 7.60416666666667D)
                Dim duracionI As Long
                Dim semanaR As Long
                Dim fecha_reanudacion As Date
                Dim fecha_fin_final As Date
                Dim duracionF As Long
                Dim duracion As Decimal
                Dim importe As Decimal
                ' With usar_tiemposNORNEDOR set, the duration is duracionP_real or duracionP_tipo
                ' depending on tipo_listado, and there is never a resumption.
                If usar_tiemposNORNEDOR Then
                    If tipo_listado = "REAL" Then
                        duracion = pmt.GetPlanTiemposDecimal(hijo_id, "duracionP_real")
                    Else
                        duracion = pmt.GetPlanTiemposDecimal(hijo_id, "duracionP_tipo")
                    End If
                    ' Example: a duration of 10 gives 10 / 5.4315… ≈ 1.84 before Over.
                    duracionI = Over(duracion / 5.431547619047625D)
                    'Si hemos decidido usar el planning anterior, la duracion I es la duracion F original
                    fecha_fin_final = fecha_fin.AddDays(duracion / 5 * 7)
                    semanaR = 0
                    duracionF = 0
                Else
                    'Comprobamos si tiene reanudacion
                    duracion = pmt.GetPlanTiemposDecimal(hijo_id, "duracion_inicio")
                    duracionI = Over(duracion / 5.431547619047625D)
                    ' An unset resumption date (Nothing) means the work is not interrupted.
                    fecha_reanudacion = pmt.GetPlanTiemposDate(hijo_id, "fecha_reanudacion")
                    If fecha_reanudacion = Nothing Then
                        'No hay interrupcion, calculamos directamente la fecha final
                        fecha_fin_final = fecha_fin.AddDays(duracion / 5 * 7)
                        semanaR = 0
                        duracionF = 0
                    Else
                        'Hay interrupcion, calculamos primero la fecha de reanudacion
                        'Ahora hay que convertir la diferencia en semanas
                        intervaloI = fecha_reanudacion.Subtract(fecha_inicio)
                        Dim duracion_reanudacion As Long = intervaloI.TotalDays + 1
                        semanaR = Over(CDec(duracion_reanudacion) / 7.60416666666667D)
                        duracion = pmt.GetPlanTiemposDecimal(hijo_id, "duracion_reanudacion")
                        duracionF = Over(duracion / 5.431547619047625D)
                        fecha_fin_final = fecha_reanudacion.AddDays(duracion / 5 * 7)
                    End If
                End If
                ' fecha_final_anterior carries across the whole depth-first walk. A later item
                ' with no start date of its own starts where the previously visited item ended,
                ' even when that item sits in another chapter. When usar_tiemposNORNEDOR is set,
                ' every item starts this way.
                fecha_final_anterior = fecha_fin_final
                ' The amount is the real or the type sum of the item's decomposition, chosen by
                ' tipo_listado as for the durations.
                If tipo_listado = "REAL" Then
                    importe = concepto.Descomposicion.GetSumaReal()
                Else
                    importe = concepto.Descomposicion.GetSumaTipo()
                End If
                Dim sqlStmt     As String           'puntero sobre strings
                Dim Stmt        As OleDbCommand     'puntero sobre comandos
                ' The numbers are joined into the SQL text and importe is quoted; codigo and
                ' nombre bind positionally to the two placeholders.
                sqlStmt = "INSERT INTO Tiempos(id, codigo, nombre, CSC, importe, semanaI, duracionI, semanaR, duracionR, id_padre) VALUES(" _
                              & id & ", ?, ?, False, '" _
                              & importe & "', " _
                              & semanaI & ", " _
                              & duracionI & ", " _
                              & semanaR & ", " _
                              & duracionF & ", " _
                              & id_padre & ")"
                Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                Stmt.Parameters.AddWithValue("@codigo", If(concepto_codigo, ""))
                Stmt.Parameters.AddWithValue("@nombre", If(concepto_texto_corto, ""))
                Stmt.ExecuteNonQuery()
                ' The counter is advanced only after a successful insert; a failed insert throws
                ' out of the walk.
                id = id + 1
            End If
        Next
    End Sub

#End Region

#Region "Listado Opciones Auto" 

    ''' <summary>
    ''' Fills otrosDatos with one header row and Opciones with title rows (esTitulo True), each
    ''' followed by its data rows in insertion order, then reads both tables back and opens the
    ''' preview with code "OA".
    ''' </summary>
    Public Sub CargarListado_OpcionesAuto()
        Try
            numero_listado = -2
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            base_tipo = pmt.GetOtrosDatos("baseTipo", "")

            ' Falls back to the budget title when tituloObra is not stored.
            nombre_presupuesto = pmt.GetOtrosDatos("tituloObra", pmt.titulo)
            Dim supConstruida As String = pmt.GetOtrosDatos("supConstruida", "0")
            Dim presupuestoTipo As Decimal = TDec(pmt.GetOtrosDatos("presupuestoTipo", "0"))
            Dim costeMetro2 As Decimal = TDec(pmt.GetOtrosDatos("costeMetro2", "0"))

            Dim sqlStmt     As String           'puntero sobre strings
            Dim Stmt        As OleDbCommand     'puntero sobre comandos

            CrearInformeBase_OpcionesAuto()

            ' numListado is fixed at 0. supConstruida goes in as the stored text, and the two
            ' amounts are formatted with two decimals, so 1234.5 becomes 1234.50.
            sqlStmt = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, supConstruida, presupuestoTipo, costeMetro2, baseTipo) VALUES(0, ?, '" _
                              & supConstruida & "', '" _
                              & Format(presupuestoTipo, "0.00") & "', '" _
                              & Format(costeMetro2, "0.00") & "', ?)"
            Stmt = New OleDbCommand(sqlStmt, informe_cnn)
            Stmt.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
            Stmt.Parameters.AddWithValue("@baseTipo", If(base_tipo, ""))
            Stmt.ExecuteNonQuery()

            sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES('NOMBRE DE LA OBRA', True)"
            Stmt = New OleDbCommand(sqlStmt, informe_cnn)
            Stmt.ExecuteNonQuery()

            sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES(?, False)"
            Stmt = New OleDbCommand(sqlStmt, informe_cnn)
            Stmt.Parameters.AddWithValue("@datos", If(nombre_presupuesto, ""))
            Stmt.ExecuteNonQuery()

            opciones_auto = pmt.GetOtrosDatos("opciones_auto", "")
            Dim opciones As String = GetValueXML(opciones_auto, "OPCIONES")

            sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES('OPCIONES DE LA CONSTRUCCIÓN', True)"
            Stmt = New OleDbCommand(sqlStmt, informe_cnn)
            Stmt.ExecuteNonQuery()

            Dim i As Integer = 0

            ' Options are read from "OPCION 0" upward and stop at the first empty value, so any
            ' entries after a gap are not shown.
            Dim texto_insertar As String = GetValueXML(opciones, "OPCION 0")
            While Not texto_insertar = ""
                sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES(?, False)"
                Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                Stmt.Parameters.AddWithValue("@datos", texto_insertar)
                Stmt.ExecuteNonQuery()
                i = i + 1
                texto_insertar = GetValueXML(opciones, "OPCION " & i)
            End While

            ''Comprobamos si es una Hoja03
            If base_tipo.StartsWith("H03") Then
                'Obtenemos las dos subseccions
                Dim informe_trabajos As String = GetValueXML(opciones_auto, "TRABAJOS")
                Dim informe_valores As String = GetValueXML(opciones_auto, "VALORES")

                sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES('TRABAJOS A REALIZAR POR ESTANCIA', True)"
                Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                Stmt.ExecuteNonQuery()

                ' Unlike the other lists, every index from 1 to 4999 is checked, so gaps do not
                ' end the list. Texts starting with three spaces become plain rows, and all others
                ' become subtitles.
                Dim j As Integer = 1
                texto_insertar = GetValueXML(informe_trabajos, "TRABAJO 1")
                While j < 5000
                    texto_insertar = GetValueXML(informe_trabajos, "TRABAJO " & j)
                    If Not texto_insertar = "" Then
                        If texto_insertar.StartsWith("   ") Then 'Caso de una línea de tabla corrida
                            sqlStmt = "INSERT INTO Opciones(datos, esTitulo, esSubtitulo) VALUES(?, False, False)"
                            Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                            Stmt.Parameters.AddWithValue("@datos", texto_insertar)
                            Stmt.ExecuteNonQuery()
                        Else
                            sqlStmt = "INSERT INTO Opciones(datos, esTitulo, esSubtitulo) VALUES(?, False, True)"
                            Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                            Stmt.Parameters.AddWithValue("@datos", texto_insertar)
                            Stmt.ExecuteNonQuery()
                        End If
                    End If
                    j = j + 1
                End While


                ' In this branch the qualities appear under the heading OTROS TRABAJOS; they are
                ' numbered from 1 and stop at the first empty value.
                Dim informe_calidades As String = GetValueXML(opciones_auto, "CALIDADES")


                sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES('OTROS TRABAJOS', True)"
                Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                Stmt.ExecuteNonQuery()

                j = 1
                texto_insertar = GetValueXML(informe_calidades, "CALIDAD 1")
                While Not texto_insertar = ""
                    sqlStmt = "INSERT INTO Opciones(datos, esTitulo, esSubtitulo) VALUES(?, False, False)"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.Parameters.AddWithValue("@datos", texto_insertar)
                    Stmt.ExecuteNonQuery()
                    j = j + 1
                    texto_insertar = GetValueXML(informe_calidades, "CALIDAD " & j)
                End While

                Dim trabajos As String = GetValueXML(opciones_auto, "SUPERFICIES")

                sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES('SUPERFICIES PARCIALES ÚTILES', True)"
                Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                Stmt.ExecuteNonQuery()

                ' Checks indices 0 to 19, skipping empty entries and those ending in ": 0". For
                ' example "Cocina: 0" is dropped, but "Cocina: 10" is kept.
                j = 0
                texto_insertar = GetValueXML(trabajos, "SUPERFICIE 0")
                While j < 20
                    If Not texto_insertar = "" Then
                        If Not texto_insertar.EndsWith(": 0") Then
                            sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES(?, False)"
                            Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                            Stmt.Parameters.AddWithValue("@datos", texto_insertar)
                            Stmt.ExecuteNonQuery()
                        End If
                    End If
                    j = j + 1
                    texto_insertar = GetValueXML(trabajos, "SUPERFICIE " & j)
                End While
            Else 'Si no es una Hoja03
                ' The non-H03 layout puts the qualities under their own heading, numbered from 1
                ' and stopping at the first empty value.
                Dim informe_calidades As String = GetValueXML(opciones_auto, "CALIDADES")

                sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES('CALIDADES DE LA CONSTRUCCIÓN', True)"
                Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                Stmt.ExecuteNonQuery()

                Dim j As Integer = 1
                texto_insertar = GetValueXML(informe_calidades, "CALIDAD 1")
                While Not texto_insertar = ""
                    sqlStmt = "INSERT INTO Opciones(datos, esTitulo, esSubtitulo) VALUES(?, False, False)"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.Parameters.AddWithValue("@datos", texto_insertar)
                    Stmt.ExecuteNonQuery()
                    j = j + 1
                    texto_insertar = GetValueXML(informe_calidades, "CALIDAD " & j)
                End While

                ' Answers come from the RESPUESTAS section under OTROS DATOS and stop at the first
                ' empty "RESPUESTA n".
                Dim informe_trabajos As String = GetValueXML(opciones_auto, "RESPUESTAS")

                sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES('OTROS DATOS', True)"
                Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                Stmt.ExecuteNonQuery()

                j = 1
                texto_insertar = GetValueXML(informe_trabajos, "RESPUESTA 1")
                While Not texto_insertar = ""
                    sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES(?, False)"
                    Stmt = New OleDbCommand(sqlStmt, informe_cnn)
                    Stmt.Parameters.AddWithValue("@datos", texto_insertar)
                    Stmt.ExecuteNonQuery()
                    j = j + 1
                    texto_insertar = GetValueXML(informe_trabajos, "RESPUESTA " & j)
                End While
            End If
            ' This closing title row is inserted with no data row after it.
            sqlStmt = "INSERT INTO Opciones(datos, esTitulo) VALUES('SUPERFICIE TOTAL', True)"
            Stmt = New OleDbCommand(sqlStmt, informe_cnn)
            Stmt.ExecuteNonQuery()

            ' Only Opciones and otrosDatos are read back; no XML copy is written for this listing.
            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            'load the data by using data adapter and fill the
            'dataset object
            'loading the Opciones table
            Dim sqlString As String = "SELECT * FROM Opciones"
            Dim CmdObject As OleDbCommand = New OleDbCommand(sqlString, informe_cnn)
            Dim reportDA As OleDbDataAdapter = New OleDbDataAdapter(CmdObject)
            reportDA.Fill(informe_ds, "Opciones")


            sqlString = "SELECT * FROM otrosDatos"
            CmdObject = New OleDbCommand(sqlString, informe_cnn)
            reportDA = New OleDbDataAdapter(CmdObject)
            reportDA.Fill(informe_ds, "otrosDatos")


            frmMain.DesactivarBarraProgreso()
            CargarVistaPrevia("OA")
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_OpcionesAuto: " & ex.Message)
        End Try
    End Sub

#End Region
End Module
