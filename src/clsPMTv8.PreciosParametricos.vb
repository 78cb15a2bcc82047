' Instantiates parametric prices as concrete concepts and maintains the budget database around
' them. GenerarInstanciaPrecioParametrico reads a reference concept's rows in the Variables table,
' where each valores field holds a '|'-separated list. It evaluates the %E restrictions and the
' child formulas against a parameter string and writes a new concept with its own decomposition.
' ValorParametroDecimal, ValorParametroString and PosicionParametro select entries of those lists
' by 1-based position. The error_en_expresion field is cleared here and read after evaluations.
' The remaining routines convert percentage prices, rename attachment folders and delete orphaned
' rows, writing cached tables back with UpdateDataSet.
Imports System.Data.OleDb

Partial Public Class clsPMTv8

    ''' <summary>
    ''' Builds a concrete concept whose code is the first six characters of referencia followed by
    ''' parametros; for example, reference ABC001$ with parameters 'ab' gives ABC001ab. If the %E
    ''' restrictions accept the combination, each child line of the reference whose formula gives a
    ''' nonzero quantity is copied, resolving percentage and nested parametric children. A reference
    ''' without children takes its price from the PRECIO variable instead. A rejected combination
    ''' still gets a concept, with zero price and the %E text as its short text. The method calls
    ''' itself to instantiate nested parametric prices first.
    ''' </summary>
    Public Sub GenerarInstanciaPrecioParametrico(ByVal referencia As String, ByVal parametros As String)
        Dim SQL As String
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim rs As New System.Data.DataView
        Dim id As Long
        Dim idx_referencia As Long
        Dim idx_hijo As Long
        Dim idx_partida As Long
        Dim idx_partida_hija As Long
        Dim cant_real As Decimal
        Dim imp_real As Decimal
        Dim precio As Decimal
        Dim clave As String
        Dim expresion As String
        Dim resultado As Boolean
        Dim orden As Integer
        Dim j As Integer
        Dim numero_hijos As Integer
        Dim raiz_parametros As String
        Dim concepto_referencia As clsConcepto
        Dim concepto_hijo As clsConcepto
        Dim hijo As clsConcepto
        Dim partida_nueva As clsPartida
        Dim partida_hija As clsPartida
        Dim criterio As String
        Dim descomposicion As clsDescomposicion
        Dim descripcion_larga As String
        Dim descripcion_corta As String
        Dim valor_nuevo As Decimal
        Dim referencia_nueva As String
        Dim ud_precio_nuevo_concepto As String
        Dim codigo_precio_nuevo_concepto As String
        Dim descripcion_corta_nuevo_concepto As String

        concepto_referencia = Me.Concepto(referencia)
        idx_referencia = concepto_referencia.GetDataLong("idx")
        ' Throws if referencia is shorter than six characters; parametros is appended exactly as
        ' given, with no change of case.
        clave = referencia.Substring(0, 6) & parametros

        ' Each %E row holds an expression that must evaluate to zero for the parameters to be
        ' accepted; any nonzero value marks an excluded combination.
        SQL = "SELECT valores FROM Variables WHERE [id_concepto]=" & idx_referencia & " AND [nombre]='%E'"
        cmd = New OleDbCommand(SQL, cnn)
        da = New OleDbDataAdapter(cmd)
        ds = New DataSet
        da.Fill(ds, "Restricciones")
        rs = New System.Data.DataView(ds.Tables("Restricciones"))

        ' The evaluator reports failures through this shared flag, so it is cleared before the
        ' loop, and an evaluation error also rejects the combination. With no %E rows, resultado
        ' stays True.
        error_en_expresion = False
        resultado = True
        For j = 0 To rs.Count - 1
            expresion = rs.Item(j)("valores").ToString
            valor_nuevo = modExpressions.EvaluarExpresionParametricaDecimal(expresion, idx_referencia, parametros, Me)
            resultado = (valor_nuevo = 0) And Not error_en_expresion
            ' Stops at the first failed restriction, leaving resultado False for the rejected
            ' branch below.
            If resultado = False Then
                Exit For
            End If
        Next

        ' The target concept is created before the branch, so accepted and rejected combinations
        ' both end with a record under the code clave.
        id = CrearNuevoConcepto()
        hijo = Concepto(id)

        If resultado = True Then
            descomposicion = concepto_referencia.Descomposicion
            numero_hijos = descomposicion.numeroHijos
            If numero_hijos > 0 Then
                ' orden counts only the lines actually created, so skipped children leave no gaps:
                ' if only the first and third children survive, they get orders 1 and 2.
                orden = 1
                For j = 0 To numero_hijos - 1
                    idx_partida_hija = CLng(descomposicion.data_view.Item(j)("idx"))
                    partida_hija = Partida(idx_partida_hija)
                    expresion = partida_hija.GetDataString("formula")
                    ' The quantity is the child's formula evaluated with these parameters and
                    ' rounded to decDRS decimals; a zero result drops that child from the
                    ' instance.
                    cant_real = modTools.RoundDec(modExpressions.EvaluarExpresionParametricaDecimal(expresion, idx_referencia, parametros, Me), decDRS)
                    idx_hijo = partida_hija.GetDataLong("hijo")

                    If cant_real <> 0 Then
                        ' A line with no child concept stands for a price still to be resolved
                        ' from its condiciones text: '%' means a percentage, and anything else
                        ' names a parametric price.
                        If idx_hijo = 0 Then
                            criterio = partida_hija.GetDataString("condiciones")
                            If criterio = "%" Then
                                ' Percentage lines share one concept coded %N plus the fraction
                                ' times 10000, left-padded with zeros to four characters. A
                                ' quantity of 13 gives price 0.13 and code %N1300, and a quantity
                                ' of 5 gives 0.05 and %N0500. Equal percentages therefore reuse
                                ' the same concept.
                                precio = modTools.RoundDec(cant_real / 100, decDI)
                                codigo_precio_nuevo_concepto = "%N" & CStr(modTools.RoundDec(10000 * precio, 0)).PadLeft(4).Replace(" ", "0")
                                If ExisteConcepto(codigo_precio_nuevo_concepto) Then
                                    concepto_hijo = Me.Concepto(codigo_precio_nuevo_concepto)
                                    idx_hijo = concepto_hijo.GetDataLong("idx")
                                    ' An existing %N concept whose stored price differs is only
                                    ' reported to the debug output, and its stored price is still
                                    ' used.
                                    If precio <> concepto_hijo.GetDataPrecio Then
                                        Debug.Print("Error")
                                    End If
                                Else
                                    ' The unit and short text for a new percentage concept come
                                    ' from a concept coded '%' when one exists, with '%' as the
                                    ' unit if that concept has none; otherwise fixed defaults are
                                    ' used.
                                    If ExisteConcepto("%") Then
                                        concepto_hijo = Me.Concepto("%")
                                        ud_precio_nuevo_concepto = concepto_hijo.GetDataUnidades
                                        If ud_precio_nuevo_concepto = "" Then ud_precio_nuevo_concepto = "%"
                                        descripcion_corta_nuevo_concepto = concepto_hijo.GetDataTextoCorto
                                    Else
                                        ud_precio_nuevo_concepto = "%"
                                        descripcion_corta_nuevo_concepto = "Costes indirectos"
                                    End If
                                    idx_hijo = CrearNuevoConcepto()
                                    concepto_hijo = Me.Concepto(idx_hijo)
                                    concepto_hijo.SetDataString("codigo", codigo_precio_nuevo_concepto)
                                    ' uso starts at 0; appearances are counted later through
                                    ' Sumar1Aparicion when the line is attached.
                                    concepto_hijo.SetDataInteger("uso", 0)
                                    concepto_hijo.SetDataString("ud", ud_precio_nuevo_concepto)
                                    concepto_hijo.SetDataString("textocorto", descripcion_corta_nuevo_concepto)
                                    concepto_hijo.SetDataDecimal("precio", precio)
                                End If
                            Else ' la partida esta condicionada a un precio parametrico
                                ' criterio may already be a concrete code, because the same
                                ' parametric price may have been instantiated earlier, even within
                                ' this parent.
                                If ExisteConcepto(criterio) Then ' algunas veces ya exist el precio parametrico instanciado, dado que es susceptible de ser repetido varias veces en una misma partida
                                    codigo_precio_nuevo_concepto = criterio
                                    concepto_hijo = Me.Concepto(codigo_precio_nuevo_concepto)
                                    idx_hijo = concepto_hijo.GetDataLong("idx")
                                Else
                                    ' Otherwise criterio is a template, and text substitution with
                                    ' the current parameters yields the code of the required
                                    ' instance.
                                    codigo_precio_nuevo_concepto = modExpressions.EvaluarExpresionTextoSustitucion(criterio, idx_referencia, parametros, Me)
                                    If ExisteConcepto(codigo_precio_nuevo_concepto) Then 'comprobamos si el precio parametrico cuya instanciacion escondia criterio existe en la Bd
                                        concepto_hijo = Me.Concepto(codigo_precio_nuevo_concepto)
                                        idx_hijo = concepto_hijo.GetDataLong("idx")
                                    Else
                                        ' Codes longer than six characters are split into a
                                        ' parametric root (the first six characters plus '$') and
                                        ' a lowercased parameter suffix; for example, XYZ010AB
                                        ' gives root XYZ010$ and parameters 'ab'. Codes of six
                                        ' characters or fewer stay unresolved and are logged
                                        ' below.
                                        If codigo_precio_nuevo_concepto.Length > 6 Then ' instanciamos el precio parametrico padre
                                            referencia_nueva = codigo_precio_nuevo_concepto.Substring(0, 6) & "$"
                                            raiz_parametros = codigo_precio_nuevo_concepto.Substring(6).ToLower
                                            If ExisteConcepto(referencia_nueva) Then ' pudiera darse el caso de que nos llegue aqui un error de descomposicion del tipo [O , O]
                                                ' The recursive call creates the nested instance in
                                                ' this database, and the instance is then looked up
                                                ' by the computed code.
                                                GenerarInstanciaPrecioParametrico(referencia_nueva, raiz_parametros)
                                                concepto_hijo = Me.Concepto(codigo_precio_nuevo_concepto)
                                                idx_hijo = concepto_hijo.GetDataLong("idx")
                                            Else
                                                ' When the root is missing here and this database's
                                                ' path differs from db_pmt's, the instance is
                                                ' generated in db_pmt and copied across with
                                                ' DescargarConcepto. If db_pmt lacks the root as
                                                ' well, idx_hijo stays 0.
                                                If Not rutaOriginal = db_pmt.rutaOriginal Then
                                                    If db_pmt.ExisteConcepto(referencia_nueva) Then
                                                        db_pmt.GenerarInstanciaPrecioParametrico(referencia_nueva, raiz_parametros)
                                                        DescargarConcepto(db_pmt, codigo_precio_nuevo_concepto, codigo_precio_nuevo_concepto, 0, 100)
                                                        concepto_hijo = Me.Concepto(codigo_precio_nuevo_concepto)
                                                        idx_hijo = concepto_hijo.GetDataLong("idx")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If ' If ExisteConcepto(criterio) Then
                            End If ' If criterio = "%" Then
                            ' idx_hijo is still 0 only when no branch found or created the child,
                            ' so the line is skipped with a log entry instead of failing.
                            If idx_hijo = 0 Then AddLog("No se encuentra el precio paramétrico referencia: " & codigo_precio_nuevo_concepto)
                        End If 'If idx_hijo = 0 Then

                        ' This also covers lines that already had a child concept in the
                        ' reference; those are attached directly.
                        If idx_hijo > 0 Then ' idx_hijo se ha podido modificar en la seccion anterior
                            concepto_hijo = Concepto(idx_hijo)
                            idx_partida = CrearNuevaPartida(id, idx_hijo, orden)
                            partida_nueva = Partida(idx_partida)
                            concepto_hijo.Sumar1Aparicion()
                            ' Percentage children are attached with quantity 0, so their imp_real
                            ' here is 0.
                            If concepto_hijo.esPorcentaje Then cant_real = 0
                            partida_nueva.SetDataDecimal("cant_real", cant_real)
                            precio = concepto_hijo.GetDataPrecio
                            ' The line amount is quantity times the child's price, rounded to
                            ' decDI decimals; for example, 2.5 × 12.40 = 31.00.
                            imp_real = modTools.RoundDec(cant_real * precio, decDI)
                            partida_nueva.SetDataDecimal("imp_real", imp_real)
                            partida_nueva.SetDataString("porcentaje", "0 %")
                            orden = orden + 1
                        End If
                    End If
                Next
                ' Called once, after all lines of the new concept exist.
                hijo.ActualizarPrecio()
            Else ' es un precio unitario --> borrado y valor de las variables $ A,B,C,D
                ' Without children the reference is a unit price: the first entry of its PRECIO
                ' variable, evaluated with the parameters, becomes the price.
                error_en_expresion = False
                precio = ValorParametroDecimal(idx_referencia, "PRECIO", parametros, 1)
                hijo.SetDataDecimal("precio", precio)
            End If

            ud_precio_nuevo_concepto = concepto_referencia.GetDataUnidades
            ' The flag is cleared before each lookup so that a failure in one lookup does not
            ' carry into the next.
            error_en_expresion = False
            descripcion_corta = ValorParametroString(idx_referencia, "RESUMEN", parametros, 1)
            error_en_expresion = False
            descripcion_larga = ValorParametroString(idx_referencia, "TEXTO", parametros, 1)
        Else
            ' For a rejected combination there is no price or unit, and the short text is the
            ' first %E entry, evaluated as a string expression because %E is neither $A–$D nor
            ' RESUMEN/TEXTO.
            precio = 0
            ud_precio_nuevo_concepto = ""
            descripcion_corta = ValorParametroString(idx_referencia, "%E", parametros, 1)
            descripcion_larga = ""
        End If

        ' tipo 'P' keeps the instance out of the unreferenced-concept deletions in
        ' RestaurarIntegridad, and referencia records which parametric concept produced it.
        hijo.SetDataString("codigo", clave)
        hijo.SetDataString("tipo", "P")
        hijo.SetDataString("ud", ud_precio_nuevo_concepto)
        hijo.SetDataString("textocorto", descripcion_corta)
        hijo.SetDataString("textolargo", descripcion_larga)
        hijo.SetDataString("referencia", referencia)

        ' Actualizacion de metadatos
        UpdateDataSet("Conceptos")

    End Sub

    ''' <summary>
    ''' Returns entry number posicion (1-based) of the variable's '|'-separated valores, evaluated
    ''' as a decimal expression; for valores '10|20|30' and posicion 2 it evaluates '20'. A posicion
    ''' of 0 or less sets error_en_expresion and returns 0. If the variable row is missing,
    ''' ExecuteScalar returns Nothing; if posicion is past the last entry, the array index is out of
    ''' range. Both exceptions are logged and give 0.
    ''' </summary>
    Function ValorParametroDecimal(ByVal id_referencia As Long, ByVal variable As String, ByVal parametros As String, posicion As Integer) As Decimal
        Dim SQL As String
        Dim cmd As OleDbCommand
        Dim valor As String
        Dim partes() As String
        Try
            If posicion > 0 Then
                ' OLE DB binds '?' placeholders by order, so the '@nombre' label passed below is
                ' not used for matching.
                SQL = "SELECT valores FROM Variables WHERE [id_concepto]=" & id_referencia & " AND [nombre]=?"
                cmd = New OleDbCommand(SQL, cnn)
                cmd.Parameters.AddWithValue("@nombre", If(variable, ""))
                partes = cmd.ExecuteScalar().ToString.Split("|".ToCharArray)
                valor = partes(posicion - 1)
                ValorParametroDecimal = modExpressions.EvaluarExpresionParametricaDecimal(valor, id_referencia, parametros, Me)
            Else
                error_en_expresion = True
                ValorParametroDecimal = 0
            End If
        Catch ex As Exception
            AddLog("clsPMTv8.ValorParametroDecimal: " & ex.Message)
            ValorParametroDecimal = 0
        End Try
    End Function

    ''' <summary>
    ''' Performs the same lookup as ValorParametroDecimal, but handles the selected entry according
    ''' to the variable. $A to $D return the raw text, RESUMEN and TEXTO go through text
    ''' substitution, and any other name, such as %E, is evaluated as a string expression. Failures
    ''' are logged and give an empty string; a posicion of 0 or less also sets error_en_expresion.
    ''' </summary>
    Function ValorParametroString(ByVal id_referencia As Long, ByVal variable As String, ByVal parametros As String, posicion As Integer) As String
        Dim SQL As String
        Dim cmd As OleDbCommand
        Dim valor As String
        Dim partes() As String
        Try
            If posicion > 0 Then
                SQL = "SELECT valores FROM Variables WHERE [id_concepto]=" & id_referencia & " AND [nombre]=?"
                cmd = New OleDbCommand(SQL, cnn)
                cmd.Parameters.AddWithValue("@nombre", If(variable, ""))
                partes = cmd.ExecuteScalar().ToString.Split("|".ToCharArray)
                valor = partes(posicion - 1)
                ' The names are compared exactly, so only these spellings take the raw or
                ' substitution paths.
                If variable = "$A" Or variable = "$B" Or variable = "$C" Or variable = "$D" Then
                    ValorParametroString = valor
                ElseIf variable = "RESUMEN" Or variable = "TEXTO" Then
                    ValorParametroString = modExpressions.EvaluarExpresionTextoSustitucion(valor, id_referencia, parametros, Me)
                Else
                    ValorParametroString = modExpressions.EvaluarExpresionParametricaString(valor, id_referencia, parametros, Me)
                End If
            Else
                error_en_expresion = True
                ValorParametroString = ""
            End If
        Catch ex As Exception
            AddLog("clsPMTv8.ValorParametroString: " & ex.Message)
            ValorParametroString = ""
        End Try
    End Function

    ''' <summary>
    ''' The inverse of the positional lookup: returns the 1-based index of parametro within the
    ''' variable's valores list, or 0 if it is absent or the lookup fails. For 'a|b|c' and 'b', the
    ''' loop stops with i = 2, which is the posicion that ValorParametroDecimal and
    ''' ValorParametroString expect.
    ''' </summary>
    Function PosicionParametro(ByVal id_referencia As Long, ByVal variable As String, ByVal parametro As String) As Integer
        Dim SQL As String
        Dim cmd As OleDbCommand
        Dim partes() As String
        Dim i As Integer
        Dim bo_encontrado As Boolean
        Try
            SQL = "SELECT valores FROM Variables WHERE [id_concepto]=" & id_referencia & " AND [nombre]=?"
            cmd = New OleDbCommand(SQL, cnn)
            cmd.Parameters.AddWithValue("@nombre", If(variable, ""))
            partes = cmd.ExecuteScalar().ToString.Split("|".ToCharArray)
            i = 0
            bo_encontrado = False
            ' Only the first match counts; i is still incremented after the match, which turns the
            ' 0-based index into a 1-based one.
            While Not bo_encontrado And i < partes.Length
                If partes(i) = parametro Then bo_encontrado = True
                i = i + 1
            End While
            If bo_encontrado = False Then
                PosicionParametro = 0
            Else
                PosicionParametro = i
            End If
        Catch ex As Exception
            AddLog("clsPMTv8.PosicionParametro: " & ex.Message)
            PosicionParametro = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the variable's dimension field as text; a missing row or any error is logged and
    ''' gives an empty string.
    ''' </summary>
    Function DimensionesVariable(ByVal id_referencia As Long, ByVal variable As String) As String
        Dim SQL As String
        Dim cmd As OleDbCommand
        Try
            SQL = "SELECT dimension FROM Variables WHERE [id_concepto]=" & id_referencia & " AND [nombre]=?"
            cmd = New OleDbCommand(SQL, cnn)
            cmd.Parameters.AddWithValue("@nombre", If(variable, ""))
            DimensionesVariable = cmd.ExecuteScalar().ToString
        Catch ex As Exception
            AddLog("clsPMTv8.DimensionesVariable: " & ex.Message)
            DimensionesVariable = ""
        End Try
    End Function

    ''' <summary>
    ''' Counts the matching rows instead of reading a value, so a missing variable gives False
    ''' without an exception; any error is logged and also gives False.
    ''' </summary>
    Function ExisteVariable(ByVal id_referencia As Long, ByVal variable As String) As Boolean
        Dim SQL As String
        Dim cmd As OleDbCommand
        Try
            SQL = "SELECT COUNT(*) AS toal FROM Variables WHERE [id_concepto]=" & id_referencia & " AND [nombre]=?"
            cmd = New OleDbCommand(SQL, cnn)
            cmd.Parameters.AddWithValue("@nombre", If(variable, ""))
            ExisteVariable = (CInt(cmd.ExecuteScalar()) > 0)
        Catch ex As Exception
            AddLog("clsPMTv8.ExisteVariable: " & ex.Message)
            ExisteVariable = False
        End Try
    End Function

    ''' <summary>
    ''' Converts each percentage concept's price from a whole percentage to a fraction, then
    ''' recomputes the decompositions that contain those concepts. Each parent is flagged with
    ''' esNuevo while its percentages are processed, so the second pass visits only the affected
    ''' parents. Afterwards the flag is reset for every concept, including flags set elsewhere.
    ''' DesCorregirPorcentajes reverses the conversion.
    ''' </summary>
    Sub CorregirPorcentajes()
        Dim SQL As String
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView
        Dim id As Long
        Dim i As Integer
        Dim concepto_actual As clsConcepto
        Dim descomposicion As clsDescomposicion
        Dim precio As Decimal

        ' In the OLE DB LIKE syntax '%' is the wildcard and [&%] matches a literal '&' or '%', so
        ' this selects concepts whose code contains either character.
        SQL = "SELECT idx FROM Conceptos WHERE codigo LIKE '%[&%]%'"
        cmd = New OleDbCommand(SQL, cnn)
        da = New OleDbDataAdapter(cmd)
        ds = New DataSet
        da.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))

        For i = 0 To dv.Count - 1
            id = CLng(dv.Item(i)("idx"))
            ' Flags every direct parent of this percentage concept; a parent shared by several
            ' percentages is simply flagged again.
            SQL = "UPDATE Conceptos SET [esNuevo]=True WHERE [idx] IN (SELECT padre FROM Descomposiciones WHERE [hijo]=" & id & ")"
            Ejecutar(SQL)
            concepto_actual = Me.Concepto(id)
            precio = concepto_actual.GetDataPrecio
            ' Converts a percentage price to a fraction, for example 13 to 0.13. Each run divides
            ' again, so it must run exactly once per conversion. The division is not rounded:
            ' 12.34 becomes 0.1234, and undoing that gives 12.34.
            concepto_actual.SetDataDecimal("precio", precio / 100)
        Next
        ' The changed prices are saved before the flagged parents are queried.
        UpdateDataSet("Conceptos")
        ClearDataSet("Conceptos")

        SQL = "SELECT idx FROM Conceptos WHERE [esNuevo]=True"
        cmd = New OleDbCommand(SQL, cnn)
        da = New OleDbDataAdapter(cmd)
        ds = New DataSet
        da.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))

        ' The progress bar is sized by the number of flagged parents.
        frmMain.IniciarBarraProgreso(dv.Count)
        For i = 0 To dv.Count - 1
            frmMain.AsignarPorcentajeProgreso(i)
            id = CLng(dv.Item(i)("idx"))
            concepto_actual = Me.Concepto(id)
            descomposicion = concepto_actual.Descomposicion
            descomposicion.ActualizarPorcentajes()
            ' DoEvents keeps the window and the progress bar responsive during long runs.
            My.Application.DoEvents()
            ' Both tables are written back and cleared after each parent, so each parent's changes
            ' are stored before the next one is processed.
            UpdateDataSet("Conceptos")
            ClearDataSet("Conceptos")
            UpdateDataSet("Descomposiciones")
            ClearDataSet("Descomposiciones")
        Next
        frmMain.DesactivarBarraProgreso()
        UpdateDataSet("Descomposiciones")
        ClearDataSet("Descomposiciones")

        ' Clears esNuevo on every concept, not only on the parents flagged above.
        SQL = "UPDATE Conceptos SET [esNuevo]=False"
        Ejecutar(SQL)

    End Sub

    ''' <summary>
    ''' Reverses CorregirPorcentajes: multiplies each percentage price by 100 and rounds to two
    ''' decimals, so 0.1234 becomes 12.34 and 0.13 becomes 13.00. It then recomputes the flagged
    ''' parents with ActualizarPorcentajes_v6. Each call multiplies again, so every call must match
    ''' one earlier conversion.
    ''' </summary>
    Sub DesCorregirPorcentajes()
        Dim SQL As String
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView
        Dim id As Long
        Dim i As Integer
        Dim concepto_actual As clsConcepto
        Dim descomposicion As clsDescomposicion
        Dim precio As Decimal

        SQL = "SELECT idx FROM Conceptos WHERE codigo LIKE '%[&%]%'"
        cmd = New OleDbCommand(SQL, cnn)
        da = New OleDbDataAdapter(cmd)
        ds = New DataSet
        da.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))

        For i = 0 To dv.Count - 1
            id = CLng(dv.Item(i)("idx"))
            SQL = "UPDATE Conceptos SET [esNuevo]=True WHERE [idx] IN (SELECT padre FROM Descomposiciones WHERE [hijo]=" & id & ")"
            Ejecutar(SQL)
            concepto_actual = Me.Concepto(id)
            precio = concepto_actual.GetDataPrecio
            concepto_actual.SetDataDecimal("precio", RoundDec(precio * 100, 2))
        Next
        UpdateDataSet("Conceptos")
        ClearDataSet("Conceptos")

        SQL = "SELECT idx FROM Conceptos WHERE [esNuevo]=True"
        cmd = New OleDbCommand(SQL, cnn)
        da = New OleDbDataAdapter(cmd)
        ds = New DataSet
        da.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))

        frmMain.IniciarBarraProgreso(dv.Count)
        For i = 0 To dv.Count - 1
            frmMain.AsignarPorcentajeProgreso(i)
            id = CLng(dv.Item(i)("idx"))
            concepto_actual = Me.Concepto(id)
            descomposicion = concepto_actual.Descomposicion
            descomposicion.ActualizarPorcentajes_v6()
            My.Application.DoEvents()
            UpdateDataSet("Conceptos")
            ClearDataSet("Conceptos")
            UpdateDataSet("Descomposiciones")
            ClearDataSet("Descomposiciones")
        Next
        frmMain.DesactivarBarraProgreso()
        UpdateDataSet("Descomposiciones")
        ClearDataSet("Descomposiciones")

        SQL = "UPDATE Conceptos SET [esNuevo]=False"
        Ejecutar(SQL)

    End Sub

    ''' <summary>
    ''' Renames attachment folders from a name based on the concept code to one based on its idx;
    ''' for example, folder ABC001 under rutaAdjuntos becomes folder 42 for concept idx 42. A folder
    ''' is renamed only when the code-named folder exists and no idx-named folder does, so an
    ''' existing idx folder is never overwritten.
    ''' </summary>
    Sub RenombrarCarpetasArchivosAdjuntos()
        Dim SQL As String
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView
        Dim id As Long
        Dim codigo_concepto As String
        Dim i As Integer
        Dim ruta_adjunto_con_nombre_por_codigo As String
        Dim ruta_adjunto_con_nombre_por_id As String

        Try
            SQL = "SELECT idx FROM Conceptos WHERE (adjuntos<>'')"
            cmd = New OleDbCommand(SQL, cnn)
            da = New OleDbDataAdapter(cmd)
            ds = New DataSet
            da.Fill(ds, "Conceptos")
            ' The environment is deactivated before the loop and reactivated on both the normal
            ' path and the exception path.
            DesactivarEntorno()
            frmMain.Cursor = Cursors.WaitCursor
            dv = New DataView(ds.Tables("Conceptos"))
            frmMain.IniciarBarraProgreso(dv.Count)
            For i = 0 To dv.Count - 1
                frmMain.AsignarPorcentajeProgreso(i)
                id = CLng(dv.Item(i)("idx"))
                codigo_concepto = Concepto(id).GetDataCodigo
                ruta_adjunto_con_nombre_por_codigo = Me.rutaAdjuntos & "\" & codigo_concepto
                ruta_adjunto_con_nombre_por_id = Me.rutaAdjuntos & "\" & id
                If modFileManager.ExisteCarpeta(ruta_adjunto_con_nombre_por_codigo) Then
                    If Not modFileManager.ExisteCarpeta(ruta_adjunto_con_nombre_por_id) Then
                        modFileManager.RenombrarCarpeta(ruta_adjunto_con_nombre_por_codigo, id.ToString)
                    End If
                End If
            Next
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ActivarEntorno()
            ClearDataSet("Conceptos")
        Catch ex As Exception
            AddLog("clsPMTv8.RenombrarCarpetasArchivosAdjuntos: " & ex.Message)
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ActivarEntorno()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes rows left dangling by earlier deletions: lines whose child is gone, concepts whose
    ''' tipo contains neither P nor $ and that are no line's child, lines whose nonzero parent is
    ''' gone, and attachments of missing concepts. Each deletion can orphan further rows, so the
    ''' concept and line deletions are repeated to clear a few more levels; deeper chains may need
    ''' another call.
    ''' </summary>
    Sub RestaurarIntegridad()
        Dim SQL As String
        Try
            frmMain.txtInfo.Text = ""
            frmMain.IniciarBarraProgreso(100)
            frmMain.AsignarPorcentajeProgreso(20)
            SQL = "DELETE * FROM Descomposiciones WHERE (NOT [hijo] IN (SELECT idx FROM Conceptos))"
            Ejecutar(SQL)
            frmMain.AsignarPorcentajeProgreso(40)
            ' Concepts whose tipo contains P or $ are kept even when no line uses them.
            SQL = "DELETE * FROM Conceptos WHERE (NOT [tipo] LIKE '%P%') AND (NOT [tipo] LIKE '%$%') AND (NOT [idx] IN (SELECT DISTINCT [hijo] FROM Descomposiciones))"
            Ejecutar(SQL)
            frmMain.AsignarPorcentajeProgreso(60)
            ' Lines with padre 0 are never deleted by this statement.
            SQL = "DELETE * FROM Descomposiciones WHERE (padre > 0) AND (NOT [padre] IN (SELECT [idx] FROM Conceptos))"
            pmt.Ejecutar(SQL)
            SQL = "DELETE * FROM Conceptos WHERE (NOT [tipo] LIKE '%P%') AND (NOT [tipo] LIKE '%$%') AND (NOT [idx] IN (SELECT DISTINCT [hijo] FROM Descomposiciones))"
            Ejecutar(SQL)
            frmMain.AsignarPorcentajeProgreso(80)
            ' The same sequence runs a second time to catch rows orphaned by the first round's
            ' deletions.
            SQL = "DELETE * FROM Descomposiciones WHERE (NOT [hijo] IN (SELECT idx FROM Conceptos))"
            Ejecutar(SQL)
            frmMain.AsignarPorcentajeProgreso(40)
            SQL = "DELETE * FROM Conceptos WHERE (NOT [tipo] LIKE '%P%') AND (NOT [tipo] LIKE '%$%') AND (NOT [idx] IN (SELECT DISTINCT [hijo] FROM Descomposiciones))"
            Ejecutar(SQL)
            frmMain.AsignarPorcentajeProgreso(60)
            SQL = "DELETE * FROM Descomposiciones WHERE (padre > 0) AND (NOT [padre] IN (SELECT [idx] FROM Conceptos))"
            pmt.Ejecutar(SQL)
            SQL = "DELETE * FROM Conceptos WHERE (NOT [tipo] LIKE '%P%') AND (NOT [tipo] LIKE '%$%') AND (NOT [idx] IN (SELECT DISTINCT [hijo] FROM Descomposiciones))"
            Ejecutar(SQL)
            frmMain.AsignarPorcentajeProgreso(80)
            ' Attachments are matched to concepts through id_referencia here.
            SQL = "DELETE * FROM Adjuntos WHERE (NOT [id_referencia] IN (SELECT idx FROM Conceptos))"
            Ejecutar(SQL)
            frmMain.AsignarPorcentajeProgreso(100)
        Catch ex As Exception
            AddLog("clsPMTv8.ChequerElementosPerdidos: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds decomposition lines in which a concept contains itself. If that concept no longer
    ''' exists, all its lines are deleted; otherwise only the self line is removed, the price is
    ''' recomputed, the concept is flagged esNuevo and the user is warned. Attachments of missing
    ''' concepts are then deleted. After any change the data is saved and the check runs again on
    ''' pmt; when nothing was changed, ActualizarPresupuesto runs instead.
    ''' </summary>
    Sub ChequearElementosPerdidos()
        Dim SQL As String
        Dim cmd As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView
        Dim idx_concepto As Long
        Dim i As Integer
        Dim bo_actualizacion_necesaria As Boolean

        Try
            bo_actualizacion_necesaria = False
            frmMain.txtInfo.Text = ""
            frmMain.IniciarBarraProgreso(100)
            ' DISTINCT returns each self-containing concept once, even if it holds itself on
            ' several lines.
            SQL = "SELECT DISTINCT padre FROM Descomposiciones WHERE (padre = hijo)"
            cmd = New OleDbCommand(SQL, cnn)
            da = New OleDbDataAdapter(cmd)
            ds = New DataSet
            da.Fill(ds, "Padres")
            DesactivarEntorno()
            frmMain.Cursor = Cursors.WaitCursor
            dv = New DataView(ds.Tables("Padres"))
            For i = 0 To dv.Count - 1
                idx_concepto = CLng(dv.Item(i)("padre"))
                If ExisteConcepto(idx_concepto) = False Then
                    SQL = "DELETE * FROM Descomposiciones WHERE [padre]=" & idx_concepto
                    Ejecutar(SQL)
                    bo_actualizacion_necesaria = True
                Else
                    ' Deletes only the self reference; the concept's other lines stay.
                    SQL = "DELETE * FROM Descomposiciones WHERE [padre]=" & idx_concepto & " AND [hijo]=" & idx_concepto
                    Ejecutar(SQL)
                    Concepto(idx_concepto).ActualizarPrecio()
                    Concepto(idx_concepto).SetDataBoolean("esNuevo", True) ' Para que Durante Actualizacion se reestructure la Descomposicion
                    bo_actualizacion_necesaria = True
                    MessageBox.Show("El concepto " & Concepto(idx_concepto).GetDataCodigo & " se contenía a si mismo. Revise su descomposición.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                My.Application.DoEvents()
            Next
            frmMain.AsignarPorcentajeProgreso(99)
            frmMain.Refresh()

            ' Attachments are matched to concepts through id_concepto here.
            SQL = "SELECT DISTINCT id_concepto FROM Adjuntos"
            cmd = New OleDbCommand(SQL, cnn)
            da = New OleDbDataAdapter(cmd)
            ds = New DataSet
            da.Fill(ds, "Conceptos")
            DesactivarEntorno()
            frmMain.Cursor = Cursors.WaitCursor
            dv = New DataView(ds.Tables("Conceptos"))
            For i = 0 To dv.Count - 1
                idx_concepto = CLng(dv.Item(i)("id_concepto"))
                If ExisteConcepto(idx_concepto) = False Then
                    SQL = "DELETE * FROM Adjuntos WHERE [id_concepto]=" & idx_concepto
                    Ejecutar(SQL)
                    bo_actualizacion_necesaria = True
                End If
                My.Application.DoEvents()
            Next

            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ActivarEntorno()
            ' Saving is done by triggering the File Save menu item's click.
            If bo_actualizacion_necesaria Then
                frmMain.mnuFileSave.PerformClick()
                pmt.ChequearElementosPerdidos()
            Else
                pmt.ActualizarPresupuesto()
            End If
        Catch ex As Exception
            AddLog("clsPMTv8.ChequerElementosPerdidos: " & ex.Message)
        End Try
    End Sub

End Class
