' Builds and fills the Jet database behind the measurement report. CrearInformeBase_Mediciones
' runs first: it opens the module-level informe_cnn on the file at ruta_informe_base and creates
' the tables. CargarPartidasListado_Mediciones then walks a concept's decomposition recursively.
' It writes header rows for chapters and passes each item that clears the filters to
' AgregarPartidaListado_Mediciones. That method writes the item row and calls AgregarLineaMedicion
' once for each measurement line. The ByRef id counter links each PartidasCapitulos row to its
' LineasMedicion rows through padre, and module flags such as tipo_listado, formato_compacto,
' filtro_cc and con_nulos steer every step.
Option Strict Off
Option Explicit On
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb

Partial Module modReports

    '/////////////////////////////////////
    'VARS PARA INFORMES BASADOS EN BASES DE PRECIOS

    'ACCESO PARA CREAR INFORME


    '///////////////////////////////////
    'FUNCIONES PARA INFORMES BASES DE PRECIOS
    '///////////////////////////////////

    'create new mdb db based on template
    Private Sub CrearInformeBase_Mediciones()

        ' CrearInformeBase runs before the connection is opened, so anything it does to the file
        ' at ruta_informe_base is finished before the CREATE TABLE statements run.
        CrearInformeBase()

        'Creamos archivo de base de datos a partir de archivo base plantilla
        informe_cnn = New OleDbConnection
        ' The connection stays open in the module-level informe_cnn, and every insert in this file
        ' runs on it, so this method has to run before any of the loading methods.
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()
        '
        Dim StrSQL As String
        Dim TheCommand As OleDbCommand
        ' codigo is UNIQUE here, so a second row with the same chapter code is rejected by Jet.
        ' None of the methods below insert into this table.
        StrSQL = "CREATE TABLE Capitulos([codigo] TEXT(30) UNIQUE, [nombre] TEXT(100), [importe] DOUBLE, [id] LONG, [esUltimo] LOGICAL, [formula] TEXT(100))"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()
        '
        StrSQL = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), [capitulo] TEXT(30), [partida] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [textolargo] LONGTEXT, [cantidad] DOUBLE, [precio] DOUBLE, [importe] DOUBLE, [esCap] LOGICAL, [prof] LONG, [condiciones] TEXT(255), [formula] LONGTEXT, [id] LONG UNIQUE)"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()
        ' Jet index names only need to be unique within a table, so indice1 and indice2 can be
        ' used again for LineasMedicion below.
        StrSQL = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()
        StrSQL = "CREATE INDEX indice2 ON PartidasCapitulos(capitulo)"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()
        '
        StrSQL = "CREATE TABLE LineasMedicion([padre] LONG, [descripcion] TEXT(100), [ud] DOUBLE, [longitud] DOUBLE, [anchura] DOUBLE, [altura] DOUBLE, [parcial] DOUBLE, [id] LONG)"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()
        StrSQL = "CREATE INDEX indice1 ON LineasMedicion(padre)"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()
        StrSQL = "CREATE INDEX indice2 ON LineasMedicion(id)"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()
        '
        StrSQL = "CREATE TABLE Preferencias([con_codigos] LOGICAL, [con_textolargo] LOGICAL, [con_precios] LOGICAL, [con_lineas] LOGICAL, [con_cantidad] LOGICAL, [con_porcentajes] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_totales] LOGICAL, [colorR1] LONG, [colorG1] LONG, [colorB1] LONG, [colorR2] LONG, [colorG2] LONG, [colorB2] LONG, [colorR3] LONG, [colorG3] LONG, [colorB3] LONG, [colorR4] LONG, [colorG4] LONG, [colorB4] LONG)"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()
        StrSQL = "CREATE TABLE PreferenciasSP([con_codigos] LOGICAL, [con_textolargo] LOGICAL, [con_precios] LOGICAL, [con_lineas] LOGICAL, [con_cantidad] LOGICAL, [con_porcentajes] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL, [con_totales] LOGICAL, [colorR1] LONG, [colorG1] LONG, [colorB1] LONG, [colorR2] LONG, [colorG2] LONG, [colorB2] LONG, [colorR3] LONG, [colorG3] LONG, [colorB3] LONG, [colorR4] LONG, [colorG4] LONG, [colorB4] LONG)"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()
        '
        StrSQL = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100), [nota] LONGTEXT)"
        TheCommand = New OleDbCommand(StrSQL, informe_cnn)
        TheCommand.ExecuteNonQuery()

    End Sub

    'Cargar Capitulos Hijos
    Private Sub CargarPartidasListado_Mediciones(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, ByVal prof As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)

        ' Loads every child of capitulo_hijo in decomposition order. Chapters become header rows
        ' and recurse one level deeper; items go through the filters. id and sub_id are ByRef, so
        ' numbering continues across the recursion. capitulo_padre and pos_cap_padre are passed
        ' down unchanged, so nested rows keep the top-level values.
        Dim oCmd As OleDbCommand

        Dim descomp As clsDescomposicion
        Dim partida As clsPartida

        Dim codigo As String
        Dim secuenciaStr As String
        Dim id_linea As Long
        Dim pos_partida As Integer
        Dim m As Decimal

        Dim num_filas As Integer
        Dim texto_corto As String

        Dim filtro_tcc As String
        Dim filtro_ccc As String
        Dim filtro_ccc_int As Integer
        Dim un_cc As String
        Dim un_cg As Integer

        Dim a As Boolean

        'Cargamos la descompsición asociada al concepto
        Dim l As Long, f As Integer
        ' The decomposition's rows are read by index below. Their count sets both the loop bound
        ' and the progress step.
        descomp = pmt.Concepto(capitulo_hijo).Descomposicion()

        num_filas = descomp.numeroHijos()

        Dim n As Integer

        'Barra de progreso: dividimos porcentaje asignado en total de líneas
        Dim total_porcentaje As Integer
        total_porcentaje = fin_progreso - inicio_progreso

        Dim incremento As Decimal

        ' The share of the progress range is split evenly across the rows. For example, inicio 20,
        ' fin 60 and 8 rows give a step of 5. With no rows the step stays 0 and the loop does not
        ' run.
        If num_filas > 0 Then incremento = CDec(total_porcentaje) / num_filas


        filtro_tcc = pmt.GetOtrosDatos("filtroTCC", "")

        filtro_ccc = pmt.GetOtrosDatos("filtroCCC", "")

        ' Colour names map to the category colour numbers compared below. "Color" gives -1, which
        ' matches any nonzero colour. An empty or unlisted name leaves the value at 0, the same as
        ' "Blanco".
        If filtro_ccc <> "" Then
            Select Case filtro_ccc
                Case "Color"
                    filtro_ccc_int = -1
                Case "Blanco"
                    filtro_ccc_int = 0
                Case "Amarillo"
                    filtro_ccc_int = 1
                Case "Naranja"
                    filtro_ccc_int = 2
                Case "Rosa"
                    filtro_ccc_int = 3
                Case "Rojo"
                    filtro_ccc_int = 4
                Case "Verde"
                    filtro_ccc_int = 5
                Case "Azul"
                    filtro_ccc_int = 6
                Case "Cyan"
                    filtro_ccc_int = 7
                Case "Magenta"
                    filtro_ccc_int = 8
                Case "Marrón"
                    filtro_ccc_int = 9
                Case "Negro"
                    filtro_ccc_int = 10
            End Select
        End If

        For n = 0 To num_filas - 1

            Dim numero_progreso As Integer
            ' Row n gets inicio plus n steps, rounded down. With the numbers above, row 3 reports
            ' 35.
            numero_progreso = inicio_progreso + Floor(n * incremento)
            frmMain.AsignarPorcentajeProgreso(numero_progreso)

            ' The idx column of the view holds the key that pmt.Partida needs.
            l = CLng(descomp.data_view.Item(n).Item("idx"))

            partida = pmt.Partida(l)

            a = False

            'Código del concepto hijo
            id_linea = partida.GetDataLong("hijo")

            'Nos ubicamos en el Concepto adecuado
            Dim c As clsConcepto
            c = pmt.Concepto(id_linea)

            codigo = c.GetDataCodigo()
            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo

            ' With filtro_cc set, a chapter is written only if its decomposition passes the
            ' filter, and its amount is the filtered sum. Without it, the chapter is written when
            ' con_nulos or a price base allows zero amounts, or when its stored amount is nonzero.
            If c.esCapitulo Then

                a = False
                If filtro_cc Then
                    If c.Descomposicion.CumpleFiltro Then
                        If tipo_listado = "REAL" Then
                            m = c.Descomposicion.CalcularSumaFiltro("imp_real")
                        Else
                            m = c.Descomposicion.CalcularSumaFiltro("imp_tipo")
                        End If
                        a = True
                    End If
                Else
                    If con_nulos Or pmt.esBasePrecios Then
                        a = True
                    Else
                        If tipo_listado = "REAL" Then
                            a = partida.GetDataDecimal("imp_real") <> 0
                        Else
                            a = partida.GetDataDecimal("imp_tipo") <> 0 'imp_tipo
                        End If
                    End If

                    If tipo_listado = "REAL" Then
                        m = partida.GetDataDecimal("imp_real")
                    Else
                        m = partida.GetDataDecimal("imp_tipo")
                    End If

                End If

                If a Then

                    texto_corto = TLeft(c.GetDataTextoCorto(), 100)
                    Dim StrSQL As String
                    ' idCap '-' and ud 'tit' mark a chapter header. Text values go in as
                    ' positional parameters, and the amount, depth and id are placed directly into
                    ' the SQL text.
                    StrSQL = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importe, esCap, ud, prof, id) VALUES('-', ?, ?, ?, '" & m & "', True, 'tit', " & prof & ", " & id & ")"

                    oCmd = New OleDbCommand(StrSQL, informe_cnn)
                    oCmd.Parameters.AddWithValue("?", If(capitulo_padre, ""))
                    oCmd.Parameters.AddWithValue("?", If(codigo, ""))
                    oCmd.Parameters.AddWithValue("?", If(texto_corto, ""))
                    oCmd.ExecuteNonQuery()

                    'Línea (Sustituye a ud, longitud, anchura, altura)
                    If Not formato_compacto Then
                        ' In the full format the header also gets one zero-value line, so it has a
                        ' matching row in LineasMedicion.
                        StrSQL = "INSERT INTO LineasMedicion(padre, parcial, id) VALUES (" & id & ", 0, 1)"
                        oCmd = New OleDbCommand(StrSQL, informe_cnn)
                        oCmd.ExecuteNonQuery()
                    End If

                    ' id moves past the header before recursing, so the children are numbered
                    ' after it. The value left after recursion becomes the id of the closing row.
                    id = id + 1

                    Dim numero_progreso2 As Integer
                    ' The child call gets this row's slice of the progress range. For row 3 of the
                    ' example, that is 35 to 40.
                    numero_progreso2 = inicio_progreso + Floor(((n + 1)) * incremento)
                    ' Depth grows by one, and sub_id and id are shared ByRef. Example: header 10,
                    ' two children 11 and 12, then the closing row gets 13 and the loop moves on
                    ' to 14.
                    CargarPartidasListado_Mediciones(capitulo_padre, codigo, pos_cap_padre, sub_id, prof + 1, id, numero_progreso, numero_progreso2)

                    If Not formato_compacto Then 'AÑADIMOS MARCA DE FIN DE CAPÍTULO
                        'cargar en informe la partida
                        StrSQL = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importe, esCap, ud, prof, id) VALUES('-', ?, ?, ?, '" & m & "', True, 'tot', " & prof & ", " & id & ")"
                        oCmd = New OleDbCommand(StrSQL, informe_cnn)
                        oCmd.Parameters.AddWithValue("?", If(capitulo_padre, ""))
                        oCmd.Parameters.AddWithValue("?", If(codigo, ""))
                        oCmd.Parameters.AddWithValue("?", If(texto_corto, ""))
                        oCmd.ExecuteNonQuery()

                        StrSQL = "INSERT INTO LineasMedicion(padre, parcial, id) VALUES (" & id & ", 0, 1)"
                        oCmd = New OleDbCommand(StrSQL, informe_cnn)
                        oCmd.ExecuteNonQuery()
                    End If

                End If

            Else

                ' In selection mode an item is kept only if its grid row is selected. The grid row
                ' is the item's stored position plus one.
                If tipo_seleccion = "SELECCION_PARTIDAS" Then 'IGUAL QUE OPCIÓN SELECCIONADOS PARA "INFORMES DE MEDICIÓN"
                    pos_partida = partida.GetDataPosicion() + 1
                    a = frmGrid1.FlexGrid.Rows(pos_partida).Selected
                Else
                    ' Outside selection mode, the same zero rule as for chapters applies, but it
                    ' tests the quantity (cant_*) instead of the amount.
                    If con_nulos Or pmt.esBasePrecios Then
                        a = True
                    Else
                        If tipo_listado = "REAL" Then
                            a = partida.GetDataDecimal("cant_real") <> 0
                        Else
                            a = partida.GetDataDecimal("cant_tipo") <> 0
                        End If
                    End If
                End If

                ' A concept code containing "@" is written as a 'tit' header row with no closing
                ' row. It skips the category filter, is never passed to
                ' AgregarPartidaListado_Mediciones, and does not advance sub_id.
                If codigo.Contains("@") Then
                    a = False
                    If tipo_listado = "REAL" Then m = partida.GetDataDecimal("imp_real") Else m = partida.GetDataDecimal("imp_tipo")
                    texto_corto = c.GetDataTextoCorto()
                    Dim StrSQL As String
                    StrSQL = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importe, esCap, ud, prof, id) VALUES('-', ?, ?, ?, '" & m & "', True, 'tit', " & prof & ", " & id & ")"

                    oCmd = New OleDbCommand(StrSQL, informe_cnn)
                    oCmd.Parameters.AddWithValue("?", If(capitulo_padre, ""))
                    oCmd.Parameters.AddWithValue("?", If(codigo, ""))
                    oCmd.Parameters.AddWithValue("?", If(texto_corto, ""))
                    oCmd.ExecuteNonQuery()

                    'Línea (Sustituye a ud, longitud, anchura, altura)
                    If Not formato_compacto Then
                        StrSQL = "INSERT INTO LineasMedicion(padre, parcial, id) VALUES (" & id & ", 0, 1)"
                        oCmd = New OleDbCommand(StrSQL, informe_cnn)
                        oCmd.ExecuteNonQuery()
                    End If

                    id = id + 1
                Else

                    If a Then
                        ' The category filter uses the cc/cg pair named by filtroCC (cc1 to cc4).
                        ' If filtroCC names none of them, a stays False. The text must match
                        ' exactly, or be "(cualquier texto)" with a non-empty value. The colour
                        ' must match, or be -1 with a nonzero value.
                        If filtro_cc Then

                            a = False
                            If pmt.GetOtrosDatos("filtroCC", "") = "cc1" Then
                                un_cc = partida.GetDataString("cc1")
                                un_cg = partida.GetDataInteger("cg1")

                                'Si el campo codigo de categoría es el que se busca...
                                If (un_cc = filtro_tcc Or (filtro_tcc = "(cualquier texto)" And un_cc <> "")) And (un_cg = filtro_ccc_int Or (filtro_ccc_int = -1 And un_cg <> 0)) Then
                                    a = True
                                End If
                            End If

                            If pmt.GetOtrosDatos("filtroCC", "") = "cc2" Then
                                un_cc = partida.GetDataString("cc2")
                                un_cg = partida.GetDataInteger("cg2")
                                If (un_cc = filtro_tcc Or (filtro_tcc = "(cualquier texto)" And un_cc <> "")) And (un_cg = filtro_ccc_int Or (filtro_ccc_int = -1 And un_cg <> 0)) Then a = True
                            End If

                            If pmt.GetOtrosDatos("filtroCC", "") = "cc3" Then
                                un_cc = partida.GetDataString("cc3")
                                un_cg = partida.GetDataInteger("cg3")
                                If (un_cc = filtro_tcc Or (filtro_tcc = "(cualquier texto)" And un_cc <> "")) And (un_cg = filtro_ccc_int Or (filtro_ccc_int = -1 And un_cg <> 0)) Then a = True
                            End If

                            If pmt.GetOtrosDatos("filtroCC", "") = "cc4" Then
                                un_cc = partida.GetDataString("cc4")
                                un_cg = partida.GetDataInteger("cg4")
                                If (un_cc = filtro_tcc Or (filtro_tcc = "(cualquier texto)" And un_cc <> "")) And (un_cg = filtro_ccc_int Or (filtro_ccc_int = -1 And un_cg <> 0)) Then a = True
                            End If

                        End If

                        If a Then AgregarPartidaListado_Mediciones(partida, capitulo_padre, capitulo_hijo, pos_cap_padre, sub_id, prof, id)
                    End If
                    ' sub_id counts every item that is not an "@" code, whether or not it was
                    ' written. The generated index numbers can therefore skip values.
                    sub_id = sub_id + 1
                End If
            End If

            ' id advances once per row even when nothing was written, so the ids of written rows
            ' stay unique. DoEvents lets the progress bar and txtInfo repaint during long loads.
            id += 1
            My.Application.DoEvents()


        Next 'Partida

    End Sub

    ''' <summary>
    ''' Writes one item row to PartidasCapitulos under id, then its measurement lines with padre =
    ''' id. id is ByVal, so advancing the counter is left to the caller.
    ''' </summary>
    Private Sub AgregarPartidaListado_Mediciones(ByRef partida As clsPartida, ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByVal sub_id As Integer, ByVal prof As Integer, ByVal id As Long)

        Dim cantidad As Decimal
        Dim GG As Decimal = 0.0
        Dim BI As Decimal = 0.0
        Dim BAJA As Decimal = 0.0

        Dim oCmd As OleDbCommand

        Dim id_codigo As String
        Dim codigo As String
        Dim unidades As String
        Dim textocorto As String
        Dim textolargo As String
        Dim observaciones As String
        Dim id_linea As Long
        Dim importancia As String 'Indica si es complmentaria, opcional, etc
        Dim secuenciaStr As String

        Dim obj_concepto As clsConcepto

        Dim precio As Decimal
        Dim importe As Decimal
        Dim esCap As Boolean
        Dim ud As String

        Dim StrSQL As String

        Dim k As Integer
        Dim codigo_padre As String

        'Obtenemos valores
        If indices_por_codigo Then
            codigo_padre = capitulo_hijo & "." & Format3N(sub_id.ToString)
        Else
            codigo_padre = pos_cap_padre.ToString & "." & Format3N(sub_id.ToString)
        End If

        id_linea = partida.GetDataLong("hijo")
        obj_concepto = pmt.Concepto(id_linea)

        codigo = obj_concepto.GetDataCodigo()
        If Not con_codigo Then
            codigo = codigo_padre
            codigo_padre = "." 'para que no aparezcn con un 1 al principio...
        End If

        unidades = obj_concepto.GetDataUnidades()
        ' Double quotes are removed, and the short text is cut to the 100 characters that its
        ' column holds.
        textocorto = obj_concepto.GetDataTextoCorto().Replace("""", "")
        If textocorto.Length > 100 Then textocorto = textocorto.Substring(0, 100)
        textolargo = obj_concepto.GetDataTextoLargo().Replace("""", "")

        'OBTENEMOS CONDICIONES PARTIDA
        If con_observaciones Then
            ' Non-empty notes get a "- " prefix unless they already start with "-". For example,
            ' "ver plano" becomes "- ver plano".
            observaciones = partida.GetDataString("notas").Replace("""", "")
            If (observaciones <> "" And Not observaciones.StartsWith("-")) Then observaciones = "- " & observaciones
        Else
            observaciones = ""
        End If

        ' Importance is coded only for a price base: "Alta" gives 2, "Media" gives 1, and any
        ' other value gives 0. Otherwise it stays empty.
        If pmt.esBasePrecios Then
            Dim importancia_frm As String
            importancia_frm = obj_concepto.GetDataImportancia()

            If importancia_frm = "Alta" Then
                importancia = "2"
            ElseIf importancia_frm = "Media" Then
                importancia = "1"
            Else
                importancia = "0"
            End If
        Else
            importancia = ""
        End If 'solo cuando es base de precios


        'listado adecuado
        If tipo_listado = "REAL" Then
            cantidad = partida.GetDataDecimal("cant_real")
            importe = partida.GetDataDecimal("imp_real")
        Else
            cantidad = partida.GetDataDecimal("cant_tipo")
            importe = partida.GetDataDecimal("imp_tipo")
        End If

        ' The price comes from the concept, while quantity and amount come from the item for the
        ' selected listing type.
        precio = obj_concepto.GetDataPrecio()

        If add_gg_bi Then

            GG = TDec(pmt.GetOtrosDatos("GG", ""))
            BI = TDec(pmt.GetOtrosDatos("BI", ""))
            BAJA = TDec(pmt.GetOtrosDatos("BAJA", ""))

            ' GG and BI are added as a markup, then BAJA is taken off, and the result is rounded
            ' to 2 decimals. Example: 50 with GG 13, BI 6 and BAJA 10 gives 50 × 1.19 = 59.5, then
            ' × 0.90 = 53.55. Only the price changes; the quantity and amount keep their stored
            ' values.
            precio = RoundDec(precio * (100 + GG + BI) / 100 * (100 - BAJA) / 100, 2)

        End If

        'cargar en informe la partida
        StrSQL = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, cantidad, precio, importe, esCap, ud, prof, id, condiciones, formula) VALUES(?, ?, ?, ?, ?, '" & cantidad & "', '" & precio & "', '" & importe & "', False, ?, " & prof & ", " & id & ", ?, ?)"

        oCmd = New OleDbCommand(StrSQL, informe_cnn)
        oCmd.Parameters.AddWithValue("?", If(codigo_padre, ""))
        oCmd.Parameters.AddWithValue("?", If(capitulo_padre, ""))
        oCmd.Parameters.AddWithValue("?", If(codigo, ""))
        oCmd.Parameters.AddWithValue("?", If(textocorto, ""))
        oCmd.Parameters.AddWithValue("?", If(textolargo, ""))
        oCmd.Parameters.AddWithValue("?", If(unidades, ""))
        oCmd.Parameters.AddWithValue("?", If(importancia, ""))
        oCmd.Parameters.AddWithValue("?", If(observaciones, ""))
        oCmd.ExecuteNonQuery()


        ' TIPO listings and the compact format get a single '<->' placeholder line instead of real
        ' measurements. REAL items with no lines get the same placeholder.
        If tipo_listado = "TIPO" Or formato_compacto Then
            StrSQL = "INSERT INTO LineasMedicion(padre, descripcion, parcial, id) VALUES (" & id & ", '<->', 0, 1)"
            oCmd = New OleDbCommand(StrSQL, informe_cnn)
            oCmd.ExecuteNonQuery()
        Else

            Dim lineas_medicion As clsLineasMedicion
            lineas_medicion = partida.LineasMedicion

            If lineas_medicion.numeroLineas = 0 Then

                StrSQL = "INSERT INTO LineasMedicion(padre, descripcion, parcial, id) VALUES (" & id & ", '<->', 0, 1)"
                oCmd = New OleDbCommand(StrSQL, informe_cnn)
                oCmd.ExecuteNonQuery()

            Else
                'Agregamos las lineas de medición
                Dim i As Integer

                For i = 0 To lineas_medicion.numeroLineas - 1
                    Dim id_linea_m As Long
                    ' The idx column of the view holds the key that pmt.LineaM needs to load line
                    ' i.
                    id_linea_m = CLng(lineas_medicion.data_view.Item(i).Item("idx"))
                    AgregarLineaMedicion(id, id_linea_m)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies one stored measurement line into LineasMedicion under padre. The row's id is the
    ''' line's stored position, and the description has single quotes turned into periods and is cut
    ''' to 100 characters.
    ''' </summary>
    Private Sub AgregarLineaMedicion(ByVal padre As Long, ByVal id_linea As Long)
        Dim descripcion As String
        Dim unidades As Decimal
        Dim longitud As Decimal
        Dim anchura As Decimal
        Dim altura As Decimal
        Dim parcial As Decimal
        Dim obj_linea As clsLineaM
        obj_linea = pmt.LineaM(id_linea)

        descripcion = obj_linea.GetDataString("descripcion").Replace("'", ".")
        unidades = obj_linea.GetDataDecimal("ud")
        longitud = obj_linea.GetDataDecimal("longitud")
        anchura = obj_linea.GetDataDecimal("anchura")
        altura = obj_linea.GetDataDecimal("altura")
        parcial = obj_linea.GetDataDecimal("parcial")

        Dim num_linea As Integer

        num_linea = obj_linea.GetDataInteger("posicion")

        descripcion = TLeft(descripcion, 100)

        Dim StrSQL As String
        ' Only the description is passed as a parameter. The numeric values are placed into the
        ' SQL text as quoted strings for the DOUBLE columns.
        StrSQL = "INSERT INTO LineasMedicion(padre, descripcion, ud, longitud, anchura, altura, parcial, id) VALUES (" & padre & ", ?, '" & unidades & "', '" & longitud & "', '" & anchura & "', '" & altura & "', '" & parcial & "', " & num_linea & ")"
        Dim oCmd As OleDbCommand
        oCmd = New OleDbCommand(StrSQL, informe_cnn)
        oCmd.Parameters.AddWithValue("?", If(descripcion, ""))
        oCmd.ExecuteNonQuery()
    End Sub


End Module
