' Builds priced instance items from parametric references, keeps rounding precision and
' indirect-cost lines in step with prices, and moves attachment and note data into their tables.
' The two generators create a new concept and ask the BDC_* functions for its children, factors,
' yields, price and texts. They generate missing children recursively and link each child through
' a new partida. The decimal counts loaded by CargarNumeroDecimales (decDRS, decDI, decDES, decDC)
' drive all rounding here, so they must be loaded before any generation or price update. Edits
' through the shared dataset are committed with UpdateDataSet and usually emptied with
' ClearDataSet afterwards, so the next fill starts from current database rows.
Option Strict Off
Option Explicit On

Partial Public Class clsPMTv8

#Region "Variables globales"
#End Region


#Region "Generar Partida"

    '-------------------------------------------------------------
    ' GenerarInstanciaPrecioParametricoDLL
    '-------------------------------------------------------------
    Public Sub GenerarInstanciaPrecioParametricoDLL(ByVal referencia As String, ByVal parametros As String)
        ' Any exception during generation is caught and only logged, so callers get no error
        ' signal, and concepts or partidas created before the failure stay in the tables.
        Try
            Dim padre As Long
            Dim hijo As Long
            Dim padre_g As clsConcepto
            Dim hijo_g As clsConcepto = Nothing
            Dim padre_referencia As clsConcepto
            Dim nuevaPartida As clsPartida
            Dim cod_hijo As String
            Dim factor As Decimal
            Dim rend As Decimal
            Dim precioUD As Decimal
            Dim c_referencia As String
            Dim padre_codigoCI As Long
            Dim importe As Decimal
            Dim precio_hijo As Decimal
            Dim orden As Integer
            Dim resumen As String
            Dim texto As String
            Dim unidades As String
            Dim numeroHijos As Integer

            ' The reference concept is looked up first; its units fill in the instance's units
            ' when the parametric description gives none.
            padre_referencia = Concepto(referencia)
            padre = padre_referencia.GetDataLong("idx")
            ' The instance code is the first six characters of the reference followed by the
            ' parameters, e.g. reference "ABC123$" and parameters "ab" give "ABC123ab"; a
            ' reference shorter than six characters throws and ends up in the log.
            Dim codigo As String = referencia.Substring(0, 6) & parametros

            ' A fresh concept is created for the instance; padre now holds its idx, and every
            ' child partida below is attached to it.
            padre = CrearNuevoConcepto()
            padre_g = Concepto(padre)
            ' An invalid option still produces the new concept, filled in at the end with an error
            ' summary, empty units and texts, and no price set here.
            Dim esOpcionValida As Boolean = BDC_EsValidaOpcion(codigo)
            If esOpcionValida = True Then
                ' With children, the price comes from a decomposition; with none, it is read
                ' directly from BDC_Precio further down.
                numeroHijos = BDC_DesNumero(codigo)
                If numeroHijos > 0 Then
                    ' orden numbers the partidas from 1 in the order the description lists the
                    ' children.
                    orden = 1
                    For i As Integer = 0 To numeroHijos - 1
                        cod_hijo = BDC_DesCodigo(codigo, i)
                        ' An empty child code yields a placeholder concept with zero price and an
                        ' error text; hijo and hijo_g keep pointing at it, so it is still linked
                        ' as a partida below.
                        If cod_hijo = "" Then
                            hijo = CrearNuevoConcepto()
                            hijo_g = Concepto(hijo)
                            hijo_g.SetDataString("codigo", "_" & TimeOfDay)
                            hijo_g.SetDataInteger("uso", 0)
                            hijo_g.SetDataString("ud", "")
                            hijo_g.SetDataString("textocorto", "Error en la generación paramétrica")
                            hijo_g.SetDataDecimal("precio", 0)
                            UpdateDataSet("Conceptos")
                        Else
                            ' A missing child longer than six characters is treated as another
                            ' parametric instance: its first six characters plus "$" form the
                            ' reference, and the rest, lowercased, forms the parameters; codigo
                            ' was built earlier, so reassigning parametros does not change it.
                            If ExisteConcepto(cod_hijo) = False Then
                                If cod_hijo.Length > 6 Then
                                    c_referencia = cod_hijo.Substring(0, 6) & "$"
                                    parametros = cod_hijo.Substring(6).ToLower
                                    If ExisteConcepto(c_referencia) = True Then
                                        ' Recursion builds the child instance in this same
                                        ' database, so the ExisteConcepto check below finds it
                                        ' before it is linked.
                                        GenerarInstanciaPrecioParametricoDLL(c_referencia, parametros)
                                    Else
                                        ' When the reference is not found locally and db_pmt works
                                        ' on a different file, the child is generated in db_pmt
                                        ' and then copied here by its full code.
                                        If rutaOriginal <> db_pmt.rutaOriginal Then
                                            If db_pmt.ExisteConcepto(c_referencia) = True Then
                                                Dim yacreaInstanciaDLL As Boolean
                                                ' A non-empty descripParamDLL setting in db_pmt
                                                ' selects the DLL-based generator there; otherwise
                                                ' its other generator is used.
                                                yacreaInstanciaDLL = (db_pmt.GetOtrosDatos("descripParamDLL", "") <> "")
                                                If yacreaInstanciaDLL = True Then
                                                    db_pmt.GenerarInstanciaPrecioParametricoDLL(c_referencia, parametros)
                                                Else
                                                    db_pmt.GenerarInstanciaPrecioParametrico(c_referencia, parametros)
                                                End If
                                                DescargarConcepto(db_pmt, cod_hijo, cod_hijo, 0, 100)
                                            Else
                                                ' A child that cannot be found in either database
                                                ' ends the whole generation, and the new concept
                                                ' never receives its code, type, texts or reference.
                                                hijo_g = Nothing
                                                Debug.Print("Error")
                                                Exit Sub
                                            End If

                                        End If
                                    End If
                                Else
                                    ' Short missing codes end generation the same way, except "%",
                                    ' which marks indirect costs and is handled below.
                                    If cod_hijo <> "%" Then
                                        hijo_g = Nothing
                                        Debug.Print("Error")
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If

                        ' resumen only matters here for the "%" case, where it becomes the short
                        ' text of a new %N concept; the parent's summary replaces it after the
                        ' loop.
                        If ExisteConcepto(cod_hijo) = True Then
                            hijo_g = Concepto(cod_hijo)
                            hijo = hijo_g.GetDataLong("idx")
                            resumen = hijo_g.GetDataTextoCorto
                        Else
                            resumen = "Costes indirectos"
                        End If

                        ' "%" becomes a percentage concept named after its yield, e.g. yield 0.03
                        ' gives 300 after rounding to 0 decimals, " 300" after padding to four
                        ' characters, and "%N0300" once the space becomes a zero.
                        If cod_hijo = "%" Then
                            rend = BDC_DesRendimiento(codigo, i)
                            cod_hijo = "%N" & CStr(RoundDec(rend * 10000, 0)).PadLeft(4).Replace(" ", "0")
                            ' An existing %N concept with the same code is reused, so equal
                            ' percentages share one concept instead of creating duplicates.
                            If ExisteConcepto(cod_hijo) = False Then
                                hijo = CrearNuevoConcepto()
                                hijo_g = Concepto(hijo)
                                hijo_g.SetDataString("codigo", cod_hijo)
                                hijo_g.SetDataInteger("uso", 0)
                                hijo_g.SetDataString("ud", "%")
                                hijo_g.SetDataString("textocorto", resumen)
                                hijo_g.SetDataDecimal("precio", rend)
                                UpdateDataSet("Conceptos")
                            Else
                                hijo_g = Concepto(cod_hijo)
                                hijo = hijo_g.GetDataLong("idx")
                            End If
                        End If

                        'creamos el concepto en la partida padre:
                        padre_codigoCI = CrearNuevaPartida(padre, hijo, orden)
                        ' The partida created just above links the new parent to hijo at position
                        ' orden; its quantities and amount are filled in next.
                        nuevaPartida = Partida(padre_codigoCI)

                        ' Sumar1Aparicion records one more use of the child concept.
                        hijo_g.Sumar1Aparicion()
                        ' Percentage children get factor 1 and zero yield and price, so their
                        ' partida contributes an imp_real of 0.
                        If hijo_g.esPorcentaje = True Then
                            factor = 1
                            rend = 0
                            precio_hijo = 0
                        Else
                            factor = BDC_DesFactor(codigo, i)
                            rend = BDC_DesRendimiento(codigo, i)
                            precio_hijo = hijo_g.GetDataPrecio
                        End If
                        ' The quantity is factor × yield rounded to decDRS decimals, then
                        ' multiplied by the child price and rounded to decDI; e.g. factor 2, yield
                        ' 1.5 and price 10.00 give 3 and 30.00; cant_real stores the bare yield,
                        ' not the product.
                        importe = RoundDec(factor * rend, decDRS)
                        precioUD = RoundDec(importe * precio_hijo, decDI)
                        nuevaPartida.SetDataDecimal("factor", factor)
                        nuevaPartida.SetDataDecimal("cant_real", rend)
                        nuevaPartida.SetDataDecimal("imp_real", precioUD)
                        nuevaPartida.SetDataString("porcentaje", "0 %")
                        orden += 1
                    Next

                    ' Once all partidas exist, ActualizarPrecio is asked to recompute the parent
                    ' price from them.
                    padre_g.ActualizarPrecio()
                Else
                    ' Without children, the price given by the description is rounded to decDES
                    ' decimals.
                    precioUD = RoundDec(BDC_Precio(codigo), decDES)
                    padre_g.SetDataDecimal("precio", precioUD)
                End If

                unidades = BDC_Unidades(codigo)
                If unidades = "" Then unidades = padre_referencia.GetDataUnidades
                resumen = BDC_Resumen(codigo)
                texto = BDC_Texto(codigo)
            Else
                precioUD = 0
                unidades = ""
                resumen = "Error al generar el precio (opción no válida)"
                texto = ""
            End If
            ' These fields are written on the valid and invalid-option paths alike, and a single
            ' UpdateDataSet then commits the Conceptos table.
            padre_g.SetDataString("codigo", codigo)
            padre_g.SetDataString("tipo", "P")
            padre_g.SetDataString("ud", unidades)
            padre_g.SetDataString("textocorto", resumen)
            padre_g.SetDataString("textolargo", texto)
            padre_g.SetDataString("referencia", referencia)
            UpdateDataSet("Conceptos")
        Catch ex As Exception
            AddLog("clsPMTv7:GenerarInstanciaPrecioParametricoDLL: " & ex.Message)
        End Try

    End Sub


    '-------------------------------------------------------------
    ' GenerarInstanciaBEDEC_ParametricoDLL
    ' Genera una instancia paramétrica con el código correspondiente en la base de datos general
    '-------------------------------------------------------------
    Public Sub GenerarInstanciaBEDEC_ParametricoDLL(ByVal referencia As String, ByVal codigo_instancia As String, ByVal lista_opciones() As Integer)
        Dim padre As Long
        Dim hijo As Long
        Dim padre_g As clsConcepto
        Dim hijo_g As clsConcepto
        Dim padre_referencia As clsConcepto
        Dim nuevaPartida As clsPartida
        Dim cod_hijo As String
        Dim factor As Decimal
        Dim rend As Decimal
        Dim precioUD As Decimal
        Dim familia_hijo As String
        Dim lista As Integer() = Nothing
        Dim padre_codigoCI As Long
        Dim importe As Decimal
        Dim precio_hijo As Decimal
        Dim orden As Integer
        Dim errores As String
        Dim resumen As String
        Dim texto As String
        Dim unidades As String
        Dim numeroHijos As Integer
        ' There is no Try in this method, so any failure from a lookup or BDC_* call propagates to
        ' the caller.
        padre_referencia = Concepto(referencia)
        padre = padre_referencia.GetDataLong("idx")
        padre = CrearNuevoConcepto()
        padre_g = Concepto(padre)
        ' Validity is checked on codigo_instancia, while children, prices, units and texts are
        ' read from referencia together with lista_opciones.
        Dim esOpcionValida As Boolean = BDC_EsValidaOpcion(codigo_instancia)
        If esOpcionValida = True Then
            Dim calcula As Boolean
            calcula = BDC_Calcula(codigo_instancia)

            numeroHijos = BDC_DesNumeroBEDEC(referencia, lista_opciones)
            errores = BDC_ErrorBEDEC(referencia, lista_opciones)
            If numeroHijos > 0 Then
                orden = 1
                For i As Integer = 0 To numeroHijos - 1
                    cod_hijo = BDC_DesCodigoBEDEC(referencia, lista_opciones, i)

                    ' A missing child is generated only when BDC_Calcula allows it: its family
                    ' becomes the reference and lista, passed through BDC_BuscarOpcionesBEDEC,
                    ' supplies the options for the recursive call.
                    If Not ExisteConcepto(cod_hijo) Then
                        calcula = BDC_Calcula(cod_hijo)
                        If calcula = True Then
                            familia_hijo = BDC_Familia(cod_hijo)
                            BDC_BuscarOpcionesBEDEC(familia_hijo, cod_hijo, lista)
                            GenerarInstanciaBEDEC_ParametricoDLL(familia_hijo, cod_hijo, lista)
                        End If
                    End If

                    ' A child that still has no concept is skipped, except "%", which is described
                    ' as indirect costs. The short text of "%" becomes the text of the new %N
                    ' concept.
                    If ExisteConcepto(cod_hijo) = True Then
                        hijo_g = Concepto(cod_hijo)
                        hijo = hijo_g.GetDataLong("idx")
                        resumen = hijo_g.GetDataTextoCorto
                    Else
                        ' Continue For also skips orden += 1, so the partida positions stay
                        ' consecutive when children are dropped.
                        If cod_hijo <> "%" Then Continue For
                        resumen = "Costes indirectos"
                    End If

                    If cod_hijo = "%" Then
                        rend = BDC_DesRendimientoBEDEC(referencia, lista_opciones, i)
                        ' Same %N naming as in the other generator: yield 0.05 becomes "%N0500".
                        cod_hijo = "%N" & CStr(RoundDec(rend * 10000, 0)).PadLeft(4).Replace(" ", "0")
                        If ExisteConcepto(cod_hijo) = False Then
                            hijo = CrearNuevoConcepto()
                            hijo_g = Concepto(hijo)
                            hijo_g.SetDataString("codigo", cod_hijo)
                            hijo_g.SetDataInteger("uso", 0)
                            hijo_g.SetDataString("ud", "%")
                            hijo_g.SetDataString("textocorto", resumen)
                            hijo_g.SetDataDecimal("precio", rend)
                            UpdateDataSet("Conceptos")
                        Else
                            hijo_g = Concepto(cod_hijo)
                            hijo = hijo_g.GetDataLong("idx")
                        End If
                    End If

                    'creamos el concepto en la partida padre:
                    padre_codigoCI = CrearNuevaPartida(padre, hijo, orden)
                    nuevaPartida = Partida(padre_codigoCI)

                    hijo_g.Sumar1Aparicion()
                    If hijo_g.esPorcentaje = True Then
                        factor = 1
                        rend = 0
                        precio_hijo = 0
                    Else
                        factor = BDC_DesFactorBEDEC(referencia, lista_opciones, i)
                        rend = BDC_DesRendimientoBEDEC(referencia, lista_opciones, i)
                        precio_hijo = hijo_g.GetDataPrecio
                        'si el precio del hijo es cero, podemos buscarlo en la base de datos masivo
                        If precio_hijo = 0 Then
                            ' The price looked up by family and options is also stored in the
                            ' child concept, so later uses see it; a child without a family keeps
                            ' price 0 and contributes 0.
                            familia_hijo = BDC_Familia(cod_hijo)
                            If familia_hijo <> "" Then
                                BDC_BuscarOpcionesBEDEC(familia_hijo, cod_hijo, lista)
                                precio_hijo = BDC_PrecioBEDEC(familia_hijo, lista)
                                hijo_g.SetDataDecimal("precio", precio_hijo)
                            End If
                        End If
                    End If
                    ' The same rounding chain applies: factor 3, yield 0.5 and price 8.00 give 1.5
                    ' and 12.00.
                    importe = RoundDec(factor * rend, decDRS)
                    precioUD = RoundDec(importe * precio_hijo, decDI)
                    nuevaPartida.SetDataDecimal("factor", factor)
                    nuevaPartida.SetDataDecimal("cant_real", rend)
                    nuevaPartida.SetDataDecimal("imp_real", precioUD)
                    nuevaPartida.SetDataString("porcentaje", "0 %")
                    orden += 1
                Next

                padre_g.ActualizarPrecio()
            Else
                ' Without children, the price for the reference and options is rounded to decDES
                ' decimals.
                precioUD = RoundDec(BDC_PrecioBEDEC(referencia, lista_opciones), decDES)
                padre_g.SetDataDecimal("precio", precioUD)
            End If

            ' Units, short text and long text are written here and again after the If, so the
            ' later writes decide the final values.
            unidades = BDC_UnidadesBEDEC(referencia, lista_opciones)
            If unidades = "" Then unidades = padre_referencia.GetDataUnidades
            padre_g.SetDataString("ud", unidades)
            resumen = BDC_ResumenBEDEC(referencia, lista_opciones)
            padre_g.SetDataString("textocorto", resumen)
            texto = BDC_TextoBEDEC(referencia, lista_opciones)
            padre_g.SetDataString("textolargo", texto)
            ' An empty short text falls back to the first 100 characters of the long text, and the
            ' write below stores that fallback.
            If resumen = "" Then resumen = Left(texto, 100)
        Else
            ' An invalid option leaves the concept with an error summary and empty units and
            ' texts; its price is not set on this path.
            precioUD = 0
            unidades = ""
            resumen = "Error al generar el precio (opción no válida)"
            texto = ""
        End If
        padre_g.SetDataString("codigo", codigo_instancia)
        padre_g.SetDataString("tipo", "P")
        padre_g.SetDataString("ud", unidades)
        padre_g.SetDataString("textocorto", resumen)
        padre_g.SetDataString("textolargo", texto)
        padre_g.SetDataString("referencia", referencia)
        ' One commit covers the new parent and any %N or placeholder concepts still pending in
        ' Conceptos.
        UpdateDataSet("Conceptos")
    End Sub

#End Region


    '='''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Cargar Número Decimales
    '=========================================================
    Public Sub CargarNumeroDecimales()
        ' Each precision comes from GetOtrosDatos with the default shown, e.g. decDRS is 3 unless
        ' stored otherwise; a stored value that is not numeric makes CInt throw.
        decDC = CInt(GetOtrosDatos("DC", "2"))
        decDFS = CInt(GetOtrosDatos("DFS", "3"))
        decDRS = CInt(GetOtrosDatos("DRS", "3"))
        decDUO = CInt(GetOtrosDatos("DUO", "2"))
        decDI = CInt(GetOtrosDatos("DI", "2"))
        decDES = CInt(GetOtrosDatos("DES", "2"))
        decDN = CInt(GetOtrosDatos("DN", "2"))
        decDD = CInt(GetOtrosDatos("DD", "2"))
        decDS = CInt(GetOtrosDatos("DS", "2"))
        decDSP = CInt(GetOtrosDatos("DSP", "2"))
        decDEC = CInt(GetOtrosDatos("DEC", "2"))
    End Sub

    '-------------------------------------------------------
    ' ActualizarIncidenciasConceptoPC
    '-------------------------------------------------------
    Public Overloads Sub ActualizarIncidenciasConceptoPC(ByVal id_concepto As Long, ByVal nuevo_precio As Decimal)
        Dim consulta As String
        Dim comando As OleDb.OleDbCommand
        Dim adaptador As OleDb.OleDbDataAdapter
        Dim conjunto_datos As DataSet
        Dim tabla_partidas As DataView
        Dim id_partida As Long
        ' Every decomposition line that uses the concept as a child is found, and the new price is
        ' pushed into that line's IncidenciasPC rows.
        consulta = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & id_concepto
        ' A private DataSet is used here, so the shared dataset's Descomposiciones table is not
        ' touched.
        comando = New OleDb.OleDbCommand(consulta, cnn)
        adaptador = New OleDb.OleDbDataAdapter(comando)
        conjunto_datos = New DataSet()
        adaptador.Fill(conjunto_datos, "Descomposiciones")
        tabla_partidas = New DataView(conjunto_datos.Tables("Descomposiciones"))
        For i As Integer = 0 To tabla_partidas.Count - 1
            id_partida = CLng(tabla_partidas(i).Item("idx"))
            ActualizarIncidenciasPartidaPC(id_partida, nuevo_precio)
        Next
    End Sub

    '-------------------------------------------------------
    ' ActualizarIncidenciasPartidaPC
    '-------------------------------------------------------
    Public Overloads Sub ActualizarIncidenciasPartidaPC(ByVal id_partida As Long, ByVal nuevo_precio As Decimal)
        ' The shared IncidenciasPC table is emptied first so it holds only this partida's rows
        ' after the fill.
        ClearDataSet("IncidenciasPC")

        Dim consulta As String
        Dim incidenciasPartida As DataView
        Dim fila_pc As DataRow
        Dim id_pc As Long
        Dim importe As Decimal
        Dim cantidad As Decimal
        Dim precio_pc As Decimal
        consulta = "SELECT * FROM IncidenciasPC WHERE [id_partida]=" & id_partida
        FillDataSet("IncidenciasPC", consulta)
        incidenciasPartida = New DataView(dataset.Tables("IncidenciasPC"))
        For i As Integer = 0 To incidenciasPartida.Count - 1
            precio_pc = TDec(incidenciasPartida(i).Item("precio").ToString)
            ' Rows already at the new price are left alone; others get importe = cantidad × price
            ' rounded to decDC, e.g. cantidad 2.5 at 4.10 gives 10.25.
            If precio_pc <> nuevo_precio Then
                cantidad = TDec(incidenciasPartida(i).Item("cantidad").ToString)
                importe = RoundDec(cantidad * nuevo_precio, decDC)
                id_pc = CLng(incidenciasPartida(i).Item("idx"))
                ' The row is located by idx in the underlying table so the edit goes to the row
                ' that UpdateDataSet commits.
                fila_pc = dataset.Tables("IncidenciasPC").Select("[idx]=" & id_pc)(0)
                fila_pc.BeginEdit()
                fila_pc.Item("precio") = nuevo_precio
                fila_pc.Item("importe") = importe
                fila_pc.EndEdit()
            End If
        Next
        ' The changes are committed and the table cleared again, leaving nothing of this partida
        ' loaded.
        UpdateDataSet("IncidenciasPC")
        ClearDataSet("IncidenciasPC")
    End Sub

    '-------------------------------------------------------------
    ' ExistenReferenciasAA
    ' Comprobamos si existen archivos adjuntos que hagan referencia a otros conceptos
    '-------------------------------------------------------------
    Public Function ExistenReferenciasAA(ByVal id_concepto_aa As Long, ByVal nombre_aa As String) As Boolean
        Dim consulta As String
        Dim comando As OleDb.OleDbCommand
        Dim total As Integer

        ' The count covers rows whose id_referencia is the given concept, that belong to another
        ' positive concept id and have the same file name; the name is bound as a parameter, and
        ' Nothing becomes an empty string.
        consulta = "SELECT COUNT(*) AS total FROM Adjuntos" & _
                   " WHERE ([id_referencia]=" & id_concepto_aa & _
                   ") AND ([id_concepto]<>" & id_concepto_aa & _
                   ") AND ([id_concepto]>0)" & _
                   " AND ([nombre_archivo]=?);"
        comando = New OleDb.OleDbCommand(consulta, cnn)
        comando.Parameters.AddWithValue("@nombre_archivo", If(nombre_aa, ""))
        total = CInt(comando.ExecuteScalar())
        Return total > 0
    End Function

    '-------------------------------------------------------------
    ' TrasladarReferenciasAA
    ' Trasladamos el archivo adjunto a la nueva carpeta y realizamos la actualización en la tabla
    '-------------------------------------------------------------
    Public Sub TrasladarReferenciasAA(ByVal id_concepto_aa As Long, ByVal nombre_aa As String)
        ' Pending Adjuntos edits are committed and the table cleared first, so the direct query
        ' and UPDATE below work on current rows.
        UpdateDataSet("Adjuntos")
        ClearDataSet("Adjuntos")

        Dim consulta As String
        Dim comando As OleDb.OleDbCommand
        Dim adaptador As OleDb.OleDbDataAdapter
        Dim conjunto_datos As DataSet
        Dim tabla As DataView
        Dim id_concepto_orig As Long
        Dim ruta_archivo_orig As String
        Dim ruta_archivo_dest As String
        Dim ruta_carpeta_orig As String
        Dim ruta_carpeta_dest As String

        consulta = "SELECT * FROM Adjuntos" & _
                   " WHERE ([id_referencia]=" & id_concepto_aa & _
                   ") AND ([id_concepto]>0)" & _
                   " AND ([id_concepto]<>" & id_concepto_aa & _
                   ") AND ([nombre_archivo]=?);"
        comando = New OleDb.OleDbCommand(consulta, cnn)
        comando.Parameters.AddWithValue("@nombre_archivo", If(nombre_aa, ""))
        adaptador = New OleDb.OleDbDataAdapter(comando)
        conjunto_datos = New DataSet()
        adaptador.Fill(conjunto_datos, "Adjuntos")
        tabla = New DataView(conjunto_datos.Tables("Adjuntos"))
        If tabla.Count > 0 Then
            ' Only the first matching row's concept becomes the new owner; the file is copied from
            ' rutaAdjuntos\<old id>\<name> to rutaAdjuntos\<new owner id>\<name>.
            id_concepto_orig = CLng(tabla(0).Item("id_concepto"))

            ruta_carpeta_orig = rutaAdjuntos & "\" & id_concepto_aa
            ruta_archivo_orig = ruta_carpeta_orig & "\" & nombre_aa

            ruta_carpeta_dest = rutaAdjuntos & "\" & id_concepto_orig
            ruta_archivo_dest = ruta_carpeta_dest & "\" & nombre_aa
            CopiarArchivo(ruta_archivo_orig, ruta_archivo_dest)

            'actualizamos la referencia del archivo adjunto
            Dim cmd As String
            ' Every matching row is re-pointed to that owner; single quotes in the name are
            ' doubled so the SQL literal stays intact.
            cmd = "UPDATE Adjuntos SET id_referencia=" & id_concepto_orig & _
                      " WHERE [id_referencia]=" & id_concepto_aa & _
                      " AND [id_concepto]<>" & id_concepto_aa & _
                      " AND [nombre_archivo]='" & Replace(nombre_aa, "'", "''") & "';"
            Ejecutar(cmd)
        End If
    End Sub

    '-------------------------------------------------------
    ' Generar AA
    '------------------------------------------------------
    Public Sub GenerarAA()
        ' Runs only outside the student version and, for a price base, only for a super user;
        ' nothing happens if the attachments folder does not exist.
        If version_estudiantes = False Then
            If (esBasePrecios = False) Or (version_super_usuario = True) Then
                Dim comando As OleDb.OleDbCommand
                Dim id_hijo As Long
                Dim nuevo_hijo As clsConcepto
                Dim auxRaiz As clsDescomposicion
                Dim codigo As String
                Dim ruta_carpeta_aa As String
                Dim total_aa As Integer
                Dim consulta As String
                If ExisteCarpeta(rutaAdjuntos) = True Then
                    consulta = "SELECT COUNT(*) AS total FROM Adjuntos"
                    comando = New OleDb.OleDbCommand(consulta, pmt.cnn)
                    total_aa = CInt(comando.ExecuteScalar)
                    ' With 1000 or more Adjuntos rows, the export is refused with a message
                    ' instead.
                    If total_aa < 1000 Then
                        ruta_carpeta_aa = rutaAdjuntos
                        ' The export folder sits under rutaAdjuntos and is named after the PMT,
                        ' e.g. "archivos_adjuntos(Obra)\".
                        ruta_carpeta_aa &= "\" & "archivos_adjuntos(" & nombrePMT & ")\"

                        CrearCarpeta(ruta_carpeta_aa)
                        ' Only the direct children of concept 0 are visited; each writes its
                        ' attachments into a subfolder named after its own code.
                        auxRaiz = Concepto(0).Descomposicion
                        For i As Integer = 0 To auxRaiz.numeroHijos - 1
                            id_hijo = CLng(auxRaiz.data_view(i).Item("hijo"))
                            nuevo_hijo = Concepto(id_hijo)
                            codigo = nuevo_hijo.GetDataCodigo
                            nuevo_hijo.GenerarAA(ruta_carpeta_aa & codigo & "\")
                        Next
                    Else
                        MessageBox.Show("Esta opción no está disponible. Consulte con el servicio técnico.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        End If
    End Sub

    '-------------------------------------------------------
    ' TotalPartidas
    ' Cuenta todas las partidas existentes en la tabla Descomposiciones
    '------------------------------------------------------
    Public Function TotalPartidas() As Integer
        'bucle principal:
        Dim idx As Long
        Dim consulta As String
        Dim comando As OleDb.OleDbCommand
        Dim adaptador As OleDb.OleDbDataAdapter
        Dim conjunto_datos As DataSet
        Dim tabla As DataView
        Dim total As Integer = 0
        ' Only concepts flagged esCap and not conSC are counted from, and their Descomposiciones
        ' rows are summed with one COUNT query each.
        consulta = "SELECT idx FROM Conceptos WHERE [esCap]=True AND [conSC]=False"
        comando = New OleDb.OleDbCommand(consulta, cnn)
        adaptador = New OleDb.OleDbDataAdapter(comando)
        conjunto_datos = New DataSet()
        adaptador.Fill(conjunto_datos, "Conceptos")
        tabla = New DataView(conjunto_datos.Tables("Conceptos"))
        For i As Integer = 0 To tabla.Count - 1
            idx = CLng(tabla(i).Item("idx"))
            consulta = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [padre]=" & idx
            comando = New OleDb.OleDbCommand(consulta, cnn)
            total += CInt(comando.ExecuteScalar())
            ' DoEvents after each query keeps the interface responsive during long counts.
            My.Application.DoEvents()
        Next
        Return total
    End Function


    '----------------------------------------------------------------------
    ' ConvertirAdjuntos
    '----------------------------------------------------------------------
    Public Sub ConvertirAdjuntos()
        Try
            Dim tabla_conceptos As DataView = New DataView()
            Dim nueva_lista_adjuntos As Xml.XmlDocument = New Xml.XmlDocument()
            Dim consulta As String
            Dim comando As OleDb.OleDbCommand
            Dim adaptador As OleDb.OleDbDataAdapter
            Dim conjunto_datos As DataSet
            ' Concepts whose adjuntos field still holds XML are converted one by one into Adjuntos
            ' rows, and the field is then emptied.
            consulta = "SELECT idx FROM Conceptos WHERE (adjuntos <> '')" & _
                       " ORDER BY codigo"
            comando = New OleDb.OleDbCommand(consulta, cnn)
            adaptador = New OleDb.OleDbDataAdapter(comando)
            conjunto_datos = New DataSet()
            adaptador.Fill(conjunto_datos, "Conceptos")
            tabla_conceptos = New DataView(conjunto_datos.Tables("Conceptos"))
            frmMain.IniciarBarraProgreso(tabla_conceptos.Count)
            Dim id_concepto As Long
            Dim mi_concepto As clsConcepto
            Dim codigo As String
            Dim raiz_adjuntos As Xml.XmlNode
            Dim elemento_adjunto As Xml.XmlElement
            Dim posicion As Integer
            Dim nombre_adjunto As String
            Dim ruta_destino As String
            Dim id_referencia As Long
            Dim titulo As String
            Dim url As String

            For i As Integer = 0 To tabla_conceptos.Count - 1
                frmMain.AsignarPorcentajeProgreso(i)
                id_concepto = CLng(tabla_conceptos(i).Item("idx"))
                mi_concepto = Concepto(id_concepto)
                codigo = mi_concepto.GetDataCodigo
                frmMain.txtInfo.Text = "Actualizando adjuntos: " & codigo
                ' The field is wrapped in an XML root element so several archivo elements parse as
                ' one document.
                nueva_lista_adjuntos.LoadXml(XMLTag("XML", mi_concepto.GetDataString("adjuntos")))
                raiz_adjuntos = nueva_lista_adjuntos.SelectNodes("XML")(0)
                posicion = 1
                Dim total_adjuntos As Integer = raiz_adjuntos.SelectNodes("archivo").Count
                ' The outer loop walks positions 1 to N and the inner loop scans every element, so
                ' attachments are added in position order; positions outside 1..N are never added,
                ' and duplicate positions are all added.
                While posicion <= total_adjuntos
                    For Each elemento_adjunto In raiz_adjuntos.SelectNodes("archivo")
                        If CInt(elemento_adjunto.Attributes("posicion").Value) = posicion Then
                            ' titulo and url are optional and default to empty; a missing nombre,
                            ' id_concepto or posicion throws, and the outer Catch then ends the
                            ' whole conversion.
                            Try
                                titulo = elemento_adjunto.Attributes("titulo").Value
                            Catch ex As Exception
                                titulo = ""
                            End Try
                            Try
                                url = elemento_adjunto.Attributes("url").Value
                            Catch ex As Exception
                                url = ""
                            End Try
                            nombre_adjunto = elemento_adjunto.Attributes("nombre").Value
                            frmMain.txtInfo.Text = "Actualizando adjuntos: " & codigo & " » " & nombre_adjunto
                            id_referencia = CLng(elemento_adjunto.Attributes("id_concepto").Value)
                            ' Title "#" keeps the name as the stored path; otherwise the path is
                            ' rutaAdjuntos\<id_referencia>\<name>.
                            If titulo = "#" Then
                                ruta_destino = nombre_adjunto
                            Else
                                ruta_destino = rutaAdjuntos & "\" & id_referencia & "\" & nombre_adjunto
                            End If
                            mi_concepto.AñadirArchivoAdjunto(id_referencia, ruta_destino, posicion, titulo, url)
                        End If
                        My.Application.DoEvents()
                    Next
                    posicion += 1
                End While
                ' Clearing the field and committing both tables after each concept means concepts
                ' converted before a later failure stay converted.
                mi_concepto.SetDataString("adjuntos", "")
                UpdateDataSet("Adjuntos")
                ClearDataSet("Adjuntos")
                UpdateDataSet("Conceptos")
                ClearDataSet("Conceptos")
                My.Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()
        Catch ex As Exception
            AddLog("clsPMTv8.ConvertirAdjuntos: " & ex.Message)
        End Try

    End Sub

    '----------------------------------------------------------------------
    ' TrasladarNotas
    '----------------------------------------------------------------------
    Public Sub TrasladarNotas()
        Try
            Dim tabla_conceptos As DataView = New DataView()
            Dim tabla_descomposiciones As DataView = New DataView()
            Dim consulta As String
            Dim comando As OleDb.OleDbCommand
            Dim adaptador As OleDb.OleDbDataAdapter
            Dim conjunto_datos As DataSet
            ' Concepts with observaciones get that text copied into the notas of every partida
            ' that uses them as a child, and the field is then emptied.
            consulta = "SELECT idx FROM Conceptos WHERE (observaciones <> '')" & _
                       " ORDER BY codigo"
            comando = New OleDb.OleDbCommand(consulta, cnn)
            adaptador = New OleDb.OleDbDataAdapter(comando)
            conjunto_datos = New DataSet()
            adaptador.Fill(conjunto_datos, "Conceptos")
            tabla_conceptos = New DataView(conjunto_datos.Tables("Conceptos"))
            frmMain.IniciarBarraProgreso(tabla_conceptos.Count)
            Dim id_concepto As Long
            Dim id_partida As Long
            Dim mi_concepto As clsConcepto
            Dim codigo As String
            Dim observaciones As String
            Dim mi_partida As clsPartida
            For i As Integer = 0 To tabla_conceptos.Count - 1
                frmMain.AsignarPorcentajeProgreso(i)
                id_concepto = CLng(tabla_conceptos(i).Item("idx"))
                mi_concepto = Concepto(id_concepto)
                codigo = mi_concepto.GetDataCodigo
                observaciones = mi_concepto.GetDataString("observaciones")
                frmMain.txtInfo.Text = "Actualizando observaciones: " & codigo

                'buscamos en la tabla descomposiciones el id de la partida para poder añadir las notas al concepto hijo
                consulta = "SELECT idx FROM Descomposiciones WHERE (hijo = " & id_concepto & ")"
                comando = New OleDb.OleDbCommand(consulta, cnn)
                adaptador = New OleDb.OleDbDataAdapter(comando)
                Dim datos_descomposiciones As DataSet = New DataSet()
                adaptador.Fill(datos_descomposiciones, "Descomposiciones")
                tabla_descomposiciones = New DataView(datos_descomposiciones.Tables("Descomposiciones"))
                For j As Integer = 0 To tabla_descomposiciones.Count - 1
                    id_partida = CLng(tabla_descomposiciones(j).Item("idx"))
                    mi_partida = Partida(id_partida)
                    mi_partida.SetDataString("notas", observaciones)
                Next
                ' Clearing and committing after each concept keeps earlier concepts done if a
                ' later one fails.
                mi_concepto.SetDataString("observaciones", "")
                UpdateDataSet("Conceptos")
                UpdateDataSet("Descomposiciones")
                ClearDataSet("Conceptos")
                ClearDataSet("Descomposiciones")
                My.Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()
        Catch ex As Exception
            ' Any failure stops the remaining concepts and is only logged.
            AddLog("clsPMTv8.ConvertirAdjuntos: " & ex.Message)
        End Try

    End Sub


End Class
