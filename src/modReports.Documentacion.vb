' Builds the data behind two reports from the loaded project tree `pmt`: a documentation listing
' and an invoice. Each entry point prepares the report database used through `informe_cnn` and
' walks the root concept's decomposition, writing rows with literal INSERT statements. It then
' reads the tables back into the shared `informe_ds` and passes a report code to
' CargarVistaPrevia. The documentation path recurses through CargarPartidasListado_Documentacion,
' which shares a running id counter by reference and splits the caller's progress range among
' children. Both entry points drive frmMain's progress bar and wait cursor, and restore them when
' an exception is caught.
Partial Module modReports

    ''' <summary>
    ''' Puts one Capitulos row per top-level child of concept 0, then writes each stored chapter's
    ''' descendants into PartidasCapitulos. It then drops chapters with no rows, flags the last one,
    ''' saves data plus schema as XML, and opens the preview. Capitulos.codigo is UNIQUE, so two
    ''' top-level children with the same code make the insert throw into the Catch.
    ''' </summary>
    Public Sub CargarListado_Documentacion()
        Dim comando As OleDb.OleDbCommand, codigo As String
        Dim c As clsConcepto, d As clsDescomposicion, r As DataRow
        Dim dv As DataView, posp As Long, i As Long, hijo As Long, j As Integer, p As clsPartida
        Dim pos As Long, sql As String, n As String, a As Integer, fct As String
        Dim scb As OleDb.OleDbCommandBuilder, da As OleDb.OleDbDataAdapter, ds As DataSet

        Try
            Call frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' Must run first: it opens informe_cnn and creates the tables every command below
            ' uses.
            Call CrearInformeBase_Documentacion()
            d = pmt.Concepto(0).Descomposicion()
            For j = 0 To d.numeroHijos() - 1
                i = d.data_view(j)("idx")
                p = pmt.Partida(i)
                hijo = p.GetDataLong("hijo")
                c = pmt.Concepto(hijo)
                ' Single quotes are doubled so each value stays one SQL text literal; the name and
                ' resumen get the same treatment.
                codigo = Replace(c.GetDataCodigo(), "'", "''")
                n = Replace(c.GetDataTextoCorto(), "'", "''")
                fct = Replace(c.GetDataString("resumen"), "'", "''")
                ' The partida's position becomes Capitulos.id, which orders the chapters below and
                ' seeds each chapter's block of row ids.
                pos = p.GetDataPosicion()
                sql = "INSERT INTO Capitulos(codigo, nombre, id, esUltimo, formula) VALUES('" & codigo & "', '" & n & "', " & pos & ", False, '" & fct & "')"
                comando = New OleDb.OleDbCommand(sql, informe_cnn)
                comando.ExecuteNonQuery()
            Next j
            Call frmMain.DesactivarBarraProgreso()

            ' Reading back ordered by id handles chapters in position order, whatever the insert
            ' order was.
            sql = "SELECT * FROM Capitulos ORDER BY id"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(comando)
            ds = New DataSet
            da.Fill(ds, "Capitulos")
            dv = New DataView(ds.Tables("Capitulos"))

            ' The bar gets 100 units per chapter: chapter j owns j*100 up to (j+1)*100, and the
            ' recursive loader subdivides that slice.
            Call frmMain.IniciarBarraProgreso(dv.Count * 100)
            For j = 0 To dv.Count - 1
                Call frmMain.AsignarPorcentajeProgreso(j * 100)
                pos = TLng(dv.Item(j).Item("id").ToString)
                ' Row ids start at pos*10000+1, e.g. position 3 gives 30001, so each chapter
                ' writes into its own block; a chapter with more than 9999 rows would reach the
                ' next block, where the UNIQUE id column rejects a repeated value.
                posp = pos * 10000 + 1
                a = 1
                codigo = dv.Item(j).Item("codigo").ToString
                ' The chapter coded "NOVE" starts its rows at depth 0, every other chapter at
                ' depth 1; the depth is stored in the prof column.
                If codigo = "NOVE" Then
                    Call CargarPartidasListado_Documentacion(codigo, codigo, pos, a, 0, posp, j * 100, (j + 1) * 100)
                Else
                    Call CargarPartidasListado_Documentacion(codigo, codigo, pos, a, 1, posp, j * 100, (j + 1) * 100)
                End If
                ' The whole load runs on the UI thread, so DoEvents lets the form repaint and show
                ' progress between chapters.
                My.Application.DoEvents()
            Next j

            Call frmMain.AsignarPorcentajeProgreso(dv.Count * 100)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            ' Removes chapters that got no PartidasCapitulos row, i.e. whose concept has no
            ' children.
            sql = "DELETE * FROM Capitulos WHERE NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos)"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            comando.ExecuteNonQuery()

            ' Descending order puts the highest id in row 0, so only the last chapter by position
            ' gets esUltimo = True; an empty table skips the update.
            sql = "SELECT * FROM Capitulos ORDER BY id DESC"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(comando)
            ' Generates the UPDATE command that da.Update needs; the command builder requires a
            ' key or unique column, here the UNIQUE codigo.
            scb = New OleDb.OleDbCommandBuilder(da)
            ds = New DataSet
            da.Fill(ds, "Capitulos")
            If ds.Tables("Capitulos").Rows.Count > 0 Then
                r = ds.Tables("Capitulos").Rows(0)
                r.Item("esUltimo") = True
                da.Update(ds, "Capitulos")
            End If

            ' A new DataSet replaces the previous report's data, so Clear has nothing left to
            ' remove.
            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            sql = "SELECT * FROM Capitulos"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(comando)
            da.Fill(informe_ds, "Capitulos")

            sql = "SELECT * FROM PartidasCapitulos"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(comando)
            da.Fill(informe_ds, "PartidasCapitulos")

            ' Writes both tables with their schema to the base path plus ".xml", so column types
            ' survive a reload.
            informe_ds.WriteXml(ruta_informe_base & ".xml", XmlWriteMode.WriteSchema)

            Call frmMain.DesactivarBarraProgreso()
            Call CargarVistaPrevia(codigo_listado)

            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            Call frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            Call AddLog("modReports.CargarListado_Documentacion: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Calls CrearInformeBase, then opens informe_cnn through the Jet 4.0 OLE DB provider on
    ''' ruta_informe_base and leaves it open for the caller. The two CREATE TABLE statements throw
    ''' if a table of that name already exists in the file.
    ''' </summary>
    Private Sub CrearInformeBase_Documentacion()
        Call CrearInformeBase()
        informe_cnn = New OleDb.OleDbConnection()
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        Dim comando As OleDb.OleDbCommand
        Dim sql As String = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, [nombre] TEXT(100), [id] LONG, [esUltimo] LOGICAL, [formula] TEXT(100))"
        comando = New OleDb.OleDbCommand(sql, informe_cnn)
        comando.ExecuteNonQuery()

        ' id is UNIQUE across every chapter, which is why the caller hands each chapter a separate
        ' id block; textolargo is a memo column for the long info text.
        sql = "CREATE TABLE PartidasCapitulos([capitulo] TEXT(30), [partida] TEXT(30), [textocorto] TEXT(100), " & _
            "[textolargo] LONGTEXT, [esCap] LOGICAL, [prof] LONG, [condiciones] TEXT(100), [formula] TEXT(100), [id] LONG UNIQUE)"
        comando = New OleDb.OleDbCommand(sql, informe_cnn)
        comando.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes one PartidasCapitulos row per child of capitulo_hijo and recurses into children that
    ''' have their own decomposition. Every row at any depth is filed under capitulo_padre, the
    ''' top-level chapter, with prof giving its depth. id is ByRef and shared across the whole
    ''' recursion, so ids keep rising through the subtree; sub_id is also ByRef and grows by one per
    ''' leaf row.
    ''' </summary>
    Private Sub CargarPartidasListado_Documentacion(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, _
                                            ByVal prof As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)
        Dim comando As OleDb.OleDbCommand, codigo As String, c As clsConcepto
        Dim d As clsDescomposicion = pmt.Concepto(capitulo_hijo).Descomposicion(), tot As Integer = d.numeroHijos()
        Dim j As Integer, hijo As Long, i As Long, p As clsPartida, e As clsDescomposicion
        Dim cant As Decimal, inc As Integer = fin_progreso - inicio_progreso, val As Integer, val2 As Integer
        Dim s As String, ss As String, es_cap As Boolean, texto As String, info As String

        ' cant is each child's share of the progress slice, e.g. a slice of 0..100 with 3 children
        ' gives 33.33, so children start at floor(j*cant): 0, 33, 66. With no children cant stays
        ' 0 and the loop does not run.
        If tot > 0 Then cant = CDec(inc) / tot
        For j = 0 To tot - 1
            val = inicio_progreso + Floor(j * cant)
            Call frmMain.AsignarPorcentajeProgreso(val)
            i = d.data_view(j)("idx")
            p = pmt.Partida(i)
            es_cap = False
            hijo = p.GetDataLong("hijo")
            c = pmt.Concepto(hijo)
            ' The code stays unescaped because it is also the lookup key for the recursive call;
            ' it is escaped only inside the INSERT text.
            codigo = c.GetDataCodigo()
            ss = Replace(c.GetDataTextoCorto(), "'", "''")
            info = Replace(c.GetDataString("info"), "'", "''")
            ' The value stored in the condiciones column comes from GetDataImportancia.
            texto = Replace(c.GetDataImportancia(), "'", "''")
            e = c.Descomposicion()

            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo
            ' A child with its own children is written as a chapter row (esCap True) and then
            ' expanded one level deeper; a leaf is written with esCap False.
            If e.numeroHijos() > 0 Then
                s = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, textolargo, esCap, prof, condiciones, formula, id) " & _
                    "VALUES('" & Replace(capitulo_padre, "'", "''") & "', '" & Replace(codigo, "'", "''") & "', '" & ss & "', '" & info & "', True, " & prof & ", '" & texto & "', '', " & id & ")"
                comando = New OleDb.OleDbCommand(s, informe_cnn)
                comando.ExecuteNonQuery()
                ' The chapter row used id, and this increment gives its first descendant the next
                ' value. The shared increment after the If then skips one value per subtree:
                ' chapter 30001 with one leaf child 30002 puts the next sibling at 30004.
                id += 1
                ' The child gets the slice from its own start to the next child's start, e.g.
                ' child 1 of 3 in 0..100 gets 33..66, so progress never moves backwards.
                val2 = inicio_progreso + Floor((j + 1) * cant)
                CargarPartidasListado_Documentacion(capitulo_padre, codigo, pos_cap_padre, sub_id, prof + 1, id, val, val2)
            Else
                s = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, textolargo, esCap, prof, condiciones, formula, id) " & _
                    "VALUES('" & Replace(capitulo_padre, "'", "''") & "', '" & Replace(codigo, "'", "''") & "', '" & ss & "', '" & info & "', False, " & prof & ", '" & texto & "', '', " & id & ")"
                comando = New OleDb.OleDbCommand(s, informe_cnn)
                comando.ExecuteNonQuery()
                sub_id += 1
            End If
            id += 1
            My.Application.DoEvents()
        Next j
    End Sub

    ''' <summary>
    ''' Builds the invoice report. It reads rates, labels and client texts from the project's other
    ''' data and the user's saved settings, and fills Preferencias, PreferenciasSP, otrosDatos and
    ''' Coeficientes. It then writes one Capitulos row per top-level chapter with its certified
    ''' amount and PartidasCapitulos rows for its subchapters. Six tables go into informe_ds for
    ''' preview "FC"; no XML file is written here.
    ''' </summary>
    Public Sub CargarListado_Factura()
        Dim coeficiente_ambito_np1 As String, coeficiente_ambito_np2 As String, coeficiente_ambito_nd1 As String, coeficiente_ambito_nd2 As String
        Dim coeficiente_porcentaje_np1 As String, coeficiente_porcentaje_np2 As String, coeficiente_porcentaje_nd1 As String, coeficiente_porcentaje_nd2 As String
        Dim sql As String, comando As OleDb.OleDbCommand, c As clsConcepto, cc As clsConcepto, importe_en_letras As String
        Dim d As clsDescomposicion, dc As clsDescomposicion, hijo As Long, hijo_sub As Long, i As Long, tClsGG As String, tClsBI As String
        Dim ADED As String, headIndex As Integer, nitem As Integer, pp As Long, pos As Integer
        Dim cod_cap As String, cod As String, titulo As String, tClsBaja As String, tClsIVA As String
        Dim gg As String, bi As String, iva As String, baja As String, ret As String, hdo As String, hdeo As String, ivah As String
        Dim np1 As String, np2 As String, nd1 As String, nd2 As String
        Dim datos_emisor As String, datos_cliente As String, cliente As String, asunto As String, numero As String, referencia As String
        Dim forma_pago As String, pie_pagina As String, tipo_obra As String, emplazamiento As String, num_cert As String
        Dim imp_cert As Decimal, p As clsPartida

        Try
            Call frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            fecha = pmt.GetOtrosDatos("factura.fecha", "")
            ' GetSetting reads the user's per-application saved settings; the value "SI" switches
            ' to the last certification only, which forces ADED to "0" and takes amounts from
            ' GetDataImporteUC.
            solo_ultima_certificacion = (GetSetting("NORNEDOR", "Variables", "mostrar_ultima_cert", "NO") = "SI")

            con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")
            If solo_ultima_certificacion Then
                ADED = "0"
            Else
                ADED = pmt.GetOtrosDatos("DED", "0").Replace("'", "''")
            End If

            tClsGG = pmt.GetOtrosDatos("textoGG", "Gastos generales").Replace("'", "''")
            tClsBI = pmt.GetOtrosDatos("textoBI", "Beneficio industrial").Replace("'", "''")
            tClsBaja = pmt.GetOtrosDatos("textoBaja", "Baja por adjudicación").Replace("'", "''")
            tClsIVA = pmt.GetOtrosDatos("textoIVA", "IVA de contrata").Replace("'", "''")

            ' Rates are kept as text with "0" as default and are inserted as quoted literals, not
            ' numbers.
            gg = pmt.GetOtrosDatos("GG", "0").Replace("'", "''")
            bi = pmt.GetOtrosDatos("BI", "0").Replace("'", "''")
            iva = pmt.GetOtrosDatos("IVA", "0").Replace("'", "''")
            baja = pmt.GetOtrosDatos("BAJA", "0").Replace("'", "''")
            ret = pmt.GetOtrosDatos("RET", "0").Replace("'", "''")
            hdo = pmt.GetOtrosDatos("HDO", "0").Replace("'", "''")
            hdeo = pmt.GetOtrosDatos("HDEO", "0").Replace("'", "''")
            ivah = pmt.GetOtrosDatos("IVAH", "0").Replace("'", "''")
            np1 = pmt.GetOtrosDatos("NP1", "0").Replace("'", "''")
            np2 = pmt.GetOtrosDatos("NP2", "0").Replace("'", "''")
            nd1 = pmt.GetOtrosDatos("ND1", "0").Replace("'", "''")
            nd2 = pmt.GetOtrosDatos("ND2", "0").Replace("'", "''")
            coeficiente_porcentaje_np1 = pmt.GetOtrosDatos("factura.nuevo_porcentaje1", "").Replace("'", "''")
            coeficiente_porcentaje_np2 = pmt.GetOtrosDatos("factura.nuevo_porcentaje2", "").Replace("'", "''")
            coeficiente_porcentaje_nd1 = pmt.GetOtrosDatos("factura.nuevo_descuento1", "").Replace("'", "''")
            coeficiente_porcentaje_nd2 = pmt.GetOtrosDatos("factura.nuevo_descuento2", "").Replace("'", "''")

            coeficiente_ambito_np1 = pmt.GetOtrosDatos("factura.ambito_porcentaje1", "sobre PEM").Replace("'", "''")
            coeficiente_ambito_np2 = pmt.GetOtrosDatos("factura.ambito_porcentaje2", "sobre PEM").Replace("'", "''")
            coeficiente_ambito_nd1 = pmt.GetOtrosDatos("factura.ambito_descuento1", "sobre PEM").Replace("'", "''")
            coeficiente_ambito_nd2 = pmt.GetOtrosDatos("factura.ambito_descuento2", "sobre PEM").Replace("'", "''")
            nota_superior = GetSetting("NORNEDOR", "Facturas", "notaSuperior", "")
            nota_inferior = GetSetting("NORNEDOR", "Facturas", "notaInferior", "")

            ' The amount in words is included only when that setting is "SI", and it is
            ' upper-cased.
            If GetSetting("NORNEDOR", "Variables", "con_total_letra16", "NO") = "SI" Then
                importe_en_letras = GetSetting("NORNEDOR", "Variables", "total_en_letra", "").ToUpper
            Else
                importe_en_letras = ""
            End If

            ' Totals are recalculated on the root decomposition before any amount is read from its
            ' partidas below.
            pmt.Concepto(0).Descomposicion().CalcularTotales()
            total_cert = TDec(GetSetting("NORNEDOR", "Variables", "importe_ejecucion_certificado", "0"))

            Call CrearInformeBase_Factura()
            ' Concatenating the Boolean con_logo yields True or False, which Jet reads as a
            ' boolean literal. The two preference rows differ only in con_puntos.
            sql = "INSERT INTO Preferencias(con_logo, con_puntos) VALUES(" & con_logo & ", True)"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            comando.ExecuteNonQuery()
            sql = "INSERT INTO PreferenciasSP(con_logo, con_puntos) VALUES(" & con_logo & ", False)"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            comando.ExecuteNonQuery()

            ' Logo lookup order: the global setting when imgLogoAll is "SI", otherwise the
            ' project's. If that file is missing, the attachments folder's "0" subfolder with the
            ' stored file name is tried. If still missing, the temp logo is deleted and ruta_logo
            ' cleared; otherwise the file is copied to the fixed temp logo path.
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

            datos_emisor = pmt.GetOtrosDatos("factura.datos_emisor", "").Replace("'", "''")
            datos_cliente = pmt.GetOtrosDatos("factura.datos_cliente", "").Replace("'", "''")
            cliente = pmt.GetOtrosDatos("factura.cliente", "").Replace("'", "''")
            asunto = pmt.GetOtrosDatos("factura.asunto", "").Replace("'", "''")
            numero = pmt.GetOtrosDatos("factura.numero", "").Replace("'", "''")
            referencia = pmt.GetOtrosDatos("factura.referencia", "").Replace("'", "''")
            forma_pago = pmt.GetOtrosDatos("factura.forma_pago", "").Replace("'", "''")
            pie_pagina = pmt.GetOtrosDatos("factura.pie_pagina", "").Replace("'", "''")
            tipo_obra = pmt.GetOtrosDatos("factura.tipo_obra", "").Replace("'", "''")
            emplazamiento = pmt.GetOtrosDatos("factura.emplazamiento", "").Replace("'", "''")
            num_cert = pmt.GetOtrosDatos("tituloCert", "").Replace("'", "''") 'certificacion
            ' The notes, date and amount in words are escaped here because they were read without
            ' escaping; every field is stored as text.
            sql = "INSERT INTO otrosDatos(datos_emisor, cliente, datos_cliente, asunto, numero_factura, referencia, pie_pagina, notaSuperior, notaInferior, fecha, forma_pago, total_en_letra, tipo_obra, emplazamiento, num_cert) " & _
                "VALUES('" & datos_emisor & "', '" & cliente & " ', '" & datos_cliente & " ', '" & asunto & "', '" & numero & " ', '" & referencia & " ', '" & pie_pagina & " ', '" & Replace(nota_superior, "'", "''") & "','" & Replace(nota_inferior, "'", "''") & "', '" & Replace(fecha, "'", "''") & "', '" & forma_pago & "','" & Replace(importe_en_letras, "'", "''") & "', '" & tipo_obra & "','" & emplazamiento & "', '" & num_cert & "')"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            comando.ExecuteNonQuery()
            ' hp is always stored as '0', and ded takes ADED, which is "0" in last-certification
            ' mode.
            sql = "INSERT INTO Coeficientes(gg, bi, iva, hp, hdo, hdeo, ivah, baja, ret, ded, np1, np2, nd1, nd2, ambitoNP1, ambitoNP2, ambitoND1, ambitoND2, textoNP1, textoNP2, textoND1, textoND2, tGG, tBI, tBaja, tIVA) " & _
                "VALUES('" & gg & "','" & bi & "','" & iva & "','0','" & hdo & "','" & hdeo & "','" & ivah & "', '" & baja & "', '" & ret & "', '" & ADED & "', '" & np1 & "','" & np2 & "','" & nd1 & "','" & nd2 & "','" & coeficiente_ambito_np1 & "','" & coeficiente_ambito_np2 & "','" & coeficiente_ambito_nd1 & "','" & coeficiente_ambito_nd2 & "','" & coeficiente_porcentaje_np1 & "','" & coeficiente_porcentaje_np2 & "','" & coeficiente_porcentaje_nd1 & "','" & coeficiente_porcentaje_nd2 & "','" & tClsGG & "','" & tClsBI & "','" & tClsBaja & "','" & tClsIVA & "')"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            comando.ExecuteNonQuery()

            dc = pmt.Concepto(0).Descomposicion()
            pp = 1

            ' The bar is sized from capitulo_inicial to capitulo_final, while the loop covers
            ' every child of the root.
            Call frmMain.IniciarBarraProgreso(capitulo_final - capitulo_inicial + 1)
            For headIndex = 0 To dc.numeroHijos() - 1
                Call frmMain.AsignarPorcentajeProgreso(headIndex - capitulo_inicial + 1)
                i = dc.data_view(headIndex)("idx")
                p = pmt.Partida(i)
                hijo = p.GetDataLong("hijo")
                cc = pmt.Concepto(hijo)
                cod_cap = Replace(cc.GetDataCodigo(), "'", "''")
                titulo = Replace(cc.GetDataTextoCorto(), "'", "''")

                ' The amount comes from the last certification or from the accumulated imp_cert,
                ' by the same setting as ADED.
                If solo_ultima_certificacion Then imp_cert = p.GetDataImporteUC() Else imp_cert = p.GetDataDecimal("imp_cert")

                ' Chapters with a zero amount are left out unless con_nulos is set.
                If con_nulos Or Not imp_cert = 0 Then
                    pos = p.GetDataPosicion()
                    ' The Decimal amount is quoted as text, so its decimal separator follows the
                    ' current culture's formatting.
                    sql = "INSERT INTO Capitulos(codigo, nombre, importe, id) VALUES('" & cod_cap & "', '" & titulo & "', '" & imp_cert & "', " & pos & ")"
                    comando = New OleDb.OleDbCommand(sql, informe_cnn)
                    comando.ExecuteNonQuery()
                    ' With subchapters, only children that are themselves chapters get rows, each
                    ' filtered by amount the same way. Without subchapters, a single placeholder
                    ' row with an empty partida and importe '0' is written.
                    If cc.contieneSubcapitulos() Then
                        d = cc.Descomposicion()

                        For nitem = 0 To d.numeroHijos() - 1
                            i = d.data_view(nitem)("idx")
                            p = pmt.Partida(i)
                            hijo_sub = p.GetDataLong("hijo")
                            c = pmt.Concepto(hijo_sub)
                            cod = Replace(c.GetDataCodigo(), "'", "''")
                            If c.esCapitulo() Then
                                titulo = Replace(c.GetDataTextoCorto(), "'", "''")
                                If solo_ultima_certificacion Then imp_cert = p.GetDataImporteUC() Else imp_cert = p.GetDataDecimal("imp_cert")

                                If con_nulos Or Not imp_cert = 0 Then
                                    ' pp is one counter for all chapters, starting at 1, so detail
                                    ' rows are numbered in write order across the whole invoice.
                                    sql = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id) VALUES('" & _
                                        cod_cap & "', '" & cod & "', '" & titulo & "', '" & imp_cert & "', " & pp & ")"
                                    comando = New OleDb.OleDbCommand(sql, informe_cnn)
                                    comando.ExecuteNonQuery()
                                    pp += 1
                                End If
                            End If
                        Next
                    Else
                        sql = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id) VALUES('" & _
                            cod_cap & "', '', '', '0', " & pp & ")"
                        comando = New OleDb.OleDbCommand(sql, informe_cnn)
                        comando.ExecuteNonQuery()
                        pp += 1
                    End If
                End If
            Next

            Call frmMain.AsignarPorcentajeProgreso(capitulo_final - capitulo_inicial + 1)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            ' A new DataSet receives all six tables by name for the report.
            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            sql = "SELECT * FROM Capitulos"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            Dim da As New OleDb.OleDbDataAdapter(comando)
            da.Fill(informe_ds, "Capitulos")

            sql = "SELECT * FROM PartidasCapitulos"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(comando)
            da.Fill(informe_ds, "PartidasCapitulos")

            sql = "SELECT * FROM Coeficientes"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(comando)
            da.Fill(informe_ds, "Coeficientes")

            sql = "SELECT * FROM Preferencias"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(comando)
            da.Fill(informe_ds, "Preferencias")

            sql = "SELECT * FROM PreferenciasSP"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(comando)
            da.Fill(informe_ds, "PreferenciasSP")

            sql = "SELECT * FROM otrosDatos"
            comando = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(comando)
            da.Fill(informe_ds, "otrosDatos")

            Call frmMain.DesactivarBarraProgreso()
            Call CargarVistaPrevia("FC")

            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            Call frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            Call AddLog("modReports.CargarListado_Factura: " & ex.Message)
        End Try
    End Sub

End Module
