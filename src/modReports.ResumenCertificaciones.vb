' Builds the certification summary report. Header, signature, coefficient and option values are
' read from the open budget (pmt) and from saved settings, and each group is written as one row
' into the report database behind informe_cnn. It then walks the chosen range of top-level
' chapters, writing one Capitulos row per chapter plus PartidasCapitulos rows for its subchapters.
' CalcularTotales and CrearInformeBase_ResumenComplejo run before any insert, and every table is
' read back into informe_ds before CargarVistaPrevia("RC") is called. Any exception ends the run,
' restores the cursor and progress bar, shows a message and is logged.
Imports System.Data.OleDb

Partial Module modReports

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a single-quoted SQL literal, e.g.
    ''' l'obra becomes l''obra; an empty string stays empty.
    ''' </summary>
    Private Function TextoSQL(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' The mostrar_ultima_cert setting switches the whole report to the last certification only.
    ''' The previous deduction becomes "0", the overall certified total comes from a saved setting,
    ''' and each row's amount comes from GetDataImporteUC instead of imp_cert.
    ''' </summary>
    Public Sub CargarListado_ResumenCertificaciones()

        ' Creación de la base para la nueva previa
        ' Disponemos de toda la descompsición visible en pmt tanto en partidas como en capitulos.

        ' Creación de las tablas para el informe

        Dim sql As String
        Dim cmd As OleDbCommand


        ' Written as the ded coefficient; forced to "0" when only the last certification is shown.
        Dim ded_ant As String '%baja anterior
        Dim iva As String
        Dim baja As String
        Dim ret As String
        Dim hdo As String
        Dim hdeo As String
        Dim GG As String
        Dim BI As String
        Dim IVAH As String
        Dim NP1 As String
        Dim NP2 As String
        Dim ND1 As String
        Dim ND2 As String
        Dim nuevoporcentaje1 As String
        Dim nuevoporcentaje2 As String
        Dim nuevodescuento1 As String
        Dim nuevodescuento2 As String
        Dim ambito_porcentaje1 As String
        Dim ambito_porcentaje2 As String
        Dim ambito_descuento1 As String
        Dim ambito_descuento2 As String
        Dim total_en_letra As String

        ' Labels stored in tGG, tBI, tBaja and tIVA; the budget can override each, otherwise the
        ' Spanish defaults below apply.
        Dim textoGG, textoBI, textoBaja, textoIVA As String
        Try
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' Header texts go through TLeft with a limit of 100, the signature texts below with
            ' 50.
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha", "")
            ' numero_pagina is spliced into the otrosDatos INSERT without quotes, so it must hold
            ' numeric text.
            numero_pagina = pmt.GetOtrosDatos("pagina", "1")

            ' The "#Null#" marker in the header name is turned into an empty budget name.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If
            titulo = pmt.GetOtrosDatos("tituloCert", "")
            ' A title of "_" is replaced by "Nº " followed by num_cert.
            If titulo = "_" Then titulo = "Nº " & num_cert
            ' Each option flag is on only when its stored value equals "SI"; any other value, or a
            ' missing one, means off.
            con_porcentajes = (pmt.GetOtrosDatos("con_porcentajes", "NO") = "SI")
            con_nulos = (pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI")
            ' Read from application settings rather than from the budget, so it affects every
            ' budget report.
            solo_ultima_certificacion = (GetSetting("NORNEDOR", "Variables", "mostrar_ultima_cert", "NO") = "SI")
            con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")

            pieIzqTop = TLeft(pmt.GetOtrosDatos("firmaITop", ""), 50)
            pieIzqBot = TLeft(pmt.GetOtrosDatos("firmaIBottom", ""), 50)
            pieCenTop = TLeft(pmt.GetOtrosDatos("firmaCTop", ""), 50)
            pieCenBot = TLeft(pmt.GetOtrosDatos("firmaCBottom", ""), 50)
            pieDerTop = TLeft(pmt.GetOtrosDatos("firmaDTop", ""), 50)
            pieDerBot = TLeft(pmt.GetOtrosDatos("firmaDBottom", ""), 50)

            If solo_ultima_certificacion Then
                ded_ant = "0"
            Else
                ded_ant = pmt.GetOtrosDatos("DED", "0")
            End If
            textoGG = pmt.GetOtrosDatos("textoGG", "Gastos generales")
            textoBI = pmt.GetOtrosDatos("textoBI", "Beneficio industrial")
            textoBaja = pmt.GetOtrosDatos("textoBaja", "Baja por adjudicación")
            textoIVA = pmt.GetOtrosDatos("textoIVA", "IVA de contrata")
            GG = pmt.GetOtrosDatos("GG", "0")
            BI = pmt.GetOtrosDatos("BI", "0")
            IVA = pmt.GetOtrosDatos("IVA", "0")
            baja = pmt.GetOtrosDatos("BAJA", "0")
            ret = pmt.GetOtrosDatos("RET", "0")
            hdo = pmt.GetOtrosDatos("HDO", "0")
            hdeo = pmt.GetOtrosDatos("HDEO", "0")
            IVAH = pmt.GetOtrosDatos("IVAH", "0")
            NP1 = pmt.GetOtrosDatos("NP1", "0")
            NP2 = pmt.GetOtrosDatos("NP2", "0")
            ND1 = pmt.GetOtrosDatos("ND1", "0")
            ND2 = pmt.GetOtrosDatos("ND2", "0")
            nuevoporcentaje1 = pmt.GetOtrosDatos("factura.nuevo_porcentaje1", "")
            nuevoporcentaje2 = pmt.GetOtrosDatos("factura.nuevo_porcentaje2", "")
            nuevodescuento1 = pmt.GetOtrosDatos("factura.nuevo_descuento1", "")
            nuevodescuento2 = pmt.GetOtrosDatos("factura.nuevo_descuento2", "")
            ambito_porcentaje1 = pmt.GetOtrosDatos("factura.ambito_porcentaje1", "")
            ambito_porcentaje2 = pmt.GetOtrosDatos("factura.ambito_porcentaje2", "")
            ambito_descuento1 = pmt.GetOtrosDatos("factura.ambito_descuento1", "")
            ambito_descuento2 = pmt.GetOtrosDatos("factura.ambito_descuento2", "")

            ' Each note and the total in words is included only when its own enable setting is
            ' "SI"; the total in words is upper-cased.
            If GetSetting("NORNEDOR", "Variables", "con_nota_sup3", "NO") = "SI" Then
                nota_superior = GetSetting("NORNEDOR", "Variables", "NotaSuperior", "")
            Else
                nota_superior = ""
            End If
            If GetSetting("NORNEDOR", "Variables", "con_nota_inf3", "NO") = "SI" Then
                nota_inferior = GetSetting("NORNEDOR", "Variables", "Nota", "")
            Else
                nota_inferior = ""
            End If
            If GetSetting("NORNEDOR", "Variables", "con_total_letra3", "NO") = "SI" Then
                total_en_letra = GetSetting("NORNEDOR", "Variables", "total_en_letra", "").ToUpper
            Else
                total_en_letra = ""
            End If


            ' ---- Aquí está toda la chicha. (pmt.Concepto(0).Descomposicion.CalcularTotales() )

            pmt.Concepto(0).Descomposicion.CalcularTotales()
            Dim porcentaje As String ' Para su paso a la tabla de capítulo general.
            ' CalcularTotales has already run on the root decomposition before this point. In
            ' last-certification mode, total_cert is replaced by the saved
            ' importe_ejecucion_certificado.
            If solo_ultima_certificacion Then total_cert = TDec(GetSetting("NORNEDOR", "Variables", "importe_ejecucion_certificado", "0"))
            ' Overall percentage: with no real total it is blank, with no certified amount it is
            ' "0 %", otherwise it is rounded to whole units, e.g. 45 / 150 gives " 30%".
            If total_real = 0 Then
                porcentaje = ""
            ElseIf total_cert = 0 Then
                porcentaje = "0 %"
            Else
                porcentaje = " " & RoundDec(100 * (total_cert / total_real), 0).ToString & "%"
            End If
            ' Runs before every INSERT below, since all of them target tables in informe_cnn.
            CrearInformeBase_ResumenComplejo()

            ' The Boolean variables concatenate as True or False literals; Preferencias turns page
            ' numbers and dot leaders on, while PreferenciasSP below turns both off.
            sql = "INSERT INTO Preferencias(con_porcentajes, con_logo, con_numero_pagina, con_puntos) VALUES(" & con_porcentajes & ", " & con_logo & ", True, True)"
            cmd = New OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            '-------esto añadido para esta prevista de diametros----------------
            sql = "INSERT INTO PreferenciasSP(con_porcentajes, con_logo, con_numero_pagina, con_puntos) VALUES(" & con_porcentajes & ", " & con_logo & ", False, False)"
            cmd = New OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            'preparar el logo para incluirlo en el informe
            If con_logo Then
                ' Logo lookup order: the global image when imgLogoAll is "SI", else the budget's
                ' imagenLogo, else the file named by nombreImagenLogo in the budget's attachments
                ' folder "0".
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If
                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
                End If
                ' When no candidate exists, the temporary logo file is deleted so an earlier
                ' budget's logo cannot appear; otherwise the chosen file is copied over it.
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
            '---------------------------------------------------------------

            sql = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, nota, notaSup, porcentaje, total_en_letra) " & _
                    "VALUES(3, '" & TextoSQL(nombre_presupuesto) & "', '" & TextoSQL(cabecera1) & "', '" & TextoSQL(cabecera2) & "', '" & TextoSQL(fecha) & "', " & numero_pagina & ", '" & TextoSQL(titulo) & "','" & TextoSQL(nota_inferior) & "', '" & TextoSQL(nota_superior) & "', '" & porcentaje & "','" & TextoSQL(total_en_letra) & "')"
            ' One otrosDatos row per run. The listing number is fixed at 3, and porcentaje is the
            ' overall percentage computed above.
            cmd = New OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            ' Every coefficient is stored as quoted text exactly as read, hp is always '0', and
            ' ded takes ded_ant.
            sql = "INSERT INTO Coeficientes(gg, bi, iva, hp, hdo, hdeo, ivah, baja, ret, ded, np1, np2, nd1, nd2, ambitoNP1, ambitoNP2, ambitoND1, ambitoND2, textoNP1, textoNP2, textoND1, textoND2, tGG, tBI, tBaja, tIVA) " & _
            "VALUES('" & TextoSQL(GG) & "','" & TextoSQL(BI) & "','" & TextoSQL(IVA) & "','0','" & TextoSQL(hdo) & "','" & TextoSQL(hdeo) & "','" & TextoSQL(IVAH) & "', '" & TextoSQL(baja) & "', '" & TextoSQL(ret) & "', '" & TextoSQL(ded_ant) & "', '" & TextoSQL(NP1) & "','" & TextoSQL(NP2) & "','" & TextoSQL(ND1) & "','" & TextoSQL(ND2) & "','" & TextoSQL(ambito_porcentaje1) & "','" & TextoSQL(ambito_porcentaje2) & "','" & TextoSQL(ambito_descuento1) & "','" & TextoSQL(ambito_descuento2) & "','" & TextoSQL(nuevoporcentaje1) & "','" & TextoSQL(nuevoporcentaje2) & "','" & TextoSQL(nuevodescuento1) & "','" & TextoSQL(nuevodescuento2) & "','" & TextoSQL(textoGG) & "','" & TextoSQL(textoBI) & "','" & TextoSQL(textoBaja) & "','" & TextoSQL(textoIVA) & "')"

            cmd = New OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            ' Top lines become the signature titles and bottom lines the names, for left, centre
            ' and right.
            sql = "INSERT INTO Firmas(tituloI, tituloC, tituloD, nombreI, nombreC, nombreD) VALUES('" & TextoSQL(pieIzqTop) & "', '" & TextoSQL(pieCenTop) & "', '" & TextoSQL(pieDerTop) & "', '" & TextoSQL(pieIzqBot) & "', '" & TextoSQL(pieCenBot) & "', '" & TextoSQL(pieDerBot) & "')"
            cmd = New OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            ' The root concept's decomposition; its rows are the top-level chapters indexed by the
            ' loop.
            Dim descom_cap As clsDescomposicion = pmt.Concepto(0).Descomposicion()
            Dim i As Integer, j As Integer
            Dim idx As Long
            Dim hijo As Long
            Dim partida As clsPartida
            Dim concepto_cap As clsConcepto
            Dim concepto_part As clsConcepto
            Dim descom_part As clsDescomposicion

            Dim codigo_cap As String
            Dim codigo_part As String
            Dim textocorto As String

            Dim importe_cert As Decimal
            Dim importe_real As Decimal
            Dim porcentaje_num As Decimal
            Dim posicion As Integer

            ' Running id shared by every PartidasCapitulos row, subchapter or placeholder, and
            ' advanced only when a row is actually inserted, so ids stay gapless from 1.
            Dim id_partida As Long = 1

            ' capitulo_inicial and capitulo_final are 1-based positions, while data_view rows are
            ' 0-based, hence the minus one. For example, chapters 3 to 5 read rows 2 to 4 and the
            ' bar gets 3 steps.
            frmMain.IniciarBarraProgreso(capitulo_final - capitulo_inicial + 1)

            'el bucle funciona de partida en partida
            For i = capitulo_inicial - 1 To capitulo_final - 1
                ' Progress goes 0, 1, 2 for that example; the final step is set after the loop.
                frmMain.AsignarPorcentajeProgreso(i - capitulo_inicial + 1)
                ' obtención del concepto
                idx = descom_cap.data_view.Item(i).Item("idx")
                ' Each decomposition row's idx selects a Partida, whose hijo field selects the
                ' chapter concept.
                partida = pmt.Partida(idx)
                hijo = partida.GetDataLong("hijo")
                concepto_cap = pmt.Concepto(hijo)
                codigo_cap = concepto_cap.GetDataCodigo()
                textocorto = concepto_cap.GetDataTextoCorto()

                ' In last-certification mode, GetDataImporteUC supplies the amount; imp_real is
                ' always the full real amount.
                If solo_ultima_certificacion Then
                    importe_cert = partida.GetDataImporteUC
                Else
                    importe_cert = partida.GetDataDecimal("imp_cert")
                End If
                importe_real = partida.GetDataDecimal("imp_real")
                ' Chapters with a zero certified amount are skipped, together with all their
                ' subchapters, unless con_nulos is set.
                If con_nulos Or importe_cert <> 0 Then
                    If importe_real = 0 Then
                        porcentaje = ""
                    ElseIf importe_cert = 0 Then
                        porcentaje = "0 %"
                    Else
                        ' Rounding moves to 1, then 2 decimals only while the result is still
                        ' zero, so tiny shares stay visible. For example, 0.3 of 1000 gives 0.03,
                        ' which rounds to 0 and then 0.0, and is shown as " 0.03%".
                        porcentaje_num = RoundDec(100 * (importe_cert / importe_real), 0)
                        If porcentaje_num = 0 Then porcentaje_num = RoundDec(100 * (importe_cert / importe_real), 1)
                        If porcentaje_num = 0 Then porcentaje_num = RoundDec(100 * (importe_cert / importe_real), 2)
                        porcentaje = " " & porcentaje_num.ToString & "%"
                    End If
                    posicion = partida.GetDataPosicion()
                    ' The Capitulos id is the chapter's own position, not id_partida, and the
                    ' percentage text goes into the formula column.
                    sql = "INSERT INTO Capitulos(codigo, nombre, importe, id, formula) VALUES('" & TextoSQL(codigo_cap) & "', '" & TextoSQL(textocorto) & "', '" & importe_cert & "', " & posicion.ToString & ", '" & porcentaje & "')"
                    cmd = New OleDbCommand(sql, informe_cnn)
                    cmd.ExecuteNonQuery()
                    ' Capítulos
                    If concepto_cap.contieneSubcapitulos() Then
                        ' En esta descomposición han de estar los hijos partidas y capítulos
                        descom_part = concepto_cap.Descomposicion()
                        ' Only children that are chapters produce rows; other children of the
                        ' chapter are passed over.
                        For j = 0 To descom_part.numeroHijos() - 1
                            idx = descom_part.data_view.Item(j).Item("idx")
                            partida = pmt.Partida(idx)
                            hijo = partida.GetDataLong("hijo")
                            concepto_part = pmt.Concepto(hijo)
                            codigo_part = concepto_part.GetDataCodigo()
                            ' Los subcapítulos han de ser capítulos detro del maestro.
                            If concepto_part.esCapitulo Then
                                textocorto = concepto_part.GetDataTextoCorto()
                                If solo_ultima_certificacion Then
                                    importe_cert = partida.GetDataImporteUC
                                Else
                                    importe_cert = partida.GetDataDecimal("imp_cert")
                                End If
                                ' Subchapters follow the same zero-amount filter as chapters,
                                ' linked to their parent through codigo_cap.
                                If con_nulos Or importe_cert <> 0 Then
                                    sql = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id) VALUES('" & TextoSQL(codigo_cap) & "', '" & TextoSQL(codigo_part) & "', '" & TextoSQL(textocorto) & "', '" & importe_cert & "', " & id_partida & ")"
                                    cmd = New OleDbCommand(sql, informe_cnn)
                                    cmd.ExecuteNonQuery()
                                    id_partida = id_partida + 1
                                End If
                            End If
                        Next j
                    Else
                        ' A chapter without subchapters gets exactly one row with an empty code
                        ' and text and importe '0'.
                        sql = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id) VALUES('" & TextoSQL(codigo_cap) & "', '', '', '0', " & id_partida & ")"
                        cmd = New OleDbCommand(sql, informe_cnn)
                        cmd.ExecuteNonQuery()
                        id_partida = id_partida + 1
                    End If
                End If ' If con_nulos Or importe_cert <> 0 then
            Next i

            ' Fills the bar to its maximum, matching the count given to IniciarBarraProgreso.
            frmMain.AsignarPorcentajeProgreso(capitulo_final - capitulo_inicial + 1)

            frmMain.txtInfo.Text = ""
            ' Lets the form repaint the cleared info text before the tables are loaded.
            My.Application.DoEvents()

            ' --------------------------previa-----------------------------

            informe_ds = New DataSet
            ' Each table is loaded into a DataTable of the same name, which the preview reads.
            informe_ds.Tables.Clear()

            sql = "SELECT * FROM Capitulos"
            cmd = New OleDbCommand(sql, informe_cnn)
            Dim adp = New OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "Capitulos")

            sql = "SELECT * FROM PartidasCapitulos"
            cmd = New OleDbCommand(sql, informe_cnn)
            adp = New OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "PartidasCapitulos")

            sql = "SELECT * FROM Coeficientes"
            cmd = New OleDbCommand(sql, informe_cnn)
            adp = New OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "Coeficientes")

            sql = "SELECT * FROM Firmas"
            cmd = New OleDbCommand(sql, informe_cnn)
            adp = New OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "Firmas")

            sql = "SELECT * FROM otrosDatos"
            cmd = New OleDbCommand(sql, informe_cnn)
            adp = New OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "otrosDatos")

            sql = "SELECT * FROM Preferencias"
            cmd = New OleDbCommand(sql, informe_cnn)
            adp = New OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "Preferencias")

            sql = "SELECT * FROM PreferenciasSP"
            cmd = New OleDbCommand(sql, informe_cnn)
            adp = New OleDbDataAdapter(cmd)
            adp.Fill(informe_ds, "PreferenciasSP")

            frmMain.DesactivarBarraProgreso()
            ' Runs only after all seven tables are in informe_ds.
            CargarVistaPrevia("RC")
            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            ' The error is not rethrown, so no preview opens, and rows already inserted stay in
            ' the report database.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_ResumenCertificaciones: " & ex.Message())
        End Try
    End Sub

End Module
