' Migrates older-format milestone and time-plan data, and manages the DataSet that mirrors a Jet
' database through one adapter and command builder per table. FillDataSet creates a table's
' adapter and loads its rows, UpdateDataSet writes changes back through that adapter, and
' ClearDataSet empties the in-memory rows, so a table must be filled before it can be updated. The
' two migration routines query concept "adjuntos" text on the shared connection cnn, store what
' they find in Hitos or PlanTiempos, and write it back through UpdateDataSet. The milestone
' migration ends by calling OrdenarHitos to rank milestones by date. NuevoPresupuesto builds a new
' database file with the full schema, and the OtrosDatos helpers save key/value settings at once.
Imports System.Data.OleDb
Imports System.Xml

Partial Public Class clsPMTv8


    ' ========================================================================
    ' %% =====================================================================
    ' %% LeerHitosPMTv6
    ' %% descripcion Convierte los hitos de la version v6 asignando a cada
    '              hito el concepto afectado
    ' %% parametros
    ' %% salida
    ' %% ===================================================================== 
    ' ========================================================================
    Public Sub LeerHitosPMTv6()
        ' For each milestone, finds the concepts whose adjuntos text holds its number in a HITO1,
        ' HITO2 or HITO3 tag. The first concept goes into the milestone's capitulo, and each
        ' further concept becomes a new milestone numbered above the current highest. The routine
        ' then saves Hitos and reranks it with OrdenarHitos. Any exception stops the routine at
        ' that point and is logged.
        Try

            Dim dataview As DataView
            dataview = New DataView()


            ' [num] is declared TEXT(5), so this sort is by text, not by number.
            dataview = New DataView(dataset.Tables("Hitos"))
            dataview.Sort = "[num] DESC"

            ' An empty Hitos table leaves nothing to migrate, so neither the save nor the
            ' reranking runs.
            If dataview.Count = 0 Then Return


            Dim num_hito As Long   ' Numero del hito generado
            ' The highest numeric [num] value gives the start for new numbers. With a top
            ' value of 7, the first added milestone is 8. [num] is a text column, so this value
            ' must convert with CLng.
            num_hito = CLng(dataview(0)("num")) + 1
            ' The text sort puts "9" before "10", so the first row may not hold the largest
            ' number. With "9" and "10", the start is 10, and the loop then raises it to 11. A
            ' non-numeric [num] makes CLng throw, which ends the whole routine in the Catch.
            For Each fila As DataRowView In dataview
                If CLng(fila("num")) >= num_hito Then num_hito = CLng(fila("num")) + 1
            Next


            Dim rows() As DataRow ' Array para almacenar los datos de los registros
            ' Select returns an array taken now, so milestones added to the table later in the
            ' loop are not visited again.
            rows = dataset.Tables("Hitos").Select()

            Dim num_hito_anterior As String
            Dim i, j As Integer
            Dim sentencia_sql As String
            Dim idx_concepto As Long ' Codigo del concepto por el cual esta afectado el hito
            Dim desc_hito As String     ' Descripcion del hito
            Dim fecha_hito As String     ' Fecha del hito


            ' Por cada hito con varias conceptos afectados, crear uno distinto para cada concepto
            For i = 0 To rows.Length - 1

                ' Single quotes are doubled so the number can sit inside a SQL string literal.
                num_hito_anterior = rows(i)("num").ToString.Replace("'", "''")

                ' The closing tag follows the number inside each pattern, so milestone "1" does
                ' not match "<HITO1>12</HITO1>". The surrounding % lets the tag appear anywhere in
                ' adjuntos.
                sentencia_sql = "SELECT idx FROM Conceptos " _
                            & "WHERE [adjuntos] LIKE '%<HITO1>" + num_hito_anterior + "</HITO1>%' " _
                            & "OR [adjuntos] LIKE '%<HITO2>" + num_hito_anterior + "</HITO2>%' " _
                            & "OR [adjuntos] LIKE '%<HITO3>" + num_hito_anterior + "</HITO3>%'"

                Dim comando As OleDbCommand
                ' Each milestone gets its own command and a separate DataSet on the shared
                ' connection, so the main dataset's Conceptos table is left untouched.
                comando = New OleDbCommand(sentencia_sql, cnn)
                Dim adaptador As OleDbDataAdapter
                adaptador = New OleDbDataAdapter(comando)
                Dim temp_ds As DataSet
                temp_ds = New DataSet

                ' Dataset desconectado para almacenar los datos del concepto al que se le asigna el hito en el nuevo formato
                adaptador.Fill(temp_ds, "Conceptos")
                dataview = New DataView(temp_ds.Tables("Conceptos"))

                ' Si se ha encontrado algun concepto vinculado al hito
                If dataview.Count > 0 Then

                    ' Asigno el capitulo al hito con el fin de ver que capitulo esta afectado en esta nueva
                    idx_concepto = dataview(0).Item("idx")
                    ' The query has no ORDER BY, so which matching concept stays on the original
                    ' milestone depends on the order the provider returns the rows.
                    rows(i)("capitulo") = idx_concepto

                    ' Almacenar descripcion y fecha del hito
                    desc_hito = rows(i)("descripcion").ToString
                    fecha_hito = rows(i)("fecha").ToString

                    'En caso de existir mas de un concepto afectado, el primero lo almacenara en el hito y el resto se ingresaran como nuevos hitos
                    For j = 1 To dataview.Count - 1
                        idx_concepto = dataview(j).Item("idx")
                        SetHito(num_hito, desc_hito, fecha_hito, idx_concepto)
                        Ejecutar(sentencia_sql)
                        num_hito = num_hito + 1 ' Incremento el numero de hito ya que se ha anexado uno nuevo
                    Next

                End If

            Next

            ' This writes the capitulo changes through da_hitos, so FillDataSet("Hitos") must have
            ' run earlier.
            UpdateDataSet("Hitos")

            ' Reranking runs only after the save, and OrdenarHitos saves Hitos again itself.
            OrdenarHitos()

        Catch ex As Exception
            ' An exception is logged and not rethrown, so the caller is not told that the
            ' migration stopped partway.
            AddLog("clsPMTv8.LeerHitosPMTv6: " + ex.Message)
        End Try
    End Sub


    Public Sub OrdenarHitos()

        ' Gives each milestone a 1-based rank by date and passes it to SetPosicionHito. Milestones
        ' whose date cannot be parsed take the last positions.
        Try

            Dim FechaHito As String    ' Fecha del hito que se evalua su posicion
            Dim FechaIndex As String   ' Fecha hito con la cual se compara la posicion del Hito actual
            Dim dtFechaHito As Date     ' Variable para poder ordenar el conjunto de hitos
            Dim dtFechaIndex As Date    ' Variable para poder ordenar el conjunto de hitos
            Dim NumIndex As Long    ' Almacena el numero del hito con el que se compara memoria
            Dim i, j, posicion As Integer
            Dim ErrConver_num As Integer = 0
            Dim dataview As DataView 'Variable para recorrer la tabla
            dataview = New DataView

            dataview = New DataView(dataset.Tables("Hitos"))


            For j = 0 To dataview.Count - 1

                ' [num] is text, so this assignment converts it implicitly, and a non-numeric
                ' value throws into the outer Catch.
                NumIndex = dataview(j)("num")
                FechaHito = dataview(j)("fecha").ToString

                Try
                    ' A failed parse leaves the default Date. The test below compares against that
                    ' default, so a date that parses to that same value is also treated as
                    ' unparseable.
                    dtFechaHito = CDate(FechaHito)
                Catch ex As Exception
                    dtFechaHito = Nothing
                End Try


                ' Unparseable dates take positions counting down from the end. With four
                ' milestones, the first unparseable one gets 4 and the next gets 3.
                If dtFechaHito = Nothing Then
                    posicion = dataview.Count - ErrConver_num
                    ErrConver_num += 1
                Else
                    ' The position starts at the count and drops by one for each other milestone
                    ' that must come after this one. The earliest of three valid dates ends at 3 -
                    ' 2 = 1.
                    posicion = dataview.Count
                    For i = 0 To dataview.Count - 1
                        ' No se compara el hito en el cual se calcula la posicion, ya que si no, siempre daria falso al compararlo
                        ' con la misma fecha
                        If j <> i Then
                            ' Asigno a la varibale la fecha hito con la que se va a comparar el actual
                            FechaIndex = dataview(i)("fecha").ToString

                            Try
                                dtFechaIndex = CDate(FechaIndex)
                            Catch ex As Exception
                                dtFechaIndex = Nothing
                            End Try

                            ' Comparacion de las fechas

                            If dtFechaIndex = Nothing Then
                                ' An unparseable date on the other milestone counts as later,
                                ' which keeps every valid date ahead of all unparseable ones.
                                posicion -= 1
                            ElseIf dtFechaHito < dtFechaIndex Then
                                ' Equal dates do not lower each other's position, so tied
                                ' milestones receive the same position.
                                posicion -= 1
                            End If
                        End If
                    Next
                End If

                ' The number and the position computed for it are handed to SetPosicionHito.
                SetPosicionHito(NumIndex, posicion)
            Next

            ' Saves the positions written into Hitos.
            UpdateDataSet("Hitos")


        Catch ex As Exception
            AddLog("clsPMTv8.OrdenarHitos: " + ex.Message)
        End Try
    End Sub

    ' ========================================================================
    ' %% =====================================================================
    ' %% LeerPlanTiemposPMTv6
    ' %% descripcion Funcion que lee los datos del planificador de tiempos 
    '              de la version v6 de nornedor en xml y los guarda en la 
    '              tabla nueva
    ' %% parametros
    ' %% salida
    ' %% ===================================================================== 
    ' ========================================================================
    Public Sub LeerPlanTiemposPMTv6()
        ' Moves each concept's PLAN_TIEMPOS XML from adjuntos into its own PlanTiempos row, then
        ' removes the tag and saves the concept. The concept's Conceptos table is saved and
        ' emptied after each concept, and the UI is serviced during the loop.
        Try


            Dim dataview As DataView
            dataview = New DataView()
            Dim sentencia_sql As String
            ' Finds every concept whose adjuntos mentions a PLAN_TIEMPOS tag anywhere. Only the
            ' idx is read here, and the full concept is loaded per row below.
            sentencia_sql = "SELECT idx FROM Conceptos " _
                                        & "WHERE adjuntos LIKE '%<PLAN_TIEMPOS>%'"

            Dim comando As OleDbCommand
            comando = New OleDbCommand(sentencia_sql, cnn)
            Dim da As OleDbDataAdapter
            da = New OleDbDataAdapter(comando)
            Dim ds As DataSet
            ds = New DataSet

            ' Dataset desconectado para almacenar los datos de los conceptos con plan de tiempos
            da.Fill(ds, "Conceptos")
            dataview = New DataView(ds.Tables("Conceptos"))

            Dim i As Integer
            For i = 0 To dataview.Count - 1

                Dim idx_conc As Long
                idx_conc = dataview(i)("idx")

                Dim Concepto_act As clsConcepto
                ' The concept object is what gives adjuntos its read and write access.
                Concepto_act = Me.Concepto(idx_conc)

                Dim adjuntos As String
                adjuntos = Concepto_act.GetDataString("adjuntos")

                ' Primera influencia al plan de tiempos
                Dim XMLTiempos As String
                ' The real and typical plans are nested inside PLAN_TIEMPOS, and the start and
                ' resume data are nested inside the real plan, so each value is reached by
                ' narrowing the XML step by step.
                XMLTiempos = GetValueXML(adjuntos, "PLAN_TIEMPOS")

                ' With an empty PLAN_TIEMPOS value no PlanTiempos row is made, but the tag is
                ' still removed further down.
                If XMLTiempos <> "" Then

                    Dim XMLTiemposReal As String
                    XMLTiemposReal = GetValueXML(XMLTiempos, "TIEMPOS_REAL")

                    Dim InicioXML As String
                    InicioXML = GetValueXML(XMLTiemposReal, "INICIO")
                    Dim ReanudacionXML As String
                    ReanudacionXML = GetValueXML(XMLTiemposReal, "REANUDACION")

                    Dim XMLTiemposTipo As String
                    XMLTiemposTipo = GetValueXML(XMLTiempos, "TIEMPOS_TIPO")

                    Dim duracionpredichareal, duracionpredichatipo As Decimal
                    Dim durinicio, durreanudacion As Decimal
                    Dim fechainicioplanif, fechareanudacionplanif As String


                    ' TDec turns the text read from the XML into Decimal for the duration columns.
                    duracionpredichareal = TDec(GetValueXML(XMLTiemposReal, "DURACION_ESTIMADA"))
                    duracionpredichatipo = TDec(GetValueXML(XMLTiemposTipo, "DURACION_ESTIMADA"))


                    durinicio = TDec(GetValueXML(InicioXML, "DURACION_USUARIO"))
                    durreanudacion = TDec(GetValueXML(ReanudacionXML, "DURACION_USUARIO"))

                    fechainicioplanif = GetValueXML(InicioXML, "FECHA")
                    fechareanudacionplanif = GetValueXML(ReanudacionXML, "FECHA")

                    Dim row As DataRow
                    ' The row goes into the main dataset's PlanTiempos table and is saved through
                    ' da_plan_tiempos, so FillDataSet("PlanTiempos") must have run beforehand.
                    row = dataset.Tables("PlanTiempos").NewRow

                    row.BeginEdit()
                    row.Item("id_concepto") = idx_conc
                    row.Item("fecha_inicio") = fechainicioplanif
                    row.Item("duracion_inicio") = durinicio
                    row.Item("fecha_reanudacion") = fechareanudacionplanif
                    row.Item("duracion_reanudacion") = durreanudacion
                    row.Item("duracionP_real") = duracionpredichareal
                    row.Item("duracionP_tipo") = duracionpredichatipo
                    row.EndEdit()

                    dataset.Tables("PlanTiempos").Rows.Add(row)
                    UpdateDataSet("PlanTiempos")

                End If

                'Borro el xml y actualizo el concepto
                DelTagXML(adjuntos, "PLAN_TIEMPOS")
                ' DelTagXML is given adjuntos, and that variable is then stored back into the
                ' concept.
                Concepto_act.SetDataString("adjuntos", adjuntos)

                UpdateDataSet("Conceptos")
                ' Empties the in-memory Conceptos table after each concept has been saved, so it
                ' does not keep growing across the loop.
                ClearDataSet("Conceptos")
                ' Lets the UI process pending messages while many concepts are migrated.
                My.Application.DoEvents()
            Next
            ' PlanTiempos rows are written as each one is added, before its concept is stored,
            ' and the table is emptied here once all concepts are done.
            UpdateDataSet("PlanTiempos")
            ClearDataSet("PlanTiempos")

        Catch ex As Exception
            AddLog("clsPMTv8.PlanTiemposPMTv6: " + ex.Message)
        End Try
    End Sub


    'Establece si es base de precios
    Public Sub SetBasePrecios(ByVal valor As Boolean)
        ' Keeps the flag in memory and also saves it as "SI" or "NO" under OtrosDatos, which
        ' writes to the database at once.
        Me.esBasePrecios = valor
        If Me.esBasePrecios Then
            SetOtrosDatos("esBasePrecios", "SI")
        Else
            SetOtrosDatos("esBasePrecios", "NO")
        End If
    End Sub

    Public Sub FillDataSet(ByVal tabla As String, ByVal sql As String)
        ' Each call replaces that table's adapter and command builder, so a later UpdateDataSet
        ' uses the SQL from the most recent fill. Rows are added to whatever the table already
        ' holds, and an unknown table name does nothing.
        Select Case tabla
            Case "Conceptos"
                da_conceptos = New OleDbDataAdapter(sql, Me.cnn)
                ' AddWithKey loads the primary key, which lets the command builder produce update
                ' and delete commands and lets a refill match rows that are already loaded.
                da_conceptos.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ' On a refill, rows matched by key take the database values as both current and
                ' original values.
                da_conceptos.FillLoadOption = LoadOption.OverwriteChanges
                da_conceptos.Fill(Me.dataset, tabla)
                ' The builder produces the insert, update and delete commands for this adapter
                ' from its single-table SELECT. Those are the commands UpdateDataSet relies on.
                cb_conceptos = New OleDbCommandBuilder(da_conceptos)
            Case "Descomposiciones"
                da_descomposiciones = New OleDbDataAdapter(sql, Me.cnn)
                da_descomposiciones.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_descomposiciones.FillLoadOption = LoadOption.OverwriteChanges
                da_descomposiciones.Fill(Me.dataset, tabla)
                cb_descomposiciones = New OleDbCommandBuilder(da_descomposiciones)
            Case "LineasMedicion"
                da_lineas_medicion = New OleDbDataAdapter(sql, Me.cnn)
                da_lineas_medicion.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_lineas_medicion.FillLoadOption = LoadOption.OverwriteChanges
                da_lineas_medicion.Fill(Me.dataset, tabla)
                cb_lineas_medicion = New OleDbCommandBuilder(da_lineas_medicion)
            Case "LineasCertificacion"
                da_lineas_certificacion = New OleDbDataAdapter(sql, Me.cnn)
                da_lineas_certificacion.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_lineas_certificacion.FillLoadOption = LoadOption.OverwriteChanges
                da_lineas_certificacion.Fill(Me.dataset, tabla)
                cb_lineas_certificacion = New OleDbCommandBuilder(da_lineas_certificacion)
            Case "Variables"
                da_variables = New OleDbDataAdapter(sql, Me.cnn)
                da_variables.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_variables.FillLoadOption = LoadOption.OverwriteChanges
                da_variables.Fill(Me.dataset, tabla)
                cb_variables = New OleDbCommandBuilder(da_variables)
            Case "IncidenciasPC"
                da_incidencias = New OleDbDataAdapter(sql, Me.cnn)
                da_incidencias.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_incidencias.FillLoadOption = LoadOption.OverwriteChanges
                da_incidencias.Fill(Me.dataset, tabla)
                cb_incidencias = New OleDbCommandBuilder(da_incidencias)
            Case "CambiosDH"
                da_deshacer = New OleDbDataAdapter(sql, Me.cnn)
                da_deshacer.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_deshacer.FillLoadOption = LoadOption.OverwriteChanges
                da_deshacer.Fill(Me.dataset, tabla)
                cb_deshacer = New OleDbCommandBuilder(da_deshacer)
            Case "OtrosDatos"
                da_otros_datos = New OleDbDataAdapter(sql, Me.cnn)
                da_otros_datos.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ' Unlike most tables, OtrosDatos and Hitos leave the adapter's FillLoadOption
                ' unset.
                da_otros_datos.Fill(Me.dataset, tabla)
                cb_otros_datos = New OleDbCommandBuilder(da_otros_datos)
            Case "Hitos"
                da_hitos = New OleDbDataAdapter(sql, Me.cnn)
                da_hitos.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_hitos.Fill(Me.dataset, tabla)
                cb_hitos = New OleDbCommandBuilder(da_hitos)

            Case "PlanTiempos"
                da_plan_tiempos = New OleDbDataAdapter(sql, Me.cnn)
                da_plan_tiempos.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_plan_tiempos.FillLoadOption = LoadOption.OverwriteChanges
                da_plan_tiempos.Fill(Me.dataset, tabla)
                cb_plan_tiempos = New OleDbCommandBuilder(da_plan_tiempos)

            Case "Adjuntos"
                da_adjuntos = New OleDbDataAdapter(sql, Me.cnn)
                da_adjuntos.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_adjuntos.FillLoadOption = LoadOption.OverwriteChanges
                da_adjuntos.Fill(Me.dataset, tabla)
                cb_adjuntos = New OleDbCommandBuilder(da_adjuntos)

            Case "Busqueda"
                da_busqueda = New OleDbDataAdapter(sql, Me.cnn)
                da_busqueda.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da_busqueda.FillLoadOption = LoadOption.OverwriteChanges
                da_busqueda.Fill(Me.dataset, tabla)
                cb_busqueda = New OleDbCommandBuilder(da_busqueda)


        End Select
    End Sub

    Public Sub UpdateDataSet(ByVal tabla As String)
        ' Sends the table's pending inserts, updates and deletes through its adapter. A table
        ' never filled has no adapter, so the call throws. An unknown name does nothing.
        Select Case tabla
            Case "Conceptos"
                da_conceptos.Update(Me.dataset, tabla)
            Case "Descomposiciones"
                da_descomposiciones.Update(Me.dataset, tabla)
            Case "LineasMedicion"
                da_lineas_medicion.Update(Me.dataset, tabla)
            Case "LineasCertificacion"
                da_lineas_certificacion.Update(Me.dataset, tabla)
            Case "Variables"
                da_variables.Update(Me.dataset, tabla)
            Case "IncidenciasPC"
                da_incidencias.Update(Me.dataset, tabla)
            Case "OtrosDatos"
                da_otros_datos.Update(Me.dataset, tabla)
            Case "Hitos"
                da_hitos.Update(Me.dataset, tabla)
            Case "CambiosDH"
                da_deshacer.Update(Me.dataset, tabla)
            Case "PlanTiempos"
                da_plan_tiempos.Update(Me.dataset, tabla)
            Case "Busqueda"
                da_busqueda.Update(Me.dataset, tabla)
            Case "Adjuntos"
                da_adjuntos.Update(Me.dataset, tabla)
            ' "PMT" saves the four budget tables in this order.
            Case "PMT"
                da_conceptos.Update(Me.dataset, "Conceptos")
                da_descomposiciones.Update(Me.dataset, "Descomposiciones")
                da_lineas_medicion.Update(Me.dataset, "LineasMedicion")
                da_lineas_certificacion.Update(Me.dataset, "LineasCertificacion")
        End Select
    End Sub

    Public Sub ClearDataSet(ByVal tabla As String)
        ' DataTable.Clear removes rows without marking them deleted, so emptying a table here
        ' never deletes anything in the database. Names not listed, such as OtrosDatos or Hitos,
        ' are left as they are.
        Select Case tabla
            Case "Conceptos"
                dataset.Tables("Conceptos").Clear()
            Case "Descomposiciones"
                dataset.Tables("Descomposiciones").Clear()
            Case "LineasMedicion"
                dataset.Tables("LineasMedicion").Clear()
            Case "LineasCertificacion"
                dataset.Tables("LineasCertificacion").Clear()
            Case "Variables"
                dataset.Tables("Variables").Clear()
            Case "IncidenciasPC"
                dataset.Tables("IncidenciasPC").Clear()
            Case "PlanTiempos"
                dataset.Tables("PlanTiempos").Clear()
            Case "Busqueda"
                dataset.Tables("Busqueda").Clear()
            Case "Adjuntos"
                dataset.Tables("Adjuntos").Clear()
            Case "CambiosDH"
                dataset.Tables("CambiosDH").Clear()
            Case "PMT"
                dataset.Tables("Conceptos").Clear()
                dataset.Tables("Descomposiciones").Clear()
                dataset.Tables("LineasMedicion").Clear()
                dataset.Tables("LineasCertificacion").Clear()
        End Select
    End Sub

    Public Sub Cerrar()
        ' After this, the adapters, the dataset and the connection can no longer be used.
        da_conceptos.Dispose()
        da_descomposiciones.Dispose()
        da_lineas_medicion.Dispose()
        da_lineas_certificacion.Dispose()
        dataset.Dispose()

        cnn.Close()
    End Sub

    Private Sub NuevoPresupuesto(ByVal ruta_archivo As String)
        ' ADOX creates the empty Jet database file at the given path.
        Dim cat As New ADOX.Catalog
        cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + ruta_archivo + ";")
        ' The catalog's connection is closed before a separate OleDb connection opens the same
        ' file for the table definitions.
        cat.ActiveConnection.Close()
        cnn = New OleDbConnection
        cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + ruta_archivo
        cnn.Open()

        Ejecutar("CREATE TABLE Conceptos ([idx] LONG PRIMARY KEY, [codigo] TEXT(30) UNIQUE, [ud] TEXT(30), [textocorto] TEXT(150), [textolargo] LONGTEXT, [precio] CURRENCY, [esCap] LOGICAL, [conSC] LOGICAL, [tipo] TEXT(15), [esNuevo] LOGICAL, [adjuntos] LONGTEXT, [prof] INTEGER, [fecha] DATETIME, [uso] INTEGER, [formato] LONGTEXT, [info] LONGTEXT, [asociado] LONG, [resumen] LONGTEXT, [observaciones] LONGTEXT, [referencia] TEXT(45), [acta_pc] INTEGER, [fecha_dp] DATETIME, [norma] TEXT(255), [tags] TEXT(255), [visitas] LONG)")
        Ejecutar("CREATE TABLE Descomposiciones ([idx] LONG PRIMARY KEY, [padre] LONG, [hijo] LONG, [posicion] INTEGER, [cant_tipo] CURRENCY, [cant_real] CURRENCY, [cant_cert] CURRENCY, [imp_tipo] CURRENCY, [imp_real] CURRENCY, [imp_cert] CURRENCY, [factor] CURRENCY, [modificado] INTEGER, [porcentaje] TEXT(50), [desv_tipo] TEXT(50), [adjuntos] LONGTEXT, [fecha] DATETIME, [condiciones] TEXT(255), [formula] TEXT(255), [notas] LONGTEXT, [cc1] TEXT(255), [cc2] TEXT(255), [cc3] TEXT(255), [cc4] TEXT(255), [cg1] INTEGER, [cg2] INTEGER, [cg3] INTEGER, [cg4] INTEGER, [texto1] TEXT(255), [texto2] TEXT(255))")
        ' The Preguntas and Calidades tables exist only when version_desarrolladores is set.
        If version_desarrolladores Then
            Ejecutar("CREATE TABLE Preguntas ([id] LONG, [codigo] TEXT(3), [texto] TEXT(150))")
            Ejecutar("CREATE TABLE Calidades ([opcion] LONG, [codigo] TEXT(6), [texto] TEXT(150))")
        End If
        Ejecutar("CREATE TABLE LineasMedicion ([idx] LONG PRIMARY KEY, [partida] LONG, [posicion] INTEGER, [descripcion] TEXT(150), [ud] CURRENCY, [longitud] CURRENCY, [anchura] CURRENCY, [altura] CURRENCY, [parcial] CURRENCY, [tipo] INTEGER, [modificado] INTEGER, [adjuntos] LONGTEXT)")
        Ejecutar("CREATE TABLE LineasCertificacion ([idx] LONG PRIMARY KEY, [partida] LONG, [posicion] INTEGER, [descripcion] TEXT(150), [ud] CURRENCY, [longitud] CURRENCY, [anchura] CURRENCY, [altura] CURRENCY, [parcial] CURRENCY, [tipo] INTEGER, [modificado] INTEGER, [adjuntos] LONGTEXT)")
        Ejecutar("CREATE TABLE OtrosDatos ([campo] TEXT(50) PRIMARY KEY, [valor] LONGTEXT)")
        ' [num] is text, which is why the milestone code converts it with CLng and scans for the
        ' largest value rather than trusting the sort.
        Ejecutar("CREATE TABLE Hitos ([num] TEXT(5) PRIMARY KEY, [descripcion] TEXT(100), [fecha] TEXT(100), [posicion] INTEGER, [capitulo] LONG )")
        Ejecutar("CREATE TABLE CambiosDH ([idx] LONG PRIMARY KEY,[id] INTEGER, [tabla] TEXT(50), [operacion] INTEGER, [campos] LONGTEXT, [subId] INTEGER)")
        Ejecutar("CREATE TABLE HistoricoDeshacer ([idx] LONG PRIMARY KEY,[id] INTEGER, [tabla] TEXT(50), [operacion] INTEGER, [campos] LONGTEXT, [subId] INTEGER)")
        Ejecutar("CREATE TABLE Variables ([idx] LONG PRIMARY KEY,[id_concepto] LONG, [nombre] TEXT(10), [titulo] TEXT(50), [valores] LONGTEXT, [dimension] TEXT(50))")
        ' id_concepto is the key, so PlanTiempos holds at most one row per concept.
        Ejecutar("CREATE TABLE PlanTiempos ([id_concepto] LONG PRIMARY KEY, [fecha_inicio] TEXT(10), [duracion_inicio] TEXT(255), [fecha_reanudacion] TEXT(10), [duracion_reanudacion] TEXT(255), [duracionP_real] TEXT(255), [duracionP_tipo] TEXT(255))")
        Ejecutar("CREATE TABLE IncidenciasPC ([idx] LONG PRIMARY KEY, [id_concepto] LONG, [id_partida] LONG, [posicion] INTEGER, [texto] TEXT(150),[cantidad] TEXT(255), [precio] TEXT(255), [importe] TEXT(255))")
        Ejecutar("CREATE TABLE Entidades ([idx] LONG PRIMARY KEY, [codigo] TEXT(20), [resumen] TEXT(255), [nombre] TEXT(255), [tipo] TEXT(1), [subnombre] TEXT(255), [direccion] TEXT(255), [cp] TEXT(5), [localidad] TEXT(255), [provincia] TEXT(50), [pais] TEXT(30), [telefono] TEXT(20), [fax] TEXT(20), [persona_contacto] TEXT(255), [cif] TEXT(10), [web] TEXT(255), [email] TEXT(255))")
        Ejecutar("CREATE TABLE Adjuntos ([idx] LONG PRIMARY KEY, [id_concepto] LONG, [id_referencia] LONG, [nombre_archivo] TEXT(255), [titulo] TEXT(255), [posicion] INTEGER, [url] TEXT(255), [fecha] DATETIME, [md5] TEXT(32))")
        ' These indexes on Adjuntos support lookups by concept and by md5.
        Ejecutar("CREATE INDEX 'idxconcepto' ON Adjuntos(id_concepto)")
        Ejecutar("CREATE INDEX 'idxmd5' ON Adjuntos(md5)")
        Ejecutar("CREATE TABLE IrA ([id] LONG, [campos] LONGTEXT)")
        ' Deshacer alone gets a COUNTER key. The other tables declare idx as plain LONG, so their
        ' code must supply the key value.
        Ejecutar("CREATE TABLE Deshacer ([idx] COUNTER PRIMARY KEY,[id] INTEGER, [tabla] TEXT(50), [operacion] INTEGER, [campos] LONGTEXT, [subId] INTEGER)")
        Ejecutar("CREATE TABLE Historico ([idx] LONG, [tabla] TEXT(50), [operacion] INTEGER, [campos] LONGTEXT, [subId] INTEGER)")
        ' The visits the published catalogue counts (clsPMTv8.Visitas, web generation of AAA).
        Ejecutar("CREATE TABLE Visitas ([codigo] TEXT(30), [visitas] LONG)")

        ' The connection is left closed, so it has to be reopened before any FillDataSet call.
        cnn.Close()
    End Sub

    Public Sub SetOtrosDatos(ByVal campo As String, ByVal valor As String)
        ' campo is the primary key of OtrosDatos, so at most one row matches. If none matches, a
        ' new row is created.
        Dim Filas() As DataRow = dataset.Tables("OtrosDatos").Select("[campo]='" + campo + "'")
        If Filas.Length = 0 Then
            Filas = New DataRow(0) {}
            Filas(0) = dataset.Tables("OtrosDatos").NewRow()
            Filas(0)("campo") = campo
            Filas(0)("valor") = valor
            dataset.Tables("OtrosDatos").Rows.Add(Filas(0))
        Else
            Filas(0)("valor") = valor
        End If
        ' Every call writes to the database at once.
        UpdateDataSet("OtrosDatos")
    End Sub

    Public Sub UpdateOtrosDatos(ByVal campo As String, ByVal valor As String)
        ' Same insert-or-update as SetOtrosDatos, but it also records a change through
        ' NuevoCambio.
        Dim Filas() As DataRow = dataset.Tables("OtrosDatos").Select("[campo]='" + campo + "'")
        If Filas.Length = 0 Then
            Filas = New DataRow(0) {}
            Filas(0) = dataset.Tables("OtrosDatos").NewRow()
            Filas(0)("campo") = campo
            Filas(0)("valor") = valor
            dataset.Tables("OtrosDatos").Rows.Add(Filas(0))
            ' A new key always counts as a change.
            NuevoCambio("")
        Else
            ' A change is recorded only when the value differs. Setting "SI" over a stored "SI"
            ' still saves but calls no NuevoCambio.
            If Filas(0)("valor").ToString <> valor Then
                NuevoCambio("")
            End If
            Filas(0)("valor") = valor
        End If
        UpdateDataSet("OtrosDatos")
    End Sub
End Class
