' Builds the one-partida detail report for the row selected in frmGrid1's grid. It reads the
' report options through pmt.GetOtrosDatos and calls CrearInformeBase_DetallesPartida, which opens
' informe_cnn on a new Jet database and creates every table. It then inserts one row each into
' Firmas, otrosDatos, Preferencias and PreferenciasSP, and calls
' AgregarPartidaListado_DetallesPartida. That routine writes the partida row and its breakdown,
' measurement and certification lines. Each table is then loaded into informe_ds under its own
' name, and the preview is opened with CargarVistaPrevia("IP").
Imports C1.Win.C1FlexGrid
Imports System.Data.OleDb

Partial Module modReports

#Region "DETALLESPARTIDA"

    ''' <summary>
    ''' Entry point for the listing; any exception resets the progress bar and cursor, shows a
    ''' generic message and is logged with this method's name as prefix.
    ''' </summary>
    Public Sub CargarListado_DetallesPartida()
        Try
            frmMain.ActivarBarraProgreso()
            ' The progress bar and wait cursor are undone both at the end of the Try and in the
            ' Catch, so a failure never leaves them active.
            frmMain.Cursor = Cursors.WaitCursor

            'Cargar las variables de preferencias
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            ' The 100 passed to TLeft matches the TEXT(100) width of the cab1, cab2 and
            ' nombrePresupuesto columns in otrosDatos.
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            ' When no NombreCabecera value is stored, pmt.titulo is used as the default.
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha", "")
            ' CInt raises an exception on a stored value that isn't numeric; that exception lands
            ' in the Catch below.
            numero_pagina = CInt(pmt.GetOtrosDatos("pagina", "1"))

            ' The literal "#Null#" is treated as no name, so nombrePresupuesto is written as an
            ' empty string.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If

            ' Each flag is True only when the stored text is exactly "SI"; a missing key falls
            ' back to "NO" and gives False. Two flags read keys that differ from their variable
            ' names: con_titulo reads con_titulo_capitulo and indices_por_codigo reads
            ' con_indicesCap.
            con_titulo = (pmt.GetOtrosDatos("con_titulo_capitulo", "NO") = "SI")
            con_orden = (pmt.GetOtrosDatos("con_orden", "NO") = "SI")
            con_codigo = (pmt.GetOtrosDatos("con_codigo", "NO") = "SI")
            con_textocorto = (pmt.GetOtrosDatos("con_textocorto", "NO") = "SI")
            con_textolargo = (pmt.GetOtrosDatos("con_textolargo", "NO") = "SI")
            con_lineasD = (pmt.GetOtrosDatos("con_lineasD", "NO") = "SI")
            con_lineasM = (pmt.GetOtrosDatos("con_lineasM", "NO") = "SI")
            con_lineasC = (pmt.GetOtrosDatos("con_lineasC", "NO") = "SI")
            con_precios = (pmt.GetOtrosDatos("con_precios", "NO") = "SI")
            con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")
            con_imagen = (pmt.GetOtrosDatos("con_imagen", "NO") = "SI")
            indices_por_codigo = (pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI")


            ' The top values become the titulo columns of Firmas and the bottom values become the
            ' nombre columns; I, C and D stand for left, centre and right.
            pieIzqTop = Trim(pmt.GetOtrosDatos("firmaITop", ""))
            pieIzqBot = Trim(pmt.GetOtrosDatos("firmaIBottom", ""))
            pieCenTop = Trim(pmt.GetOtrosDatos("firmaCTop", ""))
            pieCenBot = Trim(pmt.GetOtrosDatos("firmaCBottom", ""))
            pieDerTop = Trim(pmt.GetOtrosDatos("firmaDTop", ""))
            pieDerBot = Trim(pmt.GetOtrosDatos("firmaDBottom", ""))

            'Crear el Informe en blanco
            CrearInformeBase_DetallesPartida()

            Dim sql As String

            ' OleDb parameters are positional, so the AddWithValue calls must follow the column
            ' order: titles I, C, D, then names I, C, D. If(x, "") sends an empty string instead
            ' of Nothing.
            sql = "INSERT INTO Firmas(tituloI, tituloC, tituloD, nombreI, nombreC, nombreD) VALUES(?, ?, ?, ?, ?, ?)"
            Dim insert_command As New OleDbCommand(sql, informe_cnn)
            insert_command.Parameters.AddWithValue("?", If(pieIzqTop, ""))
            insert_command.Parameters.AddWithValue("?", If(pieCenTop, ""))
            insert_command.Parameters.AddWithValue("?", If(pieDerTop, ""))
            insert_command.Parameters.AddWithValue("?", If(pieIzqBot, ""))
            insert_command.Parameters.AddWithValue("?", If(pieCenBot, ""))
            insert_command.Parameters.AddWithValue("?", If(pieDerBot, ""))
            insert_command.ExecuteNonQuery()

            Dim idx_cap_seleccionada, cap_seleccionada As Long
            Dim c_seleccionada As clsPartida

            'Capítulo seleccionado
            idx_cap_seleccionada = frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "idx")
            c_seleccionada = pmt.Partida(idx_cap_seleccionada)
            cap_seleccionada = c_seleccionada.GetDataLong("padre")

            Dim c As clsConcepto
            c = pmt.Concepto(cap_seleccionada)
            ' With code "C01" and short text "Cimentación" the title is "C01  Cimentación", with
            ' two spaces between the parts.
            titulo = c.GetDataCodigo & "  " & c.GetDataTextoCorto

            ' The logo path comes from the global setting when imgLogoAll is "SI", otherwise from
            ' the per-budget data. It is then copied to the fixed temp logo.jpg path.
            If con_logo = True Then
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If

                ' The fallback is the attachments folder: rutaAdjuntos & "\0\" & the stored
                ' nombreImagenLogo.
                If Not ExisteArchivo(ruta_logo) Then ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")

                ' If neither path exists, the temp logo.jpg is deleted so that a copy left by an
                ' earlier run is not reused.
                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = ""
                    EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
                Else
                    CopiarArchivo(ruta_logo, "C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
                End If
            Else
                ruta_logo = ""
                ' Logo disabled: the temp copy is removed for the same reason.
                EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
            End If

            Dim ruta_imagen As String
            If con_imagen = True Then
                ' The image path is read only from the global setting; the per-budget data is not
                ' consulted.
                ruta_imagen = GetSetting("NORNEDOR", "Variables", "imgRuta", "")
            Else
                ruta_imagen = ""
            End If

            ' numListado is fixed at 12 and numero_pagina is concatenated as an integer literal.
            ' The six ? markers take nombrePresupuesto, cab1, cab2, fecha, titulo and ruta_imagen
            ' in that order.
            sql = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, ruta_imagen) VALUES(12, ?, ?, ?, ?, " & numero_pagina & ", ?, ?)"
            insert_command = New OleDbCommand(sql, informe_cnn)
            insert_command.Parameters.AddWithValue("?", If(nombre_presupuesto, ""))
            insert_command.Parameters.AddWithValue("?", If(cabecera1, ""))
            insert_command.Parameters.AddWithValue("?", If(cabecera2, ""))
            insert_command.Parameters.AddWithValue("?", If(fecha, ""))
            insert_command.Parameters.AddWithValue("?", If(titulo, ""))
            insert_command.Parameters.AddWithValue("?", If(ruta_imagen, ""))
            insert_command.ExecuteNonQuery()

            ' Writes the partida and all its child lines through the same open informe_cnn.
            AgregarPartidaListado_DetallesPartida(c_seleccionada)
            frmMain.txtInfo.Text = ""

            ' Booleans concatenate as True or False, which Jet SQL reads as boolean literals. The
            ' Preferencias row and the PreferenciasSP row are identical except for
            ' con_numero_pagina, which is True here and False in the next insert.
            sql = "INSERT INTO Preferencias(con_orden, con_codigo, con_textocorto, con_textolargo, con_lineasD, con_lineasM, con_lineasC, con_precios, con_titulo, con_logo, con_numero_pagina, con_imagen) VALUES(" & con_orden & ", " & con_codigo & ", " & con_textocorto & ", " & con_textolargo & ", " & con_lineasD & ", " & con_lineasM & ", " & con_lineasC & ", " & con_precios & ", " & con_titulo & ", " & con_logo & ", True, " & con_imagen & ")"
            insert_command = New OleDbCommand(sql, informe_cnn)
            insert_command.ExecuteNonQuery()

            sql = "INSERT INTO PreferenciasSP(con_orden, con_codigo, con_textocorto, con_textolargo, con_lineasD, con_lineasM, con_lineasC, con_precios, con_titulo, con_logo, con_numero_pagina, con_imagen) VALUES(" & con_orden & ", " & con_codigo & ", " & con_textocorto & ", " & con_textolargo & ", " & con_lineasD & ", " & con_lineasM & ", " & con_lineasC & ", " & con_precios & ", " & con_titulo & ", " & con_logo & ", False, " & con_imagen & ")"
            insert_command = New OleDbCommand(sql, informe_cnn)
            insert_command.ExecuteNonQuery()

            '----------------------------------------------------------------------------------------------------------------------
            'Cargar datos en dataset
            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            ' Each SELECT fills a DataTable with the same name as its database table; all eight
            ' tables are loaded after every insert has run, so they hold the complete report data.
            sql = "SELECT * FROM PartidasCapitulos"
            Dim select_cmd As New OleDbCommand(sql, informe_cnn)
            Dim sql_da As New OleDbDataAdapter(select_cmd)
            sql_da.Fill(informe_ds, "PartidasCapitulos")
            sql = "SELECT * FROM Firmas"
            select_cmd = New OleDbCommand(sql, informe_cnn)
            sql_da = New OleDbDataAdapter(select_cmd)
            sql_da.Fill(informe_ds, "Firmas")
            sql = "SELECT * FROM LineasDescomposicion"
            select_cmd = New OleDbCommand(sql, informe_cnn)
            sql_da = New OleDbDataAdapter(select_cmd)
            sql_da.Fill(informe_ds, "LineasDescomposicion")
            sql = "SELECT * FROM LineasMedicion"
            select_cmd = New OleDbCommand(sql, informe_cnn)
            sql_da = New OleDbDataAdapter(select_cmd)
            sql_da.Fill(informe_ds, "LineasMedicion")
            sql = "SELECT * FROM LineasCertificacion"
            select_cmd = New OleDbCommand(sql, informe_cnn)
            sql_da = New OleDbDataAdapter(select_cmd)
            sql_da.Fill(informe_ds, "LineasCertificacion")
            sql = "SELECT * FROM otrosDatos"
            select_cmd = New OleDbCommand(sql, informe_cnn)
            sql_da = New OleDbDataAdapter(select_cmd)
            sql_da.Fill(informe_ds, "otrosDatos")
            sql = "SELECT * FROM Preferencias"
            select_cmd = New OleDbCommand(sql, informe_cnn)
            sql_da = New OleDbDataAdapter(select_cmd)
            sql_da.Fill(informe_ds, "Preferencias")
            sql = "SELECT * FROM PreferenciasSP"
            select_cmd = New OleDbCommand(sql, informe_cnn)
            sql_da = New OleDbDataAdapter(select_cmd)
            sql_da.Fill(informe_ds, "PreferenciasSP")


            frmMain.DesactivarBarraProgreso()
            ' The progress bar is switched off before the preview opens.
            CargarVistaPrevia("IP")

            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' The user sees only a generic message; the exception text goes to AddLog.
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_DetallesPartida: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the report database schema and leaves informe_cnn open for the caller's inserts and
    ''' selects. CrearInformeBase runs before the connection is opened on ruta_informe_base.
    ''' </summary>
    Private Sub CrearInformeBase_DetallesPartida()
        CrearInformeBase()

        'Conectar con el archivo .mdb
        informe_cnn = New OleDbConnection
        ' Jet 4.0 OLE DB provider, so the file at ruta_informe_base is opened as an .mdb database.
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        'Crear Tabla
        Dim sql As String
        Dim create_command As OleDbCommand

        ' id is LONG UNIQUE, so a second row with the same id would fail; the single partida row
        ' always uses id 1. The textocorto column is TEXT(100), which the Substring in
        ' AgregarPartidaListado_DetallesPartida matches, and ud holds at most 3 characters.
        sql = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), [partida] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [textolargo] LONGTEXT, [precio] DOUBLE, [cantidad] DOUBLE, [cantidadCert] DOUBLE, [cantidadTipo] DOUBLE, [imp_real] DOUBLE, [imp_cert] DOUBLE, [imp_tipo] DOUBLE, [id] LONG UNIQUE)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()
        ' idCap is indexed for ordering and lookup; index names such as indice1 only need to be
        ' unique within their own table.
        sql = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()

        ' Holds a single row of three signature titles and three names.
        sql = "CREATE TABLE Firmas([tituloI] TEXT(100), [tituloC] TEXT(100), [tituloD] TEXT(100), [nombreI] TEXT(100), [nombreC] TEXT(100), [nombreD] TEXT(100))"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()

        ' PreferenciasSP below has the same twelve LOGICAL columns; the two tables differ only in
        ' the con_numero_pagina value written to each.
        sql = "CREATE TABLE Preferencias([con_orden] LOGICAL, [con_codigo] LOGICAL, [con_textocorto] LOGICAL, [con_textolargo] LOGICAL, [con_lineasD] LOGICAL, [con_lineasM] LOGICAL, [con_lineasC] LOGICAL, [con_precios] LOGICAL, [con_titulo] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_imagen] LOGICAL)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()

        sql = "CREATE TABLE PreferenciasSP([con_orden] LOGICAL, [con_codigo] LOGICAL, [con_textocorto] LOGICAL, [con_textolargo] LOGICAL, [con_lineasD] LOGICAL, [con_lineasM] LOGICAL, [con_lineasC] LOGICAL, [con_precios] LOGICAL, [con_titulo] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_imagen] LOGICAL)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()

        sql = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100), [ruta_imagen] TEXT (255))"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()

        ' padre holds the concept id passed by AgregarPartidaListado_DetallesPartida, and both
        ' padre and id are indexed.
        sql = "CREATE TABLE LineasDescomposicion([padre] LONG, [codigo] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [cantidad] DOUBLE, [precio] DOUBLE, [importe] DOUBLE, [id] LONG)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()
        sql = "CREATE INDEX indice1 ON LineasDescomposicion(padre)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()
        sql = "CREATE INDEX indice2 ON LineasDescomposicion(id)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()

        ' Here ud is DOUBLE, a numeric unit count, unlike the TEXT(3) ud of the other tables;
        ' LineasCertificacion repeats this layout.
        sql = "CREATE TABLE LineasMedicion([padre] LONG, [descripcion] TEXT(100), [ud] DOUBLE, [longitud] DOUBLE, [anchura] DOUBLE, [altura] DOUBLE, [parcial] DOUBLE, [id] LONG)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()
        sql = "CREATE INDEX indice1 ON LineasMedicion(padre)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()
        sql = "CREATE INDEX indice2 ON LineasMedicion(id)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()

        sql = "CREATE TABLE LineasCertificacion([padre] LONG, [descripcion] TEXT(100), [ud] DOUBLE, [longitud] DOUBLE, [anchura] DOUBLE, [altura] DOUBLE, [parcial] DOUBLE, [id] LONG)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()
        sql = "CREATE INDEX indice1 ON LineasCertificacion(padre)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()
        sql = "CREATE INDEX indice2 ON LineasCertificacion(id)"
        create_command = New OleDbCommand(sql, informe_cnn)
        create_command.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes one PartidasCapitulos row for the partida, then one row per breakdown, measurement
    ''' and certification line. Each child row's padre is set to the partida's hijo concept id.
    ''' </summary>
    Private Sub AgregarPartidaListado_DetallesPartida(ByRef partida As clsPartida)
        Dim id_padre = partida.GetDataLong("padre")
        Dim padre = pmt.Concepto(id_padre)
        Dim cod_padre = padre.GetDataCodigo

        Dim numero_partida = partida.GetDataPosicion

        'Información a partir del concepto
        Dim idCap As String

        ' With indices_por_codigo the key is the parent code, a dot, and Format3N of the position.
        ' Otherwise it is built from ruta_pos1: "/1/2/" drops its leading slash, becomes "1.2.",
        ' and Format3N of the position is appended.
        If indices_por_codigo = True Then
            idCap = cod_padre & "." & Format3N(numero_partida.ToString)
        Else
            idCap = ruta_pos1.Substring(1).Replace("/", ".") & Format3N(numero_partida.ToString)
        End If

        ' The hijo value is the concept id; it supplies code, units, texts and price, and serves
        ' as padre for all child lines.
        Dim id = partida.GetDataLong("hijo")
        Dim concepto = pmt.Concepto(id)


        Dim codigo As String = concepto.GetDataCodigo
        Dim unidades As String = concepto.GetDataUnidades
        Dim textoCorto As String = concepto.GetDataTextoCorto
        ' Cut to the 100 characters allowed by the textocorto column.
        If textoCorto.Length > 100 Then textoCorto = textoCorto.Substring(0, 100)
        Dim textoLargo As String = concepto.GetDataTextoLargo
        ' The quantities and amounts come from the partida, while the price comes from the
        ' concept.
        Dim cantidadReal As Decimal = partida.GetDataDecimal("cant_real")       'Cantidad Real de la partida
        Dim cantidadTipo As Decimal = partida.GetDataDecimal("cant_tipo")       'Cantidad Tipo de la partida
        Dim cantidadCert As Decimal = partida.GetDataDecimal("cant_cert")       'Cantidad Certificada de la partida
        Dim importeReal As Decimal = partida.GetDataDecimal("imp_real")
        Dim importeTipo As Decimal = partida.GetDataDecimal("imp_tipo")
        Dim importeCert As Decimal = partida.GetDataDecimal("imp_cert")
        Dim precio = concepto.GetDataPrecio()

        ' The numeric values are concatenated as quoted literals for Jet to convert to DOUBLE. The
        ' five text values go as positional parameters in column order. id is 1 because the report
        ' holds a single partida.
        Dim sql As String = "INSERT INTO PartidasCapitulos(idCap, partida,  ud, textocorto, textolargo, precio, cantidad, cantidadTipo, cantidadCert, imp_real, imp_tipo, imp_cert, id) VALUES(?, ?, ?, ?, ?, '" & precio & "', '" & cantidadReal & "', '" & cantidadTipo & "', '" & cantidadCert & "', '" & importeReal & "', '" & importeTipo & "', '" & importeCert & "', 1)"
        Dim insert_command As New OleDbCommand(sql, informe_cnn)
        insert_command.Parameters.AddWithValue("?", If(idCap, ""))
        insert_command.Parameters.AddWithValue("?", If(codigo, ""))
        insert_command.Parameters.AddWithValue("?", If(unidades, ""))
        insert_command.Parameters.AddWithValue("?", If(textoCorto, ""))
        insert_command.Parameters.AddWithValue("?", If(textoLargo, ""))
        insert_command.ExecuteNonQuery()

        'Descomposición
        Dim descomposicion = concepto.Descomposicion
        ' Children are visited in data_view order, and each row's idx identifies the line to add.
        For i As Integer = 0 To descomposicion.numeroHijos - 1
            AgregarLineaDescomposicion(id, CLng(descomposicion.data_view(i).Item("idx")))
        Next

        'Mediciones
        Dim mediciones = partida.LineasMedicion
        ' The measurement line count is numeroLineas, whereas the breakdown uses numeroHijos.
        For i As Integer = 0 To mediciones.numeroLineas - 1
            AgregarLineaMedicion(id, CLng(mediciones.data_view(i).Item("idx")))
        Next

        'Certificaciones
        Dim certificaciones = partida.LineasCertificacion
        For i As Integer = 0 To certificaciones.numeroLineas - 1
            AgregarLineaCertificacion_DetallesPartida(id, CLng(certificaciones.data_view(i).Item("idx")))
        Next
    End Sub

    ''' <summary>
    ''' Copies one certification line from pmt.LineaC into LineasCertificacion, using the line's
    ''' position as id and the concept id as padre.
    ''' </summary>
    Private Sub AgregarLineaCertificacion_DetallesPartida(ByVal padre As Long, ByVal id_linea As Long)
        Dim linea = pmt.LineaC(id_linea)

        Dim descripcion As String = linea.GetDataString("descripcion")
        Dim unidades As Decimal = linea.GetDataDecimal("ud")
        Dim longitud As Decimal = linea.GetDataDecimal("longitud")
        Dim anchura As Decimal = linea.GetDataDecimal("anchura")
        Dim altura As Decimal = linea.GetDataDecimal("altura")
        Dim parcial As Decimal = linea.GetDataDecimal("parcial")
        Dim idx As Integer = linea.GetDataPosicion

        ' padre and idx are concatenated as integers and the measurements as quoted literals; only
        ' descripcion is passed as a parameter.
        Dim sql As String = "INSERT INTO LineasCertificacion(padre, descripcion, ud, longitud, anchura, altura, parcial, id) VALUES (" & padre & ", ?, '" & unidades & "', '" & longitud & "', '" & anchura & "', '" & altura & "', '" & parcial & "', " & idx & ")"
        Dim insert_command As New OleDbCommand(sql, informe_cnn)
        insert_command.Parameters.AddWithValue("?", If(descripcion, ""))
        insert_command.ExecuteNonQuery()
    End Sub

#End Region

End Module
