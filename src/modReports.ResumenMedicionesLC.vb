' Builds the data for a summary report of a budget's chapters. It reads headings, signatures,
' coefficients, texts and flags from the budget's extra data and from the user settings, and
' writes them as single rows into tables reached through informe_cnn. It then walks the chosen
' range of top-level chapters, adding one Capitulos row each with its share of the total, plus
' PartidasCapitulos rows for its subchapters or a single placeholder row. Finally it loads every
' table into a new informe_ds. RecuperarCabecerasLC fills module-level fields that the later
' inserts read. AgregarParametrosTexto binds values by position, so each call's value order must
' match its SQL placeholders.
Partial Module modReports
 

    ' The LC1 headings, title, flags and notes, read for its main part (CrearListadoConjunto1) and its summary.
    Private Sub RecuperarCabecerasLC()
        ' Each heading is cut to 100 characters with TLeft. The third heading falls back to the
        ' budget title when no NombreCabecera is stored.
        cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
        cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
        cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
        ' The "#Null#" marker blanks only the budget name; cabecera3 itself keeps the marker.
        If cabecera3 = "#Null#" Then
            nombre_presupuesto = ""
        Else
            nombre_presupuesto = cabecera3
        End If
        ' Each flag is true only when the stored text equals "SI". A missing key gives the "NO"
        ' default, which counts as off.
        con_porcentajes = (pmt.GetOtrosDatos("con_porcentajes", "NO") = "SI")
        con_nulos = (pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI")
        con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")
        con_imagen = (pmt.GetOtrosDatos("con_imagen", "NO") = "SI")
        ' Unlike the headings, the contract title is not truncated.
        titulo = pmt.GetOtrosDatos("titulo_contrata", "")
        ' The notes come from the user settings, not from the budget data.
        If GetSetting("NORNEDOR", "Variables", "con_nota_sup1", "NO") = "SI" Then
            nota_superior = GetSetting("NORNEDOR", "Variables", "NotaSuperior", "")
        Else
            nota_superior = ""
        End If
        If GetSetting("NORNEDOR", "Variables", "con_nota_inf1", "NO") = "SI" Then
            nota_inferior = GetSetting("NORNEDOR", "Variables", "Nota", "")
        Else
            nota_inferior = ""
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole load inside one Try. Any exception resets the progress bar and the cursor,
    ''' shows a generic message and logs the text. Rows already inserted stay in the report tables,
    ''' and informe_ds may be unfilled or partly filled.
    ''' </summary>
    Sub CargarListado_ResumenMedicionesLC()
        Try
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            'Recuperamos las cabeceras de pie y pagina, titulo y demas valores                                    
            RecuperarCabecerasLC()
            ' Signature lines are cut to 50 characters. At the Firmas insert below, the top lines
            ' become the left and right titles and the bottom lines become the names.
            pieIzqTop = TLeft(pmt.GetOtrosDatos("firmaITop", ""), 50)
            pieIzqBot = TLeft(pmt.GetOtrosDatos("firmaIBottom", ""), 50)
            pieDerTop = TLeft(pmt.GetOtrosDatos("firmaDTop", ""), 50)
            pieDerBot = TLeft(pmt.GetOtrosDatos("firmaDBottom", ""), 50)
            Dim textoGG, textoBI, textoBaja, textoIVA As String
            textoGG = pmt.GetOtrosDatos("textoGG", "Gastos generales")
            textoBI = pmt.GetOtrosDatos("textoBI", "Beneficio industrial")
            textoBaja = pmt.GetOtrosDatos("textoBaja", "Baja por adjudicación")
            textoIVA = pmt.GetOtrosDatos("textoIVA", "IVA de contrata")
            Dim GG, BI, IVA, BAJA As String
            ' Coefficients stay as strings with a "0" default. They are bound as text into
            ' Coeficientes with no numeric conversion or check.
            GG = pmt.GetOtrosDatos("GG", "0")
            BI = pmt.GetOtrosDatos("BI", "0")
            IVA = pmt.GetOtrosDatos("IVA", "0")
            BAJA = pmt.GetOtrosDatos("BAJA", "0")
            Dim HP, HDO, HDEO, IVAH As String
            HP = pmt.GetOtrosDatos("HP", "0")
            HDO = pmt.GetOtrosDatos("HDO", "0")
            HDEO = pmt.GetOtrosDatos("HDEO", "0")
            IVAH = pmt.GetOtrosDatos("IVAH", "0")

            Dim NP1, NP2, ND1, ND2 As String
            NP1 = pmt.GetOtrosDatos("NP1", "0")
            NP2 = pmt.GetOtrosDatos("NP2", "0")
            ND1 = pmt.GetOtrosDatos("ND1", "0")
            ND2 = pmt.GetOtrosDatos("ND2", "0")

            Dim nuevoPNP1, nuevoPNP2, nuevoPND1, nuevoPND2 As String
            ' These "nuevo" values default to empty, unlike NP1 to ND2. Their position in the
            ' Coeficientes call places them in the textoNP1 to textoND2 columns.
            nuevoPNP1 = pmt.GetOtrosDatos("factura.nuevo_porcentaje1", "")
            nuevoPNP2 = pmt.GetOtrosDatos("factura.nuevo_porcentaje2", "")
            nuevoPND1 = pmt.GetOtrosDatos("factura.nuevo_descuento1", "")
            nuevoPND2 = pmt.GetOtrosDatos("factura.nuevo_descuento2", "")

            Dim PNP1, PNP2, PND1, PND2 As String
            ' The "ambito" values go into the ambitoNP1 to ambitoND2 columns, also by position.
            PNP1 = pmt.GetOtrosDatos("factura.ambito_porcentaje1", "")
            PNP2 = pmt.GetOtrosDatos("factura.ambito_porcentaje2", "")
            PND1 = pmt.GetOtrosDatos("factura.ambito_descuento1", "")
            PND2 = pmt.GetOtrosDatos("factura.ambito_descuento2", "")


            ' The total in words and the subchapter option come from the user settings,
            ' not from the budget data.
            Dim total_en_letra_con_cabecera As String
            If GetSetting("NORNEDOR", "Variables", "con_total_letra1", "NO") = "SI" Then
                ' The total in words is upper-cased before storage. When the option is off it is
                ' an empty string, not a missing value.
                total_en_letra_con_cabecera = GetSetting("NORNEDOR", "Variables", "total_en_letra", "").ToUpper
            Else
                total_en_letra_con_cabecera = ""
            End If
            con_subcapitulos = (GetSetting("NORNEDOR", "Variables", "con_subcapitulos1", "NO") = "SI")

            ' Fin de las preferencias y otros datos

            ' En esta sección de programa hay comentarios de si somos conscientes
            ' o nó de posibles errores en el cálculo de valores en ellos, así
            ' como de posibles mejoras, con todo, el programa en esta sección es eficaz
            ' Sección 05: Creación del documento a imprimir.
            modReports.CrearInformeBase_ResumenComplejo()            
            Dim texto_sql As String
            ' The Boolean flags are joined into the SQL text, so they reach the statement as the
            ' words True or False. Preferencias turns page numbers on and dots off; PreferenciasSP
            ' does the opposite, and both share the same logo, percentage and image flags.
            texto_sql _
            = "INSERT INTO Preferencias(con_porcentajes, con_logo, con_numero_pagina, con_puntos, con_imagen) VALUES(" & con_porcentajes & ", " & con_logo & ", True, False, " & con_imagen & ")"
            Dim comando As New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            comando.ExecuteNonQuery()
            texto_sql _
            = "INSERT INTO PreferenciasSP(con_porcentajes, con_logo, con_numero_pagina, con_puntos, con_imagen) VALUES(" & con_porcentajes & ", " & con_logo & ", False, True, " & con_imagen & ")"
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            comando.ExecuteNonQuery()
            'Guardamos algunos datos, si no cabían en otro sitio para
            'que no tengan que repetirse en cada linea. 
            texto_sql = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, nota, notaSup, total_en_letra) " & _
                "VALUES(1, ?, ?, ?, ?, " & numero_pagina & ", ?, ?, ?, ?)"
            ' numListado is fixed at 1 and numero_pagina is joined into the SQL text. The eight
            ' bound values follow the column order, so nota receives nota_inferior and notaSup
            ' receives nota_superior.
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            AgregarParametrosTexto(comando, nombre_presupuesto, cabecera1, cabecera2, fecha, titulo, nota_inferior, nota_superior, total_en_letra_con_cabecera)
            comando.ExecuteNonQuery()

            'Guardamos los coeficientes, si no cabían en otro sitio para
            'que no tengan que repetirse en cada linea. 
            texto_sql = "INSERT INTO Coeficientes(gg, bi, iva, hp, hdo, hdeo, ivah, baja, ret, ded, np1, np2, nd1, nd2, ambitoNP1, ambitoNP2, ambitoND1, ambitoND2, textoNP1, textoNP2, textoND1, textoND2, tGG, tBI, tBaja, tIVA) " & _
            "VALUES(?, ?, ?, ?, ?, ?, ?, ?, '0', '0', ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
            ' ret and ded are literal '0'. The other 24 values bind strictly in column order, so
            ' adding a column means inserting its value at the same position in the call below.
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            AgregarParametrosTexto(comando, GG, BI, IVA, HP, HDO, HDEO, IVAH, BAJA, NP1, NP2, ND1, ND2, PNP1, PNP2, PND1, PND2, nuevoPNP1, nuevoPNP2, nuevoPND1, nuevoPND2, textoGG, textoBI, textoBaja, textoIVA)
            comando.ExecuteNonQuery()
            'Guardamos las firmas, si no cabían en otro sitio para
            'que no tengan que repetirse en cada linea. 
            texto_sql = "INSERT INTO Firmas(tituloI, tituloC, tituloD, nombreI, nombreC, nombreD) " & _
                        "VALUES(?, '', ?, ?, '', ?)"
            ' The centre title and name are literal empty strings, so only the four left and right
            ' values are bound.
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            AgregarParametrosTexto(comando, pieIzqTop, pieDerTop, pieIzqBot, pieDerBot)
            comando.ExecuteNonQuery()

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' recorremos el arbol para recopilar datos                               '
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Dim i As Integer 'contador de nodos
            Dim id_partida As Integer
            Dim catch_hijo As Long 'para recorrer las partidas de capitulos
            Dim codigo_capitulo As String
            Dim nombre_capitulo As String
            Dim codigo_partida As String
            Dim nombre_partida As String
            Dim importe_partida As Decimal
            Dim formula_partida As String
            Dim auxiliar1 As Decimal
            Dim auxiliar2 As Long 'para almacenar el idx
            Dim url As String
            Dim partida As clsPartida
            Dim incluir_capitulo As Boolean    ' para recorrer ciclos
            'Variables que intervienen:
            'auxiliar2: almacena el idx del concepto actual para utilizarlo posteriormente en el select        
            'id_partida es un auxiliar para obtener el valor de la posicion del concepto inicial
            Dim descompuesto As clsDescomposicion 'Desglose del concepto principal
            Dim descompuesto2 As clsDescomposicion 'Sub-desglose del concepto hijo principal
            Dim concepto As clsConcepto
            Dim super_hijo As Long
            Dim super_hijoP As clsConcepto
            Dim tot As Decimal
            ' The root concept's decomposition lists the top-level chapters. CalcularTotales runs
            ' before any of its rows are read.
            descompuesto = pmt.Concepto(0).Descomposicion
            descompuesto.CalcularTotales()
            ' Any tipo_listado other than "REAL" uses the tipo total and the imp_tipo amounts
            ' throughout.
            If tipo_listado = "REAL" Then
                tot = total_real
            Else
                tot = total_tipo
            End If
            ' Se inician variables para almacenar los subcapítulos y partidas
            Dim n As Long = 1 ' Guarda el número de la partida dentro del capítulo
            ' The bar gets one step per chapter in the range. Progress runs from 0 for the first
            ' chapter to count minus one, then is set to the full count after the loop.
            frmMain.IniciarBarraProgreso(capitulo_final - capitulo_inicial + 1)
            ' creamos, actualizamos y llenamos las tablas

            For i = capitulo_inicial - 1 To capitulo_final - 1 ' PORQUE El nodo raíz no es un concepto
                ' capitulo_inicial and capitulo_final are 1-based, so loop index i is the 0-based
                ' row in the root's view. For example, chapters 2 to 4 visit rows 1, 2 and 3.
                frmMain.AsignarPorcentajeProgreso(i - capitulo_inicial + 1)
                ' The row's idx selects the link record (partida). Its "hijo" value is the chapter
                ' concept, and its position picks the grid row.
                auxiliar2 = descompuesto.data_view.Item(i).Item("idx")
                partida = pmt.Partida(auxiliar2)
                catch_hijo = partida.GetDataLong("hijo")
                id_partida = partida.GetDataPosicion
                If tipo_seleccion = "SELECCION" Then
                    ' In SELECCION mode a chapter is included only if grid row id_partida + 1 is
                    ' selected. Every other mode includes every chapter in the range.
                    If frmGrid1.FlexGrid.Rows(id_partida + 1).Selected Then
                        incluir_capitulo = True
                    Else
                        incluir_capitulo = False
                    End If
                Else
                    incluir_capitulo = True
                End If
                If incluir_capitulo = True Then
                    concepto = pmt.Concepto(catch_hijo)
                    ' Se garda el valor en la matriz (Tabla) de Capitulos
                    codigo_capitulo = concepto.GetDataCodigo
                    nombre_capitulo = concepto.GetDataTextoCorto
                    If tipo_listado = "REAL" Then
                        importe_partida = partida.GetDataDecimal("imp_real")
                    Else
                        importe_partida = partida.GetDataDecimal("imp_tipo")
                    End If
                    ' A zero total gives an empty percentage, which avoids dividing by zero, and a
                    ' zero amount gives "0 %". Otherwise the share is rounded to 0 decimals, then
                    ' 1, then 2, stopping at the first non-zero result. For example, 1234 of
                    ' 500000 is 0.2468 %: 0 decimals gives 0, so 1 decimal gives " 0.2%".
                    If tot = 0 Then
                        formula_partida = ""
                    ElseIf importe_partida = 0 Then
                        formula_partida = "0 %"
                    Else
                        auxiliar1 = RoundDec(100 * (importe_partida / tot), 0)
                        If auxiliar1 = 0 Then
                            auxiliar1 = RoundDec(100 * (importe_partida / tot), 1)
                        End If
                        If auxiliar1 = 0 Then
                            auxiliar1 = RoundDec(100 * (importe_partida / tot), 2)
                        End If
                        formula_partida = " " & auxiliar1.ToString & "%"
                    End If
                    ' The amount is joined into the SQL as quoted text in the current culture's
                    ' number format, and id_partida as a bare number. Only the code, name and
                    ' formula are bound as parameters.
                    url = "INSERT INTO Capitulos(codigo, nombre, importe, id, formula) VALUES(?, ?, '" & importe_partida & "', " & id_partida & ", ?)"
                    comando = New System.Data.OleDb.OleDbCommand(url, informe_cnn)
                    AgregarParametrosTexto(comando, codigo_capitulo, nombre_capitulo, formula_partida)
                    comando.ExecuteNonQuery()
                    ' And evaluates both sides. The subchapter branch runs only when the option is
                    ' on and the concept reports subchapters; otherwise one placeholder row with
                    ' an empty partida and amount '0' is written for the chapter.
                    If con_subcapitulos = True And concepto.contieneSubcapitulos = True Then
                        descompuesto2 = concepto.Descomposicion
                        ' Only children that are chapters themselves are listed. Any other child
                        ' is skipped and does not advance n.
                        For p As Integer = 0 To descompuesto2.numeroHijos() - 1
                            auxiliar2 = descompuesto2.data_view.Item(p).Item("idx")
                            partida = pmt.Partida(auxiliar2)
                            super_hijo = partida.GetDataLong("hijo")
                            super_hijoP = pmt.Concepto(super_hijo)
                            If super_hijoP.esCapitulo Then
                                codigo_partida = super_hijoP.GetDataCodigo
                                nombre_partida = super_hijoP.GetDataTextoCorto
                                If tipo_listado = "REAL" Then
                                    importe_partida = partida.GetDataDecimal("imp_real")
                                Else
                                    importe_partida = partida.GetDataDecimal("imp_tipo")
                                End If
                                ' n is set to 1 once before the chapter loop and is never reset.
                                ' Ids therefore keep counting across all chapters; for example,
                                ' two chapters with 3 and 2 subchapters get ids 1 to 3 and 4 to 5.
                                url = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id) VALUES(?, ?, ?, '" & importe_partida & "', " & n & ")"
                                comando = New System.Data.OleDb.OleDbCommand(url, informe_cnn)
                                AgregarParametrosTexto(comando, codigo_capitulo, codigo_partida, nombre_partida)
                                comando.ExecuteNonQuery()  ' Esta línea añade la partida hija al informe.
                                n = n + 1    ' Incrementa la numeración de las partidas
                            End If
                        Next
                    Else
                        ' The placeholder row links the chapter code to PartidasCapitulos and
                        ' takes the next n like a real row.
                        url = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id) VALUES(?, '', '', '0', " & n & ")"
                        comando = New System.Data.OleDb.OleDbCommand(url, informe_cnn)
                        AgregarParametrosTexto(comando, codigo_capitulo)
                        comando.ExecuteNonQuery()  ' Esta línea añade la partida hija al informe.
                        n = n + 1
                    End If
                End If
                ' DoEvents lets the progress bar repaint and lets other UI events run while the
                ' load is still in progress.
                My.Application.DoEvents()
            Next
            frmMain.AsignarPorcentajeProgreso(capitulo_final - capitulo_inicial + 1)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            'generamos el Dataset para el informe que se va a crear
            informe_ds = New System.Data.DataSet
            Dim informe_da As System.Data.OleDb.OleDbDataAdapter
            informe_ds.Tables.Clear()

            ' Each table is filled into a DataTable named after its source table. The names in
            ' informe_ds therefore match the table names used here.
            texto_sql = "SELECT * FROM Capitulos"
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            informe_da = New System.Data.OleDb.OleDbDataAdapter(comando)
            informe_da.Fill(informe_ds, "Capitulos")
            texto_sql = "SELECT * FROM PartidasCapitulos"
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            informe_da = New System.Data.OleDb.OleDbDataAdapter(comando)
            informe_da.Fill(informe_ds, "PartidasCapitulos")
            texto_sql = "SELECT * FROM Coeficientes"
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            informe_da = New System.Data.OleDb.OleDbDataAdapter(comando)
            informe_da.Fill(informe_ds, "Coeficientes")

            texto_sql = "SELECT * FROM Firmas"
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            informe_da = New System.Data.OleDb.OleDbDataAdapter(comando)
            informe_da.Fill(informe_ds, "Firmas")

            texto_sql = "SELECT * FROM otrosDatos"
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            informe_da = New System.Data.OleDb.OleDbDataAdapter(comando)
            informe_da.Fill(informe_ds, "otrosDatos")

            texto_sql = "SELECT * FROM Preferencias"
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            informe_da = New System.Data.OleDb.OleDbDataAdapter(comando)
            informe_da.Fill(informe_ds, "Preferencias")

            texto_sql = "SELECT * FROM PreferenciasSP"
            comando = New System.Data.OleDb.OleDbCommand(texto_sql, informe_cnn)
            informe_da = New System.Data.OleDb.OleDbDataAdapter(comando)
            informe_da.Fill(informe_ds, "PreferenciasSP")

            ' The progress bar and cursor are reset only after every table has loaded; the Catch
            ' block repeats this for the failure path.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_ResumenMedicionesLC: " & ex.Message)
        End Try
    End Sub

    'Añade los valores de texto como parámetros posicionales (?) del comando
    Private Sub AgregarParametrosTexto(ByVal comando As System.Data.OleDb.OleDbCommand, ByVal ParamArray valores() As String)
        ' A Nothing value is stored as an empty string. OLE DB matches "?" parameters by the order
        ' they were added, not by name, so the order of valores must follow the placeholders.
        For Each valor As String In valores
            comando.Parameters.AddWithValue("?", If(valor, ""))
        Next
    End Sub
 
End Module
