Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Data.OleDb
Imports System.Xml
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing

Partial Module modReports

    ''' <summary>
    ''' Carga el listado resumen de mediciones por capítulos y, si se pide, con sus subcapítulos.
    ''' Antes de cargar el listado se cargan las preferencias y parámetros del informe
    ''' en la base de datos.
    ''' </summary>
    Public Sub CargarListado_ResumenMediciones()

        ' comando and adapter are replaced for every statement, and each command runs on
        ' informe_cnn, which CrearInformeBase_ResumenComplejo opens before the first insert.
        Dim comando As OleDb.OleDbCommand
        Dim instruccion As String

        Dim capitulo_actual As clsConcepto
        Dim subcapitulo_actual As clsConcepto
        Dim d_actual As clsDescomposicion
        Dim d_subcap_actual As clsDescomposicion


        ' ud_obra serves only as the running id of PartidasCapitulos rows, not as a quantity.
        Dim ud_obra As Long
        Dim precio_hp As String
        Dim precio_hdo As String
        Dim precio_hdeo As String
        Dim contador As String
        Dim id As Long
        Dim id_hijo As Long
        Dim comentario As String
        Dim cantidad As Decimal
        Dim i As Integer
        Dim h As Integer
        ' codigo, nombre, porc, comentario and contador first carry the GG, BI, IVA, BAJA and IVAH
        ' settings for the Coeficientes insert. The chapter loop then overwrites them, so that
        ' insert must stay before the loop.
        Dim codigo As String
        Dim nombre As String
        Dim porc As String
        Dim porc_act As Decimal
        Dim p_actual As clsPartida
        Dim codigo_hijo As String
        Dim posicion As Integer
        Dim estado As Boolean
        Dim textoGG As String
        Dim textoBI As String
        Dim textoBaja As String
        Dim textoIVA As String
        Dim coef_np1 As String
        Dim coef_np2 As String
        Dim coef_nd1 As String
        Dim coef_nd2 As String
        Dim coef_np1_A As String
        Dim coef_np2_A As String
        Dim coef_nd1_A As String
        Dim coef_nd2_A As String
        Dim coef_np1_D As String
        Dim coef_np2_D As String
        Dim coef_nd1_D As String
        Dim coef_nd2_D As String
        Dim adapter As OleDb.OleDbDataAdapter
        Dim nota_letra As String
        Dim total_actual As Decimal

        ' Any exception from here to the preview, such as a failed insert, a bad page number or a
        ' missing grid row, ends in the single Catch below. No partial report is shown.
        Try
            ' The progress bar and wait cursor switched on here are switched off both on success
            ' and in the Catch, so each exit path has to keep both resets.
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' Se cargan las variables del informe
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            ' Unlike the other two header lines, cabecera3 takes pmt.titulo as its second argument
            ' when NombreCabecera gives nothing else.
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha", "")
            ' CInt throws on text that is not a number, so a bad "pagina" value sends control to
            ' the Catch and no report is produced.
            numero_pagina = CInt(pmt.GetOtrosDatos("pagina", "1"))

            ' "#Null#" in NombreCabecera means the budget name is left empty.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If

            ' Each flag is True only when the stored text equals "SI". The "NO" default and any
            ' other text give False.
            con_porcentajes = pmt.GetOtrosDatos("con_porcentajes", "NO") = "SI"
            con_nulos = pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI"
            con_logo = pmt.GetOtrosDatos("con_logo", "NO") = "SI"
            con_imagen = pmt.GetOtrosDatos("con_imagen", "NO") = "SI"

            titulo = pmt.GetOtrosDatos("titulo_contrata", "")
            pieIzqTop = TLeft(pmt.GetOtrosDatos("firmaITop", ""), 50)
            pieIzqBot = TLeft(pmt.GetOtrosDatos("firmaIBottom", ""), 50)
            pieDerTop = TLeft(pmt.GetOtrosDatos("firmaDTop", ""), 50)
            pieDerBot = TLeft(pmt.GetOtrosDatos("firmaDBottom", ""), 50)

            ' These four texts become the tGG, tBI, tBaja and tIVA columns, with Spanish labels as
            ' defaults.
            textoGG = pmt.GetOtrosDatos("textoGG", "Gastos generales")
            textoBI = pmt.GetOtrosDatos("textoBI", "Beneficio industrial")
            textoBaja = pmt.GetOtrosDatos("textoBaja", "Baja por adjudicación")
            textoIVA = pmt.GetOtrosDatos("textoIVA", "IVA de contrata")

            codigo = pmt.GetOtrosDatos("GG", "0")
            nombre = pmt.GetOtrosDatos("BI", "0")
            porc = pmt.GetOtrosDatos("IVA", "0")
            comentario = pmt.GetOtrosDatos("BAJA", "0")
            precio_hp = pmt.GetOtrosDatos("HP", "0")
            precio_hdo = pmt.GetOtrosDatos("HDO", "0")
            precio_hdeo = pmt.GetOtrosDatos("HDEO", "0")
            ' IVAH travels in contador and lands in the ivah column. All coefficients stay as
            ' text, matching the TEXT columns of Coeficientes.
            contador = pmt.GetOtrosDatos("IVAH", "0")
            coef_np1 = pmt.GetOtrosDatos("NP1", "0")
            coef_np2 = pmt.GetOtrosDatos("NP2", "0")
            coef_nd1 = pmt.GetOtrosDatos("ND1", "0")
            coef_nd2 = pmt.GetOtrosDatos("ND2", "0")

            ' The "nuevo" settings go to the textoNP1..textoND2 columns and default to empty text.
            coef_np1_D = pmt.GetOtrosDatos("factura.nuevo_porcentaje1", "")
            coef_np2_D = pmt.GetOtrosDatos("factura.nuevo_porcentaje2", "")
            coef_nd1_D = pmt.GetOtrosDatos("factura.nuevo_descuento1", "")
            coef_nd2_D = pmt.GetOtrosDatos("factura.nuevo_descuento2", "")

            ' The "ambito" settings go to the ambitoNP1..ambitoND2 columns.
            coef_np1_A = pmt.GetOtrosDatos("factura.ambito_porcentaje1", "")
            coef_np2_A = pmt.GetOtrosDatos("factura.ambito_porcentaje2", "")
            coef_nd1_A = pmt.GetOtrosDatos("factura.ambito_descuento1", "")
            coef_nd2_A = pmt.GetOtrosDatos("factura.ambito_descuento2", "")


            ' The notes and the total in words come from the registry and are used only when their
            ' flag is "SI". The total in words is upper-cased.
            nota_superior = If(GetSetting("NORNEDOR", "Variables", "con_nota_sup1", "NO") = "SI", GetSetting("NORNEDOR", "Variables", "NotaSuperior", ""), "")
            nota_inferior = If(GetSetting("NORNEDOR", "Variables", "con_nota_inf1", "NO") = "SI", GetSetting("NORNEDOR", "Variables", "Nota", ""), "")
            ' Unlike the two notes, the total in words is read only when con_total_letra1 is "SI",
            ' and is upper-cased before the insert.
            nota_letra = If(GetSetting("NORNEDOR", "Variables", "con_total_letra1", "NO") = "SI", GetSetting("NORNEDOR", "Variables", "total_en_letra", "").ToUpper, "")


            ' ¿Se imprimen los subcapítulos?
            con_subcapitulos = GetSetting("NORNEDOR", "Variables", "con_subcapitulos1", "NO") = "SI"


            ' This creates the temporary database and opens informe_cnn, which every insert below
            ' needs.
            CrearInformeBase_ResumenComplejo()

            ' Preferencias
            instruccion = "INSERT INTO Preferencias(con_porcentajes, con_logo, con_numero_pagina, con_puntos, con_imagen) VALUES(" & con_porcentajes & ", " & con_logo & ", True, False, " & con_imagen & ")"
            ' The Boolean flags are concatenated into the SQL, so they appear as True or False
            ' literals, which the LOGICAL columns accept.
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            comando.ExecuteNonQuery()

            ' PreferenciasSP stores the opposite page-number and dots choices from Preferencias:
            ' False and True instead of True and False. The porcentajes, logo and imagen flags are
            ' the same in both.
            instruccion = "INSERT INTO PreferenciasSP(con_porcentajes, con_logo, con_numero_pagina, con_puntos, con_imagen) VALUES(" & con_porcentajes & ", " & con_logo & ", False, True, " & con_imagen & ")"
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            comando.ExecuteNonQuery()

            ' Logo
            If con_logo Then
                ' With imgLogoAll set to "SI" one logo path from the registry serves every budget.
                ' Otherwise the budget's own imagenLogo path is used.
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If
                If Not ExisteArchivo(ruta_logo) Then
                    ' The fallback looks in the attachments folder under "\0\" with the stored
                    ' image file name.
                    ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
                End If
                ' When no logo is found, the temporary copy is deleted so that a logo from an
                ' earlier report does not stay at that path.
                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = ""
                    EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
                Else
                    ' The report reads the logo from the fixed temporary path, so the found file
                    ' is copied there rather than referenced in place.
                    CopiarArchivo(ruta_logo, "C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
                End If
            Else
                ruta_logo = ""
                EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
            End If

            ' Otros Datos
            instruccion = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, nota, notaSup, total_en_letra) VALUES(1, ?, ?, ?, ?, " & numero_pagina & ", ?, ?, ?, ?)"
            ' The eight ? placeholders are filled in order. The nota column receives
            ' nota_inferior, notaSup receives nota_superior, and pagina is concatenated as a
            ' number.
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            AgregarParametroTexto(comando, nombre_presupuesto)
            AgregarParametroTexto(comando, cabecera1)
            AgregarParametroTexto(comando, cabecera2)
            AgregarParametroTexto(comando, fecha)
            AgregarParametroTexto(comando, titulo)
            AgregarParametroTexto(comando, nota_inferior)
            AgregarParametroTexto(comando, nota_superior)
            AgregarParametroTexto(comando, nota_letra)
            comando.ExecuteNonQuery()

            ' Coeficientes: GG, BI, IVA, hoja de pedidos, baja
            instruccion = "INSERT INTO Coeficientes(gg, bi, iva, hp, hdo, hdeo, ivah, baja, ret, ded, np1, np2, nd1, nd2, ambitoNP1, ambitoNP2, ambitoND1, ambitoND2, textoNP1, textoNP2, textoND1, textoND2, tGG, tBI, tBaja, tIVA) VALUES(?, ?, ?, ?, ?, ?, ?, ?, '0', '0', ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
            ' OleDb binds ? by position, so the 24 calls below must follow the column order.
            ' np1..nd2 come first, then the ambito columns from the _A values, then the texto
            ' columns from the _D values, then the four labels.
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            AgregarParametroTexto(comando, codigo)
            AgregarParametroTexto(comando, nombre)
            AgregarParametroTexto(comando, porc)
            AgregarParametroTexto(comando, precio_hp)
            AgregarParametroTexto(comando, precio_hdo)
            AgregarParametroTexto(comando, precio_hdeo)
            AgregarParametroTexto(comando, contador)
            AgregarParametroTexto(comando, comentario)
            AgregarParametroTexto(comando, coef_np1)
            AgregarParametroTexto(comando, coef_np2)
            AgregarParametroTexto(comando, coef_nd1)
            AgregarParametroTexto(comando, coef_nd2)
            AgregarParametroTexto(comando, coef_np1_A)
            AgregarParametroTexto(comando, coef_np2_A)
            AgregarParametroTexto(comando, coef_nd1_A)
            AgregarParametroTexto(comando, coef_nd2_A)
            AgregarParametroTexto(comando, coef_np1_D)
            AgregarParametroTexto(comando, coef_np2_D)
            AgregarParametroTexto(comando, coef_nd1_D)
            AgregarParametroTexto(comando, coef_nd2_D)
            AgregarParametroTexto(comando, textoGG)
            AgregarParametroTexto(comando, textoBI)
            AgregarParametroTexto(comando, textoBaja)
            AgregarParametroTexto(comando, textoIVA)
            comando.ExecuteNonQuery()


            ' Firmas
            instruccion = "INSERT INTO Firmas(tituloI, tituloC, tituloD, nombreI, nombreC, nombreD) VALUES(?, '', ?, ?, '', ?)"
            ' Only the left and right signature blocks are filled. tituloC and nombreC are empty
            ' literals. Top lines go to the titulo columns and bottom lines to the nombre columns.
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            AgregarParametroTexto(comando, pieIzqTop)
            AgregarParametroTexto(comando, pieDerTop)
            AgregarParametroTexto(comando, pieIzqBot)
            AgregarParametroTexto(comando, pieDerBot)
            comando.ExecuteNonQuery()

            ' Capitulos
            d_actual = pmt.Concepto(0).Descomposicion()
            ' Totals are calculated on the top-level decomposition before its rows and amounts are
            ' read in the loop below.
            d_actual.CalcularTotales()

            ' Any value of tipo_listado other than "REAL" selects the "tipo" figures. The same
            ' test picks imp_real or imp_tipo for every chapter and subchapter, so the percentages
            ' and amounts agree.
            If tipo_listado = "REAL" Then
                total_actual = total_real
            Else
                total_actual = total_tipo
            End If

            ' ud_obra starts at 1 and is never reset. For example, chapter A with two subchapters
            ' gives ids 1 and 2, and a following chapter B without subchapters gives placeholder
            ' id 3.
            ud_obra = 1
            ' The progress maximum is the number of chapters in the requested range, so chapters
            ' 3..5 give a maximum of 3.
            frmMain.IniciarBarraProgreso(capitulo_final - capitulo_inicial + 1)
            ' capitulo_inicial and capitulo_final count from 1, while data_view counts from 0. For
            ' chapters 3..5, i runs 2..4 and progress runs 0..2 out of 3.
            For i = capitulo_inicial - 1 To capitulo_final - 1
                frmMain.AsignarPorcentajeProgreso(i - capitulo_inicial + 1)

                ' Each row of the top decomposition gives a partida id through "idx". The
                ' partida's "hijo" value is the concept id of the chapter itself.
                id = d_actual.data_view.Item(i).Item("idx")
                p_actual = pmt.Partida(id)
                id_hijo = p_actual.GetDataLong("hijo")
                ' posicion is both the grid lookup key and the id stored with the chapter, so the
                ' report's chapter ids follow grid positions.
                posicion = p_actual.GetDataPosicion
                ' In "SELECCION" mode only chapters whose grid row is selected are listed. Every
                ' other mode lists every chapter in the range.
                If tipo_seleccion = "SELECCION" Then
                    ' The grid row is one past the item's position.
                    estado = frmGrid1.FlexGrid.Rows(posicion + 1).Selected
                Else
                    estado = True
                End If
                ' A chapter that is not selected writes neither its own row nor any subchapter or
                ' placeholder row, but progress still advances for it.
                If estado Then
                    capitulo_actual = pmt.Concepto(id_hijo)
                    ' From here on codigo holds the chapter code. The subchapter branch below
                    ' reads it as the parent code.
                    codigo = capitulo_actual.GetDataCodigo
                    nombre = capitulo_actual.GetDataTextoCorto
                    If tipo_listado = "REAL" Then
                        cantidad = p_actual.GetDataDecimal("imp_real")
                    Else
                        cantidad = p_actual.GetDataDecimal("imp_tipo")
                    End If

                    ' A zero total leaves the percentage blank, because Decimal division by zero
                    ' throws.
                    If total_actual = 0 Then
                        ' An empty porc leaves the formula column blank for every chapter whenever
                        ' the total is zero.
                        porc = ""
                    ElseIf cantidad = 0 Then
                        porc = "0 %"
                    Else
                        ' The percentage is rounded to 0 decimals. If that gives 0, it tries 1 and
                        ' then 2 decimals, so small chapters do not show as 0. For example, 600 of
                        ' 200000 is 0.3: 0 decimals gives 0, and 1 decimal gives " 0.3%". Below
                        ' 0.005 it stays 0. ToString uses the current culture's decimal separator.
                        porc_act = RoundDec(100 * (cantidad / total_actual), 0)
                        If porc_act = 0 Then
                            porc_act = RoundDec(100 * (cantidad / total_actual), 1)
                        End If
                        If porc_act = 0 Then
                            porc_act = RoundDec(100 * (cantidad / total_actual), 2)
                        End If

                        ' A leading space is prepended. For example, 50000 of 200000 rounds to 25
                        ' at 0 decimals and gives " 25%".
                        porc = " " & porc_act.ToString & "%"
                    End If
                    ' codigo is UNIQUE in Capitulos, so a repeated chapter code makes the insert
                    ' throw and aborts the whole report. id takes the grid position.
                    instruccion = "INSERT INTO Capitulos(codigo, nombre, importe, id, formula) VALUES(?, ?, ?, " & posicion & ", ?)"
                    comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
                    AgregarParametroTexto(comando, codigo)
                    AgregarParametroTexto(comando, nombre)
                    ' The amount goes in as Double to match the DOUBLE column.
                    comando.Parameters.AddWithValue("@importe", CDbl(cantidad))
                    AgregarParametroTexto(comando, porc)
                    comando.ExecuteNonQuery()

                    ' Subcapitulos en este capitulo
                    If con_subcapitulos And capitulo_actual.contieneSubcapitulos Then
                        ' The subchapters are taken from the chapter concept's own decomposition,
                        ' not from the top-level one used by the outer loop.
                        d_subcap_actual = capitulo_actual.Descomposicion()
                        ' With numeroHijos at 0 the loop does not run, and no subchapter or
                        ' placeholder row is written for that chapter.
                        For h = 0 To d_subcap_actual.numeroHijos - 1
                            id = d_subcap_actual.data_view.Item(h).Item("idx")
                            p_actual = pmt.Partida(id)
                            id_hijo = p_actual.GetDataLong("hijo")
                            subcapitulo_actual = pmt.Concepto(id_hijo)

                            ' Children that are not chapters are skipped without using an id, so
                            ' ud_obra stays gap-free.
                            If subcapitulo_actual.esCapitulo Then
                                codigo_hijo = subcapitulo_actual.GetDataCodigo
                                nombre = subcapitulo_actual.GetDataTextoCorto
                                If tipo_listado = "REAL" Then
                                    cantidad = p_actual.GetDataDecimal("imp_real")
                                Else
                                    cantidad = p_actual.GetDataDecimal("imp_tipo")
                                End If
                                ' id is UNIQUE in PartidasCapitulos. ud_obra starts at 1 and rises
                                ' with every row across all chapters, never per chapter.
                                instruccion = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id) VALUES(?, ?, ?, ?, " & ud_obra & ")"
                                comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
                                ' codigo still holds the parent chapter's code here, because the
                                ' subchapter's code goes into codigo_hijo. This column links the
                                ' row to its chapter.
                                AgregarParametroTexto(comando, codigo)
                                AgregarParametroTexto(comando, codigo_hijo)
                                AgregarParametroTexto(comando, nombre)
                                ' As with Capitulos, the subchapter amount is passed as Double.
                                comando.Parameters.AddWithValue("@importe", CDbl(cantidad))
                                comando.ExecuteNonQuery()
                                ud_obra = ud_obra + 1
                            End If
                        Next
                    Else
                        ' When subchapters are off, or the chapter has none, one placeholder row
                        ' with an empty partida is written under the chapter code.
                        instruccion = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id) VALUES(?, '', '', '0', " & ud_obra & ")"
                        ' The placeholder has an empty partida and textocorto and an importe of 0,
                        ' so the chapter still has one PartidasCapitulos row.
                        comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
                        AgregarParametroTexto(comando, codigo)
                        comando.ExecuteNonQuery()
                        ud_obra = ud_obra + 1
                    End If
                End If
                ' DoEvents lets the progress bar repaint during long loops.
                My.Application.DoEvents()
            Next
            ' Progress is set to its maximum once all chapters are processed, even if some were
            ' skipped as unselected.
            frmMain.AsignarPorcentajeProgreso(capitulo_final - capitulo_inicial + 1)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            ' Se cargan todas las tablas en el DataSet
            informe_ds = New System.Data.DataSet
            ' Each Fill below names its DataTable after the source table, so the written XML holds
            ' every table of the temporary database under its own name.
            informe_ds.Tables.Clear()

            instruccion = "SELECT * FROM Capitulos"
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(comando)
            ' Capitulos is loaded only after all inserts have run on informe_cnn, so the DataSet
            ' reflects the finished data.
            adapter.Fill(informe_ds, "Capitulos")

            instruccion = "SELECT * FROM PartidasCapitulos"
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "PartidasCapitulos")

            instruccion = "SELECT * FROM Coeficientes"
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "Coeficientes")

            instruccion = "SELECT * FROM Firmas"
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "Firmas")

            instruccion = "SELECT * FROM otrosDatos"
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "otrosDatos")

            instruccion = "SELECT * FROM Preferencias"
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "Preferencias")

            instruccion = "SELECT * FROM PreferenciasSP"
            comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "PreferenciasSP")

            ' The schema is written with the data so the column types survive in the XML.
            informe_ds.WriteXml(ruta_informe_base + ".xml", XmlWriteMode.WriteSchema)


            ' The progress bar is hidden before the preview opens, while the wait cursor stays
            ' until the preview call returns.
            frmMain.DesactivarBarraProgreso()

            ' The preview opens only after the XML is written.
            CargarVistaPrevia("RM")

            ' The cursor is restored only after CargarVistaPrevia returns without throwing. An
            ' exception from the preview goes through the Catch.
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            ' ex.Message alone is logged, prefixed with the module and method name, while the user
            ' sees a fixed Spanish message.
            AddLog("modReports.CargarListado_ResumenMediciones: " & ex.Message)
        End Try
    End Sub

    Private Sub AgregarParametroTexto(ByVal comando As OleDb.OleDbCommand, ByVal valor As String)
        ' A Nothing string is sent as empty text rather than as a database null.
        comando.Parameters.AddWithValue("@p" & comando.Parameters.Count, If(valor, ""))
    End Sub

    ''' <summary>
    ''' CrearInformeBase runs before the connection is opened on ruta_informe_base. The Jet 4.0
    ''' provider is only available to 32-bit processes.
    ''' </summary>
    Private Sub CrearInformeBase_ResumenComplejo()
        ' CrearInformeBase runs first, and the same ruta_informe_base is later reused with ".xml"
        ' appended for the DataSet file.
        CrearInformeBase()

        Dim instruccion As String
        Dim comando As OleDb.OleDbCommand

        informe_cnn = New OleDb.OleDbConnection
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        ' informe_cnn is a module-level connection, and CargarListado_ResumenMediciones issues
        ' every insert and select through it after this Open.
        informe_cnn.Open()

        ' nombre and formula are TEXT(100). The formula column holds the percentage text built in
        ' the chapter loop.
        instruccion = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, [nombre] TEXT(100), [importe] DOUBLE, [id] LONG, [formula] TEXT(100))"
        comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
        comando.ExecuteNonQuery()

        ' capitulo links each row to a Capitulos code, while partida holds a subchapter code or
        ' stays empty in a placeholder row.
        instruccion = "CREATE TABLE PartidasCapitulos([capitulo] TEXT(15), [partida] TEXT(30), [textocorto] TEXT(100), [importe] DOUBLE, [id] LONG UNIQUE)"
        comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
        comando.ExecuteNonQuery()

        ' The index on capitulo serves lookups of a chapter's rows.
        instruccion = "CREATE INDEX indice1 ON PartidasCapitulos(capitulo)"
        comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
        comando.ExecuteNonQuery()

        ' ret and ded are always written as '0'.
        instruccion = "CREATE TABLE Coeficientes([gg] TEXT(10), [bi] TEXT(10), [iva] TEXT(10), [hp] TEXT(10), [hdo] TEXT(10), [hdeo] TEXT(10), [ivah] TEXT(10), [baja] TEXT(10), [ret] TEXT(10), [ded] TEXT(50), [textoNP1] TEXT(100), [textoNP2] TEXT(100), [ambitoNP1] TEXT(10), [ambitoNP2] TEXT(10), [np1] TEXT(10), [np2] TEXT(10), [textoND1] TEXT(100), [textoND2] TEXT(100), [ambitoND1] TEXT(10), [ambitoND2] TEXT(10), [nd1] TEXT(10), [nd2] TEXT(10), [tGG] TEXT(100), [tBI] TEXT(100), [tBaja] TEXT(100), [tIVA] TEXT(100))"
        comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
        comando.ExecuteNonQuery()

        instruccion = "CREATE TABLE Firmas([tituloI] TEXT(100), [tituloC] TEXT(100), [tituloD] TEXT(100), [nombreI] TEXT(100), [nombreC] TEXT(100), [nombreD] TEXT(100))"
        comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
        comando.ExecuteNonQuery()

        ' Both preference tables share one layout, and each receives exactly one row per report.
        instruccion = "CREATE TABLE Preferencias([con_porcentajes] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_puntos] LOGICAL, [con_imagen] LOGICAL)"
        comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
        comando.ExecuteNonQuery()

        instruccion = "CREATE TABLE PreferenciasSP([con_porcentajes] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_puntos] LOGICAL, [con_imagen] LOGICAL)"
        comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
        comando.ExecuteNonQuery()

        ' porcentaje is not in the insert, so it stays null.
        instruccion = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(150), [cab1] TEXT(150), [cab2] TEXT(150), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100), [nota] LONGTEXT, [notaSup] LONGTEXT, [porcentaje] TEXT(50), [total_en_letra] TEXT(255))"
        ' numListado is always written as 1, and nota and notaSup are LONGTEXT so notes longer
        ' than 255 characters fit.
        comando = New OleDb.OleDbCommand(instruccion, informe_cnn)
        comando.ExecuteNonQuery()

    End Sub

End Module
