' Builds the unit-price listing as a temporary Jet database and then opens its preview.
' CargarListado_Unitarios reads the print options from pmt and calls CrearInformeBase_Unitarios,
' which opens informe_cnn and creates empty tables. It then writes preference and header rows, the
' selected chapters taken from db_pmt, and each leaf concept of pmt that can be tied to one of
' those chapters. The selected chapters are kept in capitulos_seleccionados as "<code>" tokens,
' and each concept is matched against them either by a code prefix or by walking up its parent
' chain. Finally the five report tables are loaded into informe_ds and the preview opens with the
' key "DU".
Imports C1.Win.C1FlexGrid
Imports BrateTo.modVarTypes
Imports BrateTo.modTools
Imports System.Data.OleDb
Imports BrateTo.modFileManager

Partial Module modReports

    ''' <summary>
    ''' Depends on module-level capitulo_inicial, capitulo_final, tipo_seleccion and tipo_listado,
    ''' which must be set before this runs.
    ''' </summary>
    Sub CargarListado_Unitarios()
        Dim cad As String
        Dim cmd As OleDbCommand
        Dim codigo As String
        Dim capitulo_codigo As String
        Dim capitulo, pd As clsConcepto
        Dim dv As DataView
        Dim encontrado As Boolean
        Dim partida_id As Long
        Dim capitulo_id As Long
        Dim capitulo_padre_id As Long
        Dim partida As clsConcepto
        Dim importe_partida As Decimal
        Dim cantidad_partida As Decimal
        Dim precio As Decimal
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim unidades_partida As String
        Dim textocorto_partida As String
        Dim capitulo_nombre, mascara, sqlW As String
        Dim n_cap, cap_ini As Integer
        Dim i As Long
        Dim f, x As Integer

        frmMain.ActivarBarraProgreso()
        frmMain.Cursor = Cursors.WaitCursor

        ' Headers are cut to 100 characters, so cabecera1 and cabecera2 fit the TEXT(100) columns
        ' of otrosDatos.
        cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
        cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
        cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
        fecha = pmt.GetOtrosDatos("fecha", "")
        numero_pagina = CType(pmt.GetOtrosDatos("pagina", "1"), Integer)
        nombre_presupuesto = pmt.titulo
        ' The flags are stored as "SI"/"NO" text, and any value other than "SI" counts as off.
        con_cantidades = (pmt.GetOtrosDatos("con_cantidades", "NO") = "SI")
        con_precios = (pmt.GetOtrosDatos("con_precios", "NO") = "SI")
        con_importes = (pmt.GetOtrosDatos("con_importes", "NO") = "SI")
        con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")

        ' This must run before any INSERT, because it opens informe_cnn and creates the tables
        ' written below.
        CrearInformeBase_Unitarios()

        ' The two preference rows differ only in con_numero_pagina, which is True in Preferencias
        ' and False in PreferenciasSP. The Booleans become True/False text inside the SQL.
        cad = "INSERT INTO Preferencias(con_precios, con_cantidad, con_importe, con_logo, con_numero_pagina) VALUES(" & con_precios & ", " & con_cantidades & ", " & con_importes & ", " & con_logo & ", True)"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.ExecuteNonQuery()

        cad = "INSERT INTO PreferenciasSP(con_precios, con_cantidad, con_importe, con_logo, con_numero_pagina) VALUES(" & con_precios & ", " & con_cantidades & ", " & con_importes & ", " & con_logo & ", False)"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.ExecuteNonQuery()

        ' The logo is looked up in order: the shared registry image when imgLogoAll is "SI",
        ' otherwise the budget's imagenLogo. If that file is missing, the budget's attachments
        ' subfolder "0" is tried with nombreImagenLogo. A found logo is copied to the fixed temp
        ' logo.jpg; otherwise that temp file is deleted.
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

        ' numListado is always 6 for this listing. The page number is an Integer and is
        ' concatenated, while the texts go through parameters.
        cad = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina) VALUES(6, ?, ?, ?, ?, " & numero_pagina & ")"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
        cmd.Parameters.AddWithValue("@cab1", If(cabecera1, ""))
        cmd.Parameters.AddWithValue("@cab2", If(cabecera2, ""))
        cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
        cmd.ExecuteNonQuery()

        ' The stored mask uses * and ? wildcards, which become the LIKE wildcards % and _. An
        ' empty mask instead selects concepts whose tipo contains "U".
        mascara = db_pmt.GetOtrosDatos("mascara_unitarios", "").Replace("*", "%").Replace("?", "_")
        If mascara <> "" Then
            sqlW = "SELECT idx FROM Conceptos WHERE codigo LIKE ? ORDER BY codigo"
        Else
            sqlW = "SELECT idx FROM Conceptos WHERE [tipo] LIKE '%U%' ORDER BY codigo"
        End If

        ' If the masked query throws, the catch reruns the tipo query, so a chapter list is still
        ' produced.
        Try
            cmd = New OleDbCommand(sqlW, db_pmt.cnn)
            If mascara <> "" Then cmd.Parameters.AddWithValue("@mascara", mascara)
            da = New OleDbDataAdapter(cmd)
            ds = New DataSet

            da.Fill(ds, "CapitulosUnitarios")
            dv = New DataView(ds.Tables("CapitulosUnitarios"))
        Catch ex As Exception
            sqlW = "SELECT idx FROM Conceptos WHERE [tipo] LIKE '%U%' ORDER BY codigo"
            cmd = New OleDbCommand(sqlW, db_pmt.cnn)
            da = New OleDbDataAdapter(cmd)
            ds = New DataSet

            da.Fill(ds, "CapitulosUnitarios")
            dv = New DataView(ds.Tables("CapitulosUnitarios"))
        End Try

        '*** Introducimos los capítulos
        capitulos_seleccionados = ""
        ' capitulo_inicial and capitulo_final are 1-based positions in dv. For example, a range of
        ' 2 to 4 reads rows 1..3 and stores ids 2, 3 and 4.
        cap_ini = capitulo_inicial - 1
        n_cap = capitulo_final - 1

        For x = cap_ini To n_cap

            i = x + 1

            capitulo_id = CType(dv(x).Item("idx"), Long)
            capitulo = db_pmt.Concepto(capitulo_id)
            capitulo_codigo = capitulo.GetDataCodigo
            capitulo_nombre = capitulo.GetDataTextoCorto

            ' codigo is UNIQUE in Capitulos, so a repeated chapter code makes this insert throw.
            cad = "INSERT INTO Capitulos(codigo, nombre, id) VALUES (?, ?, " & i & ")"
            cmd = New OleDbCommand(cad, informe_cnn)
            cmd.Parameters.AddWithValue("@codigo", If(capitulo_codigo, ""))
            cmd.Parameters.AddWithValue("@nombre", If(capitulo_nombre, ""))
            cmd.ExecuteNonQuery()

            ' The angle brackets delimit each code, so a lookup for "<U1>" cannot match inside
            ' "<U10>".
            capitulos_seleccionados = capitulos_seleccionados & "<" & capitulo_codigo & ">"

        Next

        ' Z99 is the catch-all chapter and is added after the range, with id 9999.
        cad = "INSERT INTO Capitulos(codigo, nombre, id) VALUES ('Z99', 'OTROS PRECIOS', 9999)"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.ExecuteNonQuery()

        ' Leaf concepts are those that are not chapters and never appear as a padre in
        ' Descomposiciones. This query reads pmt.cnn, while the chapters came from db_pmt.
        cad = "SELECT idx FROM Conceptos WHERE [esCap]=False AND NOT [idx] IN (SELECT DISTINCT padre FROM Descomposiciones)"

        cmd = New OleDbCommand(cad, pmt.cnn)
        da = New OleDbDataAdapter(cmd)
        ds = New DataSet

        da.Fill(ds, "ConceptosUnitarios")
        dv = New DataView(ds.Tables("ConceptosUnitarios"))

        ' i becomes the sequential id of PartidasCapitulos, whose id is UNIQUE. It advances only
        ' when a row is inserted.
        i = 1
        frmMain.IniciarBarraProgreso(dv.Count)
        For f = 0 To dv.Count - 1
            frmMain.AsignarPorcentajeProgreso(f)
            partida_id = CType(dv(f).Item("idx"), Long)
            partida = pmt.Concepto(partida_id)
            codigo = partida.GetDataCodigo

            frmMain.txtInfo.Text = codigo
            encontrado = False
            capitulo_codigo = ""
            ' Percentage concepts are never matched, so they never appear in the listing.
            If Not partida.esPorcentaje Then
                ' When db_pmt's name contains "PREOC", the chapter comes from the code itself. A
                ' mask of "[A-Z]" uses the first character, and otherwise the first three are
                ' used, e.g. "ABC123" gives "ABC".
                If db_pmt.nombrePMT.Contains("PREOC") Then
                    If codigo.Length > 3 Then
                        If mascara = "U??" Then
                            capitulo_codigo = codigo.Substring(0, 3)
                        ElseIf mascara = "[A-Z]" Then
                            capitulo_codigo = codigo.Substring(0, 1)
                        Else
                            capitulo_codigo = codigo.Substring(0, 3)
                        End If
                        encontrado = capitulos_seleccionados.Contains("<" & capitulo_codigo & ">")
                    End If
                    ' Fallback for codes that start with N: characters 2 to 5 are used, so
                    ' "N1234X" gives "1234".
                    If Not encontrado And codigo.StartsWith("N") Then
                        If codigo.Length > 4 Then
                            capitulo_codigo = codigo.Substring(1, 4)
                            encontrado = capitulos_seleccionados.Contains("<" & capitulo_codigo & ">")
                        End If
                    End If
                    If Not encontrado And tipo_seleccion = "TODO" Then
                        capitulo_codigo = "Z99"
                        encontrado = True
                    End If
                Else
                    ' Outside PREOC, the concept is looked up by code in db_pmt, and its
                    ' padreVerdadero chain is climbed until a selected chapter is found or the id
                    ' is 0 or less. capitulo_codigo is then the nearest selected ancestor.
                    If db_pmt.ExisteConcepto(codigo) Then
                        pd = db_pmt.Concepto(codigo)
                        capitulo_padre_id = pd.padreVerdadero
                        Do While capitulo_padre_id > 0
                            capitulo = db_pmt.Concepto(capitulo_padre_id)
                            capitulo_codigo = capitulo.GetDataCodigo
                            If capitulos_seleccionados.Contains("<" & capitulo_codigo & ">") Then
                                encontrado = True
                                Exit Do
                            End If
                            capitulo_padre_id = capitulo.padreVerdadero
                        Loop
                        db_pmt.ClearDataSet("Conceptos")
                        db_pmt.ClearDataSet("Descomposiciones")
                    End If
                End If
            End If
            If encontrado Then
                unidades_partida = partida.GetDataUnidades
                textocorto_partida = partida.GetDataTextoCorto
                precio = partida.GetDataPrecio
                ' "REAL" picks the real quantity used, and any other tipo_listado picks the type
                ' quantity. The quantity is rounded to 3 decimals before it is multiplied.
                If tipo_listado = "REAL" Then
                    cantidad_partida = RoundDec(partida.GetCantidadRealUtilizada, 3)
                Else
                    cantidad_partida = RoundDec(partida.GetCantidadTipoUtilizada, 3)
                End If
                ' The amount uses the rounded quantity, e.g. 2.3456 becomes 2.346, times 10.50
                ' gives 24.633, which rounds to 24.63.
                importe_partida = RoundDec(cantidad_partida * precio, 2)
                ' The numeric values are written as quoted literals into the DOUBLE columns, and
                ' the texts are bound as parameters in placeholder order.
                cad = "INSERT INTO PartidasCapitulos(capitulo, partida, ud, textocorto, cantidad, precio, importe, id) VALUES(?, ?, ?, ?, '" & cantidad_partida & "', '" & precio & "', '" & importe_partida & "', " & i & ")"
                cmd = New OleDbCommand(cad, informe_cnn)
                cmd.Parameters.AddWithValue("@capitulo", If(capitulo_codigo, ""))
                cmd.Parameters.AddWithValue("@partida", If(codigo, ""))
                cmd.Parameters.AddWithValue("@ud", If(unidades_partida, ""))
                cmd.Parameters.AddWithValue("@textocorto", If(textocorto_partida, ""))
                cmd.ExecuteNonQuery()
                i = i + 1
            End If
            ' Lets the form repaint so the progress bar and the current code stay visible during
            ' the loop.
            Application.DoEvents()
        Next f
        ' Sets the bar to its maximum, since the loop only reports indexes up to Count - 1.
        frmMain.AsignarPorcentajeProgreso(dv.Count)
        frmMain.txtInfo.Text = ""
        Application.DoEvents()

        ' The dataset is replaced each run, and its table names match the report tables the "DU"
        ' preview reads.
        informe_ds = New DataSet
        informe_ds.Tables.Clear()

        cad = "SELECT * FROM Capitulos"
        cmd = New OleDbCommand(cad, informe_cnn)
        da = New OleDbDataAdapter(cmd)
        da.Fill(informe_ds, "Capitulos")

        cad = "SELECT * FROM otrosDatos"
        cmd = New OleDbCommand(cad, informe_cnn)
        da = New OleDbDataAdapter(cmd)
        da.Fill(informe_ds, "otrosDatos")

        cad = "SELECT * FROM PartidasCapitulos"
        cmd = New OleDbCommand(cad, informe_cnn)
        da = New OleDbDataAdapter(cmd)
        da.Fill(informe_ds, "PartidasCapitulos")

        cad = "SELECT * FROM Preferencias"
        cmd = New OleDbCommand(cad, informe_cnn)
        da = New OleDbDataAdapter(cmd)
        da.Fill(informe_ds, "Preferencias")

        cad = "SELECT * FROM PreferenciasSP"
        cmd = New OleDbCommand(cad, informe_cnn)
        da = New OleDbDataAdapter(cmd)
        da.Fill(informe_ds, "PreferenciasSP")

        frmMain.DesactivarBarraProgreso()

        CargarVistaPrevia("DU")

        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' After CrearInformeBase, opens a Jet 4.0 connection on ruta_informe_base and creates the
    ''' listing's tables. informe_cnn is left open for the caller's inserts and reads.
    ''' </summary>
    Private Sub CrearInformeBase_Unitarios()
        Dim cad As String
        Dim cmd As OleDbCommand

        CrearInformeBase()
        informe_cnn = New OleDbConnection
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        ' The codigo column is unique for chapters, PartidasCapitulos.id is unique, and the
        ' capitulo column is indexed, since items are grouped by chapter.
        cad = "CREATE TABLE Capitulos([codigo] TEXT(30) UNIQUE, [nombre] TEXT(150), [id] LONG)"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.ExecuteNonQuery()

        cad = "CREATE TABLE PartidasCapitulos([capitulo] TEXT(30), [partida] TEXT(30), [ud] TEXT(30), [textocorto] TEXT(150), [cantidad] DOUBLE, [precio] DOUBLE, [importe] DOUBLE, [id] LONG UNIQUE)"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.ExecuteNonQuery()

        cad = "CREATE INDEX indice1 ON PartidasCapitulos(capitulo)"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.ExecuteNonQuery()

        cad = "CREATE TABLE Preferencias([con_precios] LOGICAL, [con_cantidad] LOGICAL, [con_importe] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.ExecuteNonQuery()

        cad = "CREATE TABLE PreferenciasSP([con_precios] LOGICAL, [con_cantidad] LOGICAL, [con_importe] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.ExecuteNonQuery()

        cad = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG)"
        cmd = New OleDbCommand(cad, informe_cnn)
        cmd.ExecuteNonQuery()

    End Sub

End Module
