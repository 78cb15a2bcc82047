' Builds the report for one "precio contradictorio" (contradictory price) and offers an Excel
' export of it. CargarListado_PrecioContradictorio reads the header, option, signature and note
' values. It then calls CrearInformeBase_PrecioContradictorio to open informe_cnn on a fresh Jet
' file and create its tables, and writes the header rows. It calls
' AgregarPartidaListado_PrecioContradictorio to write the partida selected in the grid, loads
' every table into informe_ds and opens the preview. The methods share module-level state (the
' cabecera and con_ fields, indices_por_codigo, informe_cnn, informe_ds, ruta_logo), so the
' table-creating call must run before any insert.
Partial Module modReports

    '----------------------------------------------------------------------------------------------------------------------------------------

    '----------------------------------------------------------------------------------------------------------------------------------------

    Public Sub CargarListado_PrecioContradictorio()
        ' Any exception in the whole sequence lands in the Catch, which restores the progress bar
        ' and cursor, shows a generic message and logs the text; a half-filled report database is
        ' then left without a preview.
        Try
            '*** Cargamos firmas
            Dim cmmInfo As OleDb.OleDbCommand
            Dim sql As String
            Dim conc As clsConcepto
            Dim id_concepto As Long
            Dim id_partida As Long
            Dim partida As clsPartida
            Dim texto As String

            ' The progress bar and wait cursor are undone both at the end of the Try and in the
            ' Catch, so the window is not left busy on either path.
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' Each header text goes through TLeft with 100, the same width as the TEXT(100)
            ' columns of otrosDatos that receive it.
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            ' When no "NombreCabecera" entry is stored, the budget's titulo is used as the third
            ' header.
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha", "")
            numero_pagina = pmt.GetOtrosDatos("pagina", "1")

            ' The literal "#Null#" marker stored as a header is shown as an empty budget name.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If
            ' Each flag is True only when the stored text is exactly "SI"; a missing entry
            ' defaults to "NO", and "si" in lower case also gives False.
            con_orden = pmt.GetOtrosDatos("con_orden", "NO") = "SI"
            con_codigo = pmt.GetOtrosDatos("con_codigo", "NO") = "SI"
            con_textocorto = pmt.GetOtrosDatos("con_textocorto", "NO") = "SI"
            con_textolargo = pmt.GetOtrosDatos("con_textolargo", "NO") = "SI"
            con_lineasD = pmt.GetOtrosDatos("con_lineasD", "NO") = "SI"
            con_lineasM = pmt.GetOtrosDatos("con_lineasM", "NO") = "SI"
            con_incidencias = pmt.GetOtrosDatos("con_incidencias", "NO") = "SI"
            con_precios = pmt.GetOtrosDatos("con_precios", "NO") = "SI"
            con_logo = pmt.GetOtrosDatos("con_logo", "NO") = "SI"
            con_titulo = True
            ' indices_por_codigo decides how AgregarPartidaListado_PrecioContradictorio builds the
            ' idCap chapter code.
            indices_por_codigo = pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI"

            pieIzqTop = Trim(pmt.GetOtrosDatos("firmaITop", ""))
            pieIzqBot = Trim(pmt.GetOtrosDatos("firmaIBottom", ""))
            pieCenTop = Trim(pmt.GetOtrosDatos("firmaCTop", ""))
            pieCenBot = Trim(pmt.GetOtrosDatos("firmaCBottom", ""))
            pieDerTop = Trim(pmt.GetOtrosDatos("firmaDTop", ""))
            pieDerBot = Trim(pmt.GetOtrosDatos("firmaDBottom", ""))

            ' Single quotes in the registry note are replaced with periods; an empty note switches
            ' con_memoria off, and the same holds for the lower note and con_nota_inferior.
            nota_superior = GetSetting("NORNEDOR", "Variables", "memoriaExplicativa", "").Replace("'", ".")
            con_memoria = nota_superior <> ""

            nota_inferior = GetSetting("NORNEDOR", "Variables", "notaInferior", "").Replace("'", ".")
            con_nota_inferior = nota_inferior <> ""

            ' Must come before the first INSERT, because it opens informe_cnn and creates every
            ' table written below.
            CrearInformeBase_PrecioContradictorio()

            ' Firmas receives exactly one row: the three top texts become titles and the three
            ' bottom texts become names, left, centre and right.
            sql = "INSERT INTO Firmas(tituloI, tituloC, tituloD, nombreI, nombreC, nombreD)" &
                  " VALUES(?, ?, ?, ?, ?, ?)"
            ' OleDb binds "?" markers by position, not by name, so the AddWithValue calls must
            ' stay in the same order as the columns.
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            cmmInfo.Parameters.AddWithValue("@tituloI", pieIzqTop)
            cmmInfo.Parameters.AddWithValue("@tituloC", pieCenTop)
            cmmInfo.Parameters.AddWithValue("@tituloD", pieDerTop)
            cmmInfo.Parameters.AddWithValue("@nombreI", pieIzqBot)
            cmmInfo.Parameters.AddWithValue("@nombreC", pieCenBot)
            cmmInfo.Parameters.AddWithValue("@nombreD", pieDerBot)
            cmmInfo.ExecuteNonQuery()

            ' The partida comes from the "idx" column of the current row of frmGrid1's grid.
            id_partida = frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "idx")
            partida = pmt.Partida(id_partida)
            id_concepto = partida.GetDataLong("padre")
            conc = pmt.Concepto(id_concepto)

            ' Example: numeroActa "3" and codigo_pc "PC-01" give "ACTA DE PRECIO CONTRADICTORIO Nº
            ' 3  (PC-01)".
            titulo = "ACTA DE PRECIO CONTRADICTORIO Nº " & GetSetting("NORNEDOR", "Variables", "numeroActa", "") & "  (" & GetSetting("NORNEDOR", "Variables", "codigo_pc", "") & ")"

            ' The logo path is tried in order: the global registry logo when imgLogoAll is "SI",
            ' otherwise the budget's own. Next comes the attachments subfolder "0" plus the stored
            ' file name. If none exists, the fixed temp logo file is deleted, so a logo from an
            ' earlier report is not left there.
            If con_logo Then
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

            texto = GetSetting("NORNEDOR", "Variables", "precio_en_letra", "").ToUpper
            ' numListado is fixed at 14 and the page number is concatenated into the SQL text;
            ' every other value is a positional parameter.
            sql = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, notaSup, notaInf, precio_en_letra)" &
                " VALUES(14, ?, ?, ?, ?, " & CStr(numero_pagina) & ", ?, ?, ?, ?)"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            ' If(x, "") replaces a Nothing header value with an empty string before binding.
            cmmInfo.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
            cmmInfo.Parameters.AddWithValue("@cab1", If(cabecera1, ""))
            cmmInfo.Parameters.AddWithValue("@cab2", If(cabecera2, ""))
            cmmInfo.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmmInfo.Parameters.AddWithValue("@titulo", titulo)
            cmmInfo.Parameters.AddWithValue("@notaSup", nota_superior)
            cmmInfo.Parameters.AddWithValue("@notaInf", nota_inferior)
            cmmInfo.Parameters.AddWithValue("@precio_en_letra", texto)
            cmmInfo.ExecuteNonQuery()

            AgregarPartidaListado_PrecioContradictorio(partida, nota_superior)

            frmMain.txtInfo.Text = ""

            ' The Boolean flags are concatenated and render as True/False, which Jet reads as
            ' boolean literals. Preferencias and PreferenciasSP get the same values except
            ' con_numero_pagina, which is True here and False in the second table.
            sql = "INSERT INTO Preferencias(con_orden, con_codigo, con_textocorto, con_textolargo, con_lineasD, con_lineasM, con_incidencias, con_precios, con_titulo, con_logo, con_numero_pagina, con_memoria, con_nota_inferior)" &
                " VALUES(" & con_orden & ", " & con_codigo & ", " & con_textocorto & ", " & con_textolargo & ", " & con_lineasD & ", " & con_lineasM & ", " & con_incidencias & ", " & con_precios & ", " & con_titulo & ", " & con_logo & ", True, " & con_memoria & ", " & con_nota_inferior & ")"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            cmmInfo.ExecuteNonQuery()

            sql = "INSERT INTO PreferenciasSP(con_orden, con_codigo, con_textocorto, con_textolargo, con_lineasD, con_lineasM, con_incidencias, con_precios, con_titulo, con_logo, con_numero_pagina, con_memoria, con_nota_inferior)" &
                " VALUES(" & con_orden & ", " & con_codigo & ", " & con_textocorto & ", " & con_textolargo & ", " & con_lineasD & ", " & con_lineasM & ", " & con_incidencias & ", " & con_precios & ", " & con_titulo & ", " & con_logo & ", False, " & con_memoria & ", " & con_nota_inferior & ")"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            cmmInfo.ExecuteNonQuery()

            ' A new DataSet is created on every run, so the Clear call acts on an already empty
            ' set.
            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            ' Each report table is loaded into a DataTable of the same name in informe_ds, after
            ' all inserts above have finished.
            sql = "SELECT * FROM PartidasCapitulos"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            Dim adpInfo As New OleDb.OleDbDataAdapter(cmmInfo)
            adpInfo.Fill(informe_ds, "PartidasCapitulos")

            sql = "SELECT * FROM Firmas"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            adpInfo = New OleDb.OleDbDataAdapter(cmmInfo)
            adpInfo.Fill(informe_ds, "Firmas")

            sql = "SELECT * FROM LineasDescomposicion"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            adpInfo = New OleDb.OleDbDataAdapter(cmmInfo)
            adpInfo.Fill(informe_ds, "LineasDescomposicion")

            sql = "SELECT * FROM LineasMedicion"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            adpInfo = New OleDb.OleDbDataAdapter(cmmInfo)
            adpInfo.Fill(informe_ds, "LineasMedicion")

            sql = "SELECT * FROM Incidencias"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            adpInfo = New OleDb.OleDbDataAdapter(cmmInfo)
            adpInfo.Fill(informe_ds, "Incidencias")

            sql = "SELECT * FROM otrosDatos"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            adpInfo = New OleDb.OleDbDataAdapter(cmmInfo)
            adpInfo.Fill(informe_ds, "otrosDatos")

            sql = "SELECT * FROM Preferencias"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            adpInfo = New OleDb.OleDbDataAdapter(cmmInfo)
            adpInfo.Fill(informe_ds, "Preferencias")

            sql = "SELECT * FROM PreferenciasSP"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            adpInfo = New OleDb.OleDbDataAdapter(cmmInfo)
            adpInfo.Fill(informe_ds, "PreferenciasSP")

            frmMain.DesactivarBarraProgreso()
            ' The preview is opened only after informe_ds holds all eight tables.
            CargarVistaPrevia("AP")
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_PrecioContradictorio: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after CrearInformeBase() and opens a new Jet 4.0 connection on ruta_informe_base,
    ''' leaving it open in informe_cnn for the caller's inserts. If any table already exists in that
    ''' file, CREATE TABLE raises an error that reaches the caller's Catch.
    ''' </summary>
    Private Sub CrearInformeBase_PrecioContradictorio()
        CrearInformeBase()

        informe_cnn = New OleDb.OleDbConnection
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        Dim sql As String
        Dim cmmInfo As OleDb.OleDbCommand

        ' id is declared UNIQUE; the report writes a single row with id 1 into this table.
        sql = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), [partida] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [textolargo] LONGTEXT, [precio] DOUBLE, [cantidad] DOUBLE,  [importe] DOUBLE, [id] LONG UNIQUE)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE TABLE Firmas([tituloI] TEXT(100), [tituloC] TEXT(100), [tituloD] TEXT(100), [nombreI] TEXT(100), [nombreC] TEXT(100), [nombreD] TEXT(100))"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        ' Preferencias and PreferenciasSP share an identical schema of thirteen LOGICAL columns.
        sql = "CREATE TABLE Preferencias([con_orden] LOGICAL, [con_codigo] LOGICAL, [con_textocorto] LOGICAL, [con_textolargo] LOGICAL, [con_lineasD] LOGICAL, [con_lineasM] LOGICAL, [con_incidencias] LOGICAL, [con_precios] LOGICAL, [con_titulo] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_memoria] LOGICAL, [con_nota_inferior] LOGICAL)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE TABLE PreferenciasSP([con_orden] LOGICAL, [con_codigo] LOGICAL, [con_textocorto] LOGICAL, [con_textolargo] LOGICAL, [con_lineasD] LOGICAL, [con_lineasM] LOGICAL, [con_incidencias] LOGICAL, [con_precios] LOGICAL, [con_titulo] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_memoria] LOGICAL, [con_nota_inferior] LOGICAL)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100), [notaSup] LONGTEXT, [notaInf] LONGTEXT, [precio_en_letra] TEXT(255))"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        ' LineasDescomposicion and Incidencias have the same layout, with padre holding the
        ' concept id that the lines belong to.
        sql = "CREATE TABLE LineasDescomposicion([padre] LONG, [codigo] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [cantidad] DOUBLE, [precio] DOUBLE, [importe] DOUBLE, [id] LONG)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE INDEX indice1 ON LineasDescomposicion(padre)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE INDEX indice2 ON LineasDescomposicion(id)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        ' Unlike the other tables, ud here is a DOUBLE column, not a three-character text.
        sql = "CREATE TABLE LineasMedicion([padre] LONG, [descripcion] TEXT(100), [ud] DOUBLE, [longitud] DOUBLE, [anchura] DOUBLE, [altura] DOUBLE, [parcial] DOUBLE, [id] LONG)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE INDEX indice1 ON LineasMedicion(padre)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE INDEX indice2 ON LineasMedicion(id)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE TABLE Incidencias([padre] LONG, [codigo] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [cantidad] DOUBLE, [precio] DOUBLE, [importe] DOUBLE, [id] LONG)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE INDEX indice1 ON Incidencias(padre)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()

        sql = "CREATE INDEX indice2 ON Incidencias(id)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes the partida's child concept as one PartidasCapitulos row. It passes that concept's
    ''' decomposition lines and the partida's measurement lines to AgregarLineaDescomposicion and
    ''' AgregarLineaMedicion. It then copies every IncidenciasPC row of the concept into
    ''' Incidencias, all keyed by id_hijo.
    ''' </summary>
    Private Sub AgregarPartidaListado_PrecioContradictorio(ByRef partida As clsPartida, ByVal memoriaE As String)
        Dim id_padre As Long = partida.GetDataLong("padre")

        Dim padre As clsConcepto = pmt.Concepto(id_padre)
        Dim codigoP As String = padre.GetDataCodigo

        Dim hijo As clsConcepto, id_hijo As Long, codigoH As String
        Dim unidades As Decimal
        Dim descomposicion As clsDescomposicion, lineas As clsLineasMedicion

        Dim id_linea_descomp As Long

        Dim cantidad As Decimal, importe As Decimal

        Dim subpartida As clsPartida
        Dim texto As String
        Dim cmmInfo As OleDb.OleDbCommand
        Dim apInfo As OleDb.OleDbDataAdapter
        Dim data_view As DataView
        Dim id_partida As Long
        Dim sql As String
        Dim ds As DataSet
        Dim i As Integer
        Dim j As Long
        Dim linea_fila As Integer

        ' With indices_por_codigo, codigoP "01" and position 5 give "01." & Format3N("5").
        ' Otherwise ruta_pos1 "/1/2/" loses its first character and becomes "1.2.", then
        ' Format3N(pos) is appended.
        Dim pos As Integer = partida.GetDataPosicion
        Dim codigoP3 As String
        If indices_por_codigo Then
            codigoP3 = codigoP & "." & Format3N(pos.ToString)
        Else
            codigoP3 = ruta_pos1.Substring(1).Replace("/", ".") & Format3N(pos.ToString)
        End If

        id_hijo = partida.GetDataLong("hijo")
        hijo = pmt.Concepto(id_hijo)
        codigoH = hijo.GetDataCodigo
        Dim uds As String = hijo.GetDataUnidades
        Dim textoCortoN As String = hijo.GetDataTextoCorto
        ' The short text is cut to 100 characters to fit the TEXT(100) textocorto column.
        If textoCortoN.Length > 100 Then textoCortoN = textoCortoN.Substring(0, 100)
        Dim textoLargoN As String = hijo.GetDataTextoLargo

        ' Both values are replaced just below: a row of IncidenciasPC matching this concept and
        ' partida supplies cantidad and importe, and without a match both become zero.
        cantidad = partida.GetDataDecimal("cant_real")
        Dim precio As Decimal = partida.GetDataDecimal("imp_real")
        id_partida = partida.GetDataLong("idx")
        sql = "SELECT * FROM IncidenciasPC WHERE [id_concepto]=" & id_hijo & " AND [id_partida]=" & id_partida
        ' The shared IncidenciasPC table in pmt.dataset is cleared and refilled with this query
        ' before the view is built; only its first row is read.
        pmt.ClearDataSet("IncidenciasPC")
        pmt.FillDataSet("IncidenciasPC", sql)
        data_view = New DataView(pmt.dataset.Tables("IncidenciasPC"))

        If data_view.Count > 0 Then
            cantidad = TDec(data_view(0)("cantidad").ToString)
            precio = TDec(data_view(0)("importe").ToString)
        Else
            cantidad = 0
            precio = 0
        End If

        ' unidades holds the concept's price and goes into the precio column, while the importe
        ' column receives the variable precio read from IncidenciasPC. Example: price 12.5,
        ' matched cantidad 4 and importe 60 store 12.5, 4 and 60, with no product computed here.
        unidades = hijo.GetDataPrecio

        ' The numbers are built with CStr, which formats with the current culture, so the quoted
        ' literals carry the machine's decimal separator.
        sql = "INSERT INTO PartidasCapitulos(idCap, partida,  ud, textocorto, textolargo, precio, cantidad, importe, id)" &
             " VALUES(?, ?, ?, ?, ?, '" & CStr(unidades) & "', '" & CStr(cantidad) & "', '" & CStr(precio) & "', 1)"
        cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
        cmmInfo.Parameters.AddWithValue("@idCap", codigoP3)
        cmmInfo.Parameters.AddWithValue("@partida", If(codigoH, ""))
        cmmInfo.Parameters.AddWithValue("@ud", If(uds, ""))
        cmmInfo.Parameters.AddWithValue("@textocorto", textoCortoN)
        cmmInfo.Parameters.AddWithValue("@textolargo", If(textoLargoN, ""))
        cmmInfo.ExecuteNonQuery()

        ' The decomposition is that of the child concept, not the partida, and each line is
        ' written under id_hijo.
        descomposicion = hijo.Descomposicion
        For i = 0 To descomposicion.numeroHijos - 1
            id_linea_descomp = descomposicion.data_view(i)("idx")
            AgregarLineaDescomposicion(id_hijo, id_linea_descomp)
        Next i

        ' Measurement lines come from the partida itself but are also written under id_hijo, the
        ' same padre key as the decomposition lines.
        lineas = partida.LineasMedicion
        For i = 0 To lineas.numeroLineas - 1
            id_linea_descomp = lineas.data_view(i)("idx")
            AgregarLineaMedicion(id_hijo, id_linea_descomp)
        Next i

        ' This second query reads every incidence of the concept through pmt.cnn, for all partidas
        ' and ordered by posicion, into a local DataSet.
        sql = "SELECT * FROM IncidenciasPC WHERE [id_concepto]=" & id_hijo & " ORDER BY [posicion]"
        cmmInfo = New OleDb.OleDbCommand(sql, pmt.cnn)
        apInfo = New OleDb.OleDbDataAdapter(cmmInfo)
        ds = New DataSet
        apInfo.Fill(ds, "Incidencias")

        data_view = New DataView(ds.Tables("Incidencias"))
        For linea_fila = 0 To data_view.Count - 1
            id_partida = data_view.Item(linea_fila)("id_partida")
            ' An id_partida of 0 marks an incidence with no linked partida, so code and unit stay
            ' blank. Otherwise they come from that partida's child concept, which overwrites hijo
            ' while id_hijo keeps the original key.
            If id_partida = 0 Then
                codigoH = ""
                uds = ""
            Else
                subpartida = pmt.Partida(id_partida)
                j = subpartida.GetDataLong("hijo")
                hijo = pmt.Concepto(j)
                codigoH = hijo.GetDataCodigo
                uds = hijo.GetDataUnidades
            End If

            texto = data_view.Item(linea_fila)("texto").ToString
            texto = TLeft(texto, 100)
            cantidad = TDec(data_view.Item(linea_fila)("cantidad").ToString)
            unidades = TDec(data_view.Item(linea_fila)("precio").ToString)
            importe = TDec(data_view.Item(linea_fila)("importe").ToString)

            ' id stores linea_fila, the zero-based position after ordering by posicion; the
            ' numbers are concatenated as quoted text like the insert above.
            sql = "INSERT INTO Incidencias(padre, codigo,  ud, textocorto, cantidad, precio, importe, id)" &
                " VALUES(" & id_hijo & ", ?, ?, ?, '" & cantidad & "', '" & unidades & "', '" & importe & "', " & CStr(linea_fila) & ")"
            cmmInfo = New OleDb.OleDbCommand(sql, informe_cnn)
            cmmInfo.Parameters.AddWithValue("@codigo", If(codigoH, ""))
            cmmInfo.Parameters.AddWithValue("@ud", If(uds, ""))
            cmmInfo.Parameters.AddWithValue("@textocorto", texto)
            cmmInfo.ExecuteNonQuery()
        Next linea_fila
    End Sub

    ''' <summary>
    ''' Asks for an .xls destination and remembers its folder. Before overwriting an existing file
    ''' it asks for confirmation and deletes it. Before ComprobarRequisitosExcel and
    ''' AbrirPlantillaEXCEL run, it stores the report database path, the Excel path and
    ''' codigo_listado under the CfgXLS registry key. Exceptions are only logged, with no message to
    ''' the user.
    ''' </summary>
    Public Sub ExportarExcelPT()
        Try
            Dim dlgSave As SaveFileDialog = frmMain.sfdGuardar
            Dim nombreArch As String, directorio As String

            With dlgSave
                .Title = "Eliga el archivo destino de la exportación"
                .Filter = "Archivo Excel(*.xls)|*.xls"
                ' The dialog starts in the last used folder only when confUltimoDir is "SI";
                ' otherwise it starts in the application's Presupuestos folder.
                If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir") = "SI" Then
                    .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir")
                Else
                    .InitialDirectory = My.Application.Info.DirectoryPath & "\Presupuestos\"
                End If
                ' nombreArch holds only the extension. Example: "Obra" becomes "Obra.xls", while
                ' "obra.XLS" is kept as typed because the check lower-cases the name first.
                nombreArch = ".xls"

                .FileName = pmt.titulo
                If .ShowDialog = DialogResult.Cancel Then Exit Sub
                If .FileName = "" Then Exit Sub
                If Not .FileName.ToLower.EndsWith(nombreArch) Then .FileName = .FileName & nombreArch

                ' The chosen folder is saved as ultimoDir on every export, whatever confUltimoDir
                ' says.
                directorio = New IO.FileInfo(.FileName).DirectoryName
                SaveSetting("NORNEDOR", "CfgUser", "ultimoDir", directorio)

                ruta_excel = .FileName
            End With

            'Verificamos que el archivo exista
            If ExisteArchivo(ruta_excel) Then
                If MessageBox.Show("PRECAUCIÓN:" & vbCrLf & "   El archivo elegido ya existe. ¿Desea sobreescribirlo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                Else
                    ' After deletion the file is checked again; if it still exists, for example
                    ' because it is open elsewhere, the export stops with an error message.
                    EliminarArchivo(ruta_excel)
                    If ExisteArchivo(ruta_excel) Then
                        MessageBox.Show("ERROR: No se pudo crear el nuevo listado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                End If
            End If

            SaveSetting("NORNEDOR", "CfgXLS", "ruta_tmp", ruta_informe_base)
            SaveSetting("NORNEDOR", "CfgXLS", "ruta_excel", ruta_excel)
            SaveSetting("NORNEDOR", "CfgXLS", "codigo_listado", codigo_listado)

            ComprobarRequisitosExcel()

            AbrirPlantillaEXCEL()

        Catch ex As Exception
            AddLog("modReports.ExportarExcelPT: " & ex.Message)
        End Try
    End Sub

End Module
