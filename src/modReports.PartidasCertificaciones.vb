' Writes a certification listing of the budget tree held in pmt into the report tables
' PartidasCapitulos and LineasMedicion over informe_cnn. CargarPartidasListado_Certificaciones
' walks a chapter's decomposition and calls itself for sub-chapters. Each chosen chapter gets a
' 'tit' row before its subtree and, unless formato_compacto, a 'tot' row after it. Each
' non-chapter item is checked for selection and the optional cc/cg filter, then
' AgregarPartidaListado_Certificaciones writes its row and
' AgregarLineaCertificacion_Certificaciones writes its measurement lines. The calls share the
' ByRef id and sub_id counters, module-level flags such as solo_ultima_certificacion, con_nulos
' and filtro_cc, and a progress range that is split among children.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Module modReports


    ''' <summary>
    ''' Recursive walk over the children of capitulo_hijo, nested at depth prof, reporting progress
    ''' between inicio_progreso and fin_progreso; id and sub_id are ByRef, so numbers used inside a
    ''' sub-chapter carry on in the caller and rows keep one running id sequence.
    ''' </summary>
    Private Sub CargarPartidasListado_Certificaciones(ByVal capitulo_padre As String, _
                                                      ByVal capitulo_hijo As String, _
                                                      ByVal pos_cap_padre As Long, _
                                                      ByRef sub_id As Integer, _
                                                      ByVal prof As Integer, _
                                                      ByRef id As Long, _
                                                      ByVal inicio_progreso As Integer, _
                                                      ByVal fin_progreso As Integer)


        Dim num_partidas As Integer

        Dim incremento As Decimal

        Dim partida As clsPartida
        Dim concepto As clsConcepto
        Dim descomposicion As clsDescomposicion

        ' The decomposition's data_view is read by position i below, so row order in the report
        ' follows the order of this view.
        descomposicion = pmt.Concepto(capitulo_hijo).Descomposicion()

        num_partidas = descomposicion.numeroHijos()

        Dim rango_progreso As Integer = fin_progreso - inicio_progreso

        ' With no children the loop does not run and incremento stays 0, so nothing is divided by
        ' zero.
        If num_partidas > 0 Then
            incremento = CDec(rango_progreso) / num_partidas
        End If

        Dim cmm As OleDbCommand
        Dim sql As String

        Dim idx_elegido As Long
        Dim codigo_hijo As String

        Dim imp_real As Decimal
        Dim imp_cert As Decimal

        Dim i As Integer

        Dim cap_num_real_cert As Int32

        Dim porcen_tot_fin As Integer
        Dim porcen_tot_ini As Integer

        Dim filtro_tipo As Integer ' -1, 0, 1, 2, etc. => (color, blanco, amarillo, etc.) 

        Dim texto_cc As String
        Dim filtro_CG As Integer
        Dim texto As String

        ' Text to match against the chosen cc field; the special value "(cualquier texto)" accepts
        ' any non-empty text.
        texto = pmt.GetOtrosDatos("filtroTCC", "")

        ' An empty or unrecognised colour leaves filtro_tipo at its default 0, so the colour test
        ' then only accepts cg = 0, the same as "Blanco".
        Select Case pmt.GetOtrosDatos("filtroCCC", "")
            Case "" : GoTo fin_select

            Case "Color" : filtro_tipo = -1
            Case "Blanco" : filtro_tipo = 0
            Case "Amarillo" : filtro_tipo = 1
            Case "Naranja" : filtro_tipo = 2
            Case "Rosa" : filtro_tipo = 3
            Case "Rojo" : filtro_tipo = 4
            Case "Verde" : filtro_tipo = 5
            Case "Azul" : filtro_tipo = 6
            Case "Cyan" : filtro_tipo = 7
            Case "Magenta" : filtro_tipo = 8
            Case "Marrón" : filtro_tipo = 9
            Case "Negro" : filtro_tipo = 10

        End Select

fin_select:

        For i = 0 To num_partidas - 1

            ' Progress is split evenly among children, e.g. range 0..100 with 3 children gives
            ' incremento 33.33 and starts of 0, 33 and 66.
            porcen_tot_ini = inicio_progreso + Floor(i * incremento)
            frmMain.AsignarPorcentajeProgreso(porcen_tot_ini)


            Dim pos_partida As Long
            ' The "idx" column holds the partida position in pmt; its "hijo" value then points to
            ' the concept that is the child.
            pos_partida = descomposicion.data_view.Item(i).Item("idx")

            partida = pmt.Partida(pos_partida)

            Dim variable_elegida As Boolean
            variable_elegida = False

            idx_elegido = partida.GetDataLong("hijo")

            concepto = pmt.Concepto(idx_elegido)


            codigo_hijo = concepto.GetDataCodigo()

            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo_hijo

            ' Chapters and items are handled on separate paths: chapters produce header/total rows
            ' and recurse, items produce detail rows.
            If concepto.esCapitulo() Then

                variable_elegida = False

                ' A chapter is listed when con_nulos is set or its certified amount is non-zero;
                ' with filtro_cc its decomposition must also pass CumpleFiltro.
                If con_nulos Or (partida.GetDataDecimal("imp_cert") <> 0) Then
                    variable_elegida = True
                End If

                If filtro_cc Then
                    If concepto.Descomposicion.CumpleFiltro = False Then
                        variable_elegida = False
                    End If
                End If

                If variable_elegida Then

                    Dim texto_corto As String
                    texto_corto = concepto.GetDataTextoCorto()

                    ' With filtro_cc the chapter totals come from filtered sums of its
                    ' decomposition, so they cover only the children that pass the filter.
                    If filtro_cc Then
                        imp_real = concepto.Descomposicion.CalcularSumaFiltro("imp_real")
                        If solo_ultima_certificacion Then
                            imp_cert = partida.GetDataImporteUC()
                        Else
                            imp_cert = concepto.Descomposicion.CalcularSumaFiltro("imp_cert")
                        End If
                    Else
                        imp_real = partida.GetDataDecimal("imp_real")
                        If solo_ultima_certificacion Then
                            imp_cert = partida.GetDataImporteUC()
                        Else
                            imp_cert = partida.GetDataDecimal("imp_cert")
                        End If
                    End If

                    Dim porcentaje As String

                    ' Percentage goes into the formula column as text: "" when imp_real is 0, "0%"
                    ' when nothing is certified, otherwise rounded, e.g. 250 of 1000 gives "25%".
                    If imp_real = 0 Then
                        porcentaje = ""
                    ElseIf imp_cert = 0 Then
                        porcentaje = "0%"
                    Else
                        porcentaje = RoundDec(100 * (imp_cert / imp_real), 0).ToString() & "%"
                    End If

                    ' Numbers are concatenated into the SQL while texts go as "?" parameters;
                    ' OleDb binds these by position, so the AgregarParametro calls must follow the
                    ' order of the "?" marks.
                    sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importe, esCap, ud, prof, id, formula) " & _
                          "VALUES('-', ?, ?, " & _
                                "?, '" & CStr(imp_cert) & "', True, 'tit', " & prof & ", " & id & ", ?)"

                    cmm = New OleDbCommand(sql, informe_cnn)
                    AgregarParametro(cmm, capitulo_padre)
                    AgregarParametro(cmm, codigo_hijo)
                    AgregarParametro(cmm, texto_corto)
                    AgregarParametro(cmm, porcentaje)
                    cmm.ExecuteNonQuery()

                    ' Full format pairs each chapter row with an empty measurement line whose
                    ' padre is this row's id.
                    If Not formato_compacto Then
                        sql = "INSERT INTO LineasMedicion(padre, parcial, id) VALUES (" & id & ", 0, 1)"
                        cmm = New OleDbCommand(sql, informe_cnn)
                        cmm.ExecuteNonQuery()
                    End If

                    ' The title row takes this id; the children start at the next one.
                    id += 1

                    porcen_tot_fin = inicio_progreso + Floor((i + 1) * incremento)

                    ' The child gets the progress slice from its own start to the start of the
                    ' next sibling and depth prof + 1; id comes back advanced past every row of
                    ' the subtree.
                    CargarPartidasListado_Certificaciones(capitulo_padre, codigo_hijo, _
                                                          pos_cap_padre, _
                                                          sub_id, _
                                                          prof + 1, _
                                                          id, _
                                                          porcen_tot_ini, porcen_tot_fin)

                    ' The total row is written after the recursion, so its id follows all
                    ' descendant rows; it repeats the chapter amount with ud 'tot'.
                    If Not formato_compacto Then
                        sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importe, esCap, ud, prof, id) " & _
                              "VALUES('-', ?, ?, " & _
                                    "?, '" & CStr(imp_cert) & "', True, 'tot', " & prof & ", " & id & ")"

                        cmm = New OleDbCommand(sql, informe_cnn)
                        AgregarParametro(cmm, capitulo_padre)
                        AgregarParametro(cmm, codigo_hijo)
                        AgregarParametro(cmm, texto_corto)
                        cmm.ExecuteNonQuery()

                        sql = "INSERT INTO LineasMedicion(padre, parcial, id) VALUES (" & id & ", 0, 1)"
                        cmm = New OleDbCommand(sql, informe_cnn)
                        cmm.ExecuteNonQuery()
                    End If

                End If

            Else
                ' PARTIDA

                If tipo_seleccion = "SELECCION_PARTIDAS" Then
                    ' Manual selection reads the grid row at the partida position plus one, so the
                    ' grid rows and partida positions must stay aligned with that offset.
                    Dim pos_linea As Integer = partida.GetDataPosicion() + 1
                    variable_elegida = frmGrid1.FlexGrid.Rows(pos_linea).Selected

                Else

                    ' Outside manual selection an item is kept when con_nulos is set or its
                    ' certified quantity is non-zero; in last-certification mode its "modificado"
                    ' value must also equal num_cert.
                    If con_nulos Or (partida.GetDataDecimal("cant_cert") <> 0) Then
                        If solo_ultima_certificacion Then
                            cap_num_real_cert = partida.GetDataInteger("modificado")
                            If cap_num_real_cert = num_cert Then
                                ' En el caso de solo última certificación, la partida sólo está si fue modificada en dicha última certificación
                                variable_elegida = True
                            End If
                        Else
                            variable_elegida = True
                        End If
                    End If

                End If

                If variable_elegida Then

                    ' With filtro_cc an item passes only if filtroCC names one of cc1..cc4; any
                    ' other value rejects every item.
                    If filtro_cc Then
                        variable_elegida = False

                        If pmt.GetOtrosDatos("filtroCC", "") = "cc1" Then
                            texto_cc = partida.GetDataString("cc1")
                            filtro_CG = partida.GetDataInteger("cg1")
                            ' And binds tighter than Or, so the text passes if it equals texto, or
                            ' if texto is "(cualquier texto)" and the field is non-empty; the
                            ' colour passes if equal, or for "Color" (-1) when cg is non-zero,
                            ' e.g. cg 3 passes and cg 0 fails.
                            If (texto_cc = texto Or (texto = "(cualquier texto)") And (texto_cc <> "")) _
                                    And (filtro_CG = filtro_tipo Or ((filtro_tipo = -1) And (filtro_CG <> 0))) Then variable_elegida = True
                        End If

                        If pmt.GetOtrosDatos("filtroCC", "") = "cc2" Then
                            texto_cc = partida.GetDataString("cc2")
                            filtro_CG = partida.GetDataInteger("cg2")
                            If (texto_cc = texto Or (texto = "(cualquier texto)") And (texto_cc <> "")) _
                                    And (filtro_CG = filtro_tipo Or ((filtro_tipo = -1) And (filtro_CG <> 0))) Then variable_elegida = True
                        End If

                        If pmt.GetOtrosDatos("filtroCC", "") = "cc3" Then
                            texto_cc = partida.GetDataString("cc3")
                            filtro_CG = partida.GetDataInteger("cg3")
                            If (texto_cc = texto Or (texto = "(cualquier texto)") And (texto_cc <> "")) _
                                    And (filtro_CG = filtro_tipo Or ((filtro_tipo = -1) And (filtro_CG <> 0))) Then variable_elegida = True
                        End If

                        If pmt.GetOtrosDatos("filtroCC", "") = "cc4" Then
                            texto_cc = partida.GetDataString("cc4")
                            filtro_CG = partida.GetDataInteger("cg4")
                            If (texto_cc = texto Or (texto = "(cualquier texto)") And (texto_cc <> "")) _
                                    And (filtro_CG = filtro_tipo Or ((filtro_tipo = -1) And (filtro_CG <> 0))) Then variable_elegida = True
                        End If

                    End If


                    If variable_elegida Then

                        AgregarPartidaListado_Certificaciones(partida, _
                                                              capitulo_padre, capitulo_hijo, _
                                                              pos_cap_padre, _
                                                              sub_id, prof, id)

                    End If

                End If

                ' sub_id counts every non-chapter item, chosen or not, so item numbers keep gaps
                ' where items were skipped.
                sub_id += 1


            End If

            ' Every child advances id even when it writes no row, so ids grow across skipped
            ' children too.
            id += 1

        Next i

    End Sub


    ''' <summary>
    ''' Writes one detail row for a chosen item plus its measurement lines; id_fin uses the chapter
    ''' code or the parent position, followed by Format3N of sub_id.
    ''' </summary>
    Private Sub AgregarPartidaListado_Certificaciones(ByRef partida As clsPartida, _
                                                      ByVal capitulo_padre As String, _
                                                      ByVal capitulo_hijo As String, _
                                                      ByVal pos_cap_padre As Long, _
                                                      ByVal sub_id As Integer, _
                                                      ByVal prof As Integer, _
                                                      ByVal id As Long)


        Dim id_fin As String
        If indices_por_codigo Then
            id_fin = capitulo_hijo & "." & Format3N(sub_id.ToString)
        Else
            id_fin = pos_cap_padre.ToString & "." & Format3N(sub_id.ToString)
        End If


        Dim pos_partida As Long = partida.GetDataLong("hijo")
        Dim concepto As clsConcepto = pmt.Concepto(pos_partida)

        Dim partida_codigo As String
        partida_codigo = concepto.GetDataCodigo()

        Dim unidades As String = concepto.GetDataUnidades()

        Dim texto_corto As String = concepto.GetDataTextoCorto()
        ' Short text and line descriptions are cut to 100 characters before insertion.
        If texto_corto.Length > 100 Then texto_corto = texto_corto.Substring(0, 100)
        Dim texto_largo As String = concepto.GetDataTextoLargo()

        Dim cant_cert As Decimal
        Dim imp_real As Decimal
        Dim imp_cert As Decimal

        Dim condiciones As String

        imp_real = partida.GetDataDecimal("imp_real")
        ' In last-certification mode quantity and amount come from the last-certification getters,
        ' while imp_real stays the full real amount used for the percentage.
        If solo_ultima_certificacion Then
            cant_cert = partida.GetDataCantidadUC()
            imp_cert = partida.GetDataImporteUC()
        Else
            cant_cert = partida.GetDataDecimal("cant_cert")
            imp_cert = partida.GetDataDecimal("imp_cert")
        End If

        Dim porcentaje As String

        If imp_real = 0 Then
            porcentaje = ""
        ElseIf imp_cert = 0 Then
            porcentaje = "0%"
        Else
            porcentaje = RoundDec(100 * (imp_cert / imp_real), 0).ToString() & "%"
        End If

        ' With con_cantidades the real quantity is shown in brackets, e.g. 12.5 is written as "(
        ' 12.50 )".
        If con_cantidades Then
            Dim cantidad_real As Decimal = partida.GetDataDecimal("cant_real")
            condiciones = "( " & Format(cantidad_real, "0.00") & " )"
        Else
            condiciones = ""
        End If

        Dim cmm As OleDbCommand
        Dim sql As String

        Dim precio As Decimal

        precio = concepto.GetDataPrecio

        sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, cantidad, precio, importe, esCap, ud, prof, id, condiciones, formula) " & _
              "VALUES(?, ?, " & _
                    "?, ?, ?, '" & _
                    CStr(cant_cert) & "', '" & CStr(precio) & "', '" & CStr(imp_cert) & "', False, " & _
                    "?, " & prof & ", " & id & ", " & _
                    "?, ?)"

        cmm = New OleDbCommand(sql, informe_cnn)
        AgregarParametro(cmm, id_fin)
        AgregarParametro(cmm, capitulo_padre)
        AgregarParametro(cmm, partida_codigo)
        AgregarParametro(cmm, texto_corto)
        AgregarParametro(cmm, texto_largo)
        AgregarParametro(cmm, unidades)
        AgregarParametro(cmm, condiciones)
        AgregarParametro(cmm, porcentaje)
        cmm.ExecuteNonQuery()

        ' Añadir las líneas auxiliares de medición
        Dim lineasCertificacion As clsLineasCertificacion = partida.LineasCertificacion()

        ' An item with no lines, or any item in compact format, gets one placeholder line with
        ' description '<->' and id 1, so it still has a measurement line under it.
        If lineasCertificacion.numeroLineas = 0 Or formato_compacto Then
            sql = "INSERT INTO LineasMedicion(padre, descripcion, parcial, id) VALUES (" & id & ", '<->', 0, 1)"
            cmm = New OleDbCommand(sql, informe_cnn)
            cmm.ExecuteNonQuery()
        Else

            Dim i As Integer
            Dim pos_linea As Long

            For i = 0 To lineasCertificacion.numeroLineas() - 1

                pos_linea = lineasCertificacion.data_view.Item(i).Item("idx")
                AgregarLineaCertificacion_Certificaciones(id, pos_linea)

            Next i

        End If

    End Sub


    ''' <summary>
    ''' Writes one measurement line under the row with id padre; its id is the line position from
    ''' GetDataPosicion.
    ''' </summary>
    Private Sub AgregarLineaCertificacion_Certificaciones(ByVal padre As Long, ByVal id_linea As Long)

        Dim linea As clsLineaC = pmt.LineaC(id_linea)

        Dim cap_num_real_cert As Integer

        ' In last-certification mode lines not changed in certification num_cert are skipped, so
        ' an item can end up with no line rows at all.
        If solo_ultima_certificacion Then
            cap_num_real_cert = linea.GetDataInteger("modificado")
            If cap_num_real_cert <> num_cert Then Return
        End If

        Dim desc As String
        Dim ud As Decimal
        Dim longitud As Decimal
        Dim anchura As Decimal
        Dim altura As Decimal
        Dim parcial As Decimal
        Dim posicion As Integer

        desc = linea.GetDataString("descripcion")
        ud = linea.GetDataDecimal("ud")
        longitud = linea.GetDataDecimal("longitud")
        anchura = linea.GetDataDecimal("anchura")
        altura = linea.GetDataDecimal("altura")
        parcial = linea.GetDataDecimal("parcial")
        posicion = linea.GetDataPosicion()

        If desc.Length > 100 Then desc = desc.Substring(0, 100)

        Dim cmm As OleDbCommand
        Dim sql As String

        ' Only the description is a parameter; the numeric fields are inserted as quoted text.
        sql = "INSERT INTO LineasMedicion(padre, descripcion, ud, longitud, anchura, altura, parcial, id) " & _
              "VALUES (" & padre & ", ?, '" & _
                ud & "', '" & longitud & "', '" & anchura & "', '" & altura & "', '" & parcial & "', " & posicion & ")"

        cmm = New OleDbCommand(sql, informe_cnn)
        AgregarParametro(cmm, desc)
        cmm.ExecuteNonQuery()

    End Sub


    ''' <summary>
    ''' Adds one positional parameter; the name "?" does not matter to OleDb, and Nothing is sent as
    ''' an empty string.
    ''' </summary>
    Private Sub AgregarParametro(ByVal cmm As OleDbCommand, ByVal valor As String)

        cmm.Parameters.AddWithValue("?", If(valor, ""))

    End Sub

End Module
