' Reduces token lists of Decimal expressions to a single value and checks expressions for
' references to concepts stored in the project database. ProcesarTokensAlgebraicosSP works on the
' token array in place through ordered precedence passes: power, then multiply and divide, then
' add and subtract, then at most two comparisons that yield 1 or 0. The two reference checks
' tokenize with LeerTokensExpresionAlgebraica, resolve concept tokens through pmt and query
' Descomposiciones over pmt.cnn, and one of them recurses through line expressions.
' EvaluarExpresionFormula tokenizes with LeerTokensFormula, swaps variable and boolean tokens for
' numbers, and evaluates them with ProcesarTokensAlgebraicos. Every function resets or sets the
' module-level flag error_en_expresion, so callers must read it after each call, because a failure
' returns 0 or False rather than throwing.
Partial Module modExpressions


    ''' <summary>
    ''' Token kinds as used here are tipo 1 operator (subtipo 0 '+', 1 '-', 2 '*', 3 '/', 4 '^', 5
    ''' to 10 comparisons) and tipo 3 number. Both arguments are ByRef because the list is rewritten
    ''' in place: each reduction stores its result in the left operand and shifts later tokens left.
    ''' Example: [2, ^, 3, *, 4] becomes [8, *, 4] after the power pass, then [32], and 32 is
    ''' returned. On any error the function exits with no Return, so it yields 0 and leaves the
    ''' array partly reduced.
    ''' </summary>
    Function ProcesarTokensAlgebraicosSP(ByRef lista_tokens() As TokenDecimal, ByRef total_tokens As Integer) As Decimal

        Try
            ' An empty list is a syntax error, and the function result stays at 0.
            If total_tokens = 0 Then
                error_en_expresion = True : Exit Function
            End If

            Dim pos, i As Integer

            'Operador potencia
            pos = 0
            ' pos only moves forward when nothing is reduced, so after a reduction the next
            ' operator lands at the same pos. Chained powers therefore run left to right: 2 ^ 3 ^
            ' 2 gives (2^3)^2 = 64.
            Do While pos < total_tokens
                If lista_tokens(pos).tipo = 1 AndAlso lista_tokens(pos).subtipo = 4 Then
                    '^
                    If pos = 0 Or pos = total_tokens - 1 Then error_en_expresion = True : Exit Function
                    ' The left side must already be a number, and the right side may be a number
                    ' or a sign operator that is folded in below.
                    If lista_tokens(pos - 1).tipo <> 3 Or (lista_tokens(pos + 1).tipo <> 3 And lista_tokens(pos + 1).tipo <> 1) Then
                        error_en_expresion = True : Exit Function
                    End If

                    ' A sign right after the operator, as in 2 ^ - 3, is merged into one number
                    ' token: the sign token becomes tipo 3 holding the signed value of the next
                    ' token, so [2, ^, -, 3] becomes [2, ^, -3].
                    If lista_tokens(pos + 1).tipo = 1 Then
                        ' Only '+' or '-' may act as a unary sign, and any other operator here is
                        ' an error.
                        If lista_tokens(pos + 1).subtipo <> 0 And lista_tokens(pos + 1).subtipo <> 1 Then
                            error_en_expresion = True : Exit Function
                        End If
                        ' The sign needs an operand after it, so a sign in the last slot is
                        ' rejected.
                        If pos = total_tokens - 2 Then error_en_expresion = True : Exit Function
                        If lista_tokens(pos + 2).tipo <> 3 Then
                            error_en_expresion = True : Exit Function
                        End If

                        lista_tokens(pos + 1).tipo = 3
                        If lista_tokens(pos + 1).subtipo = 0 Then
                            lista_tokens(pos + 1).valor = lista_tokens(pos + 2).valor
                        Else
                            lista_tokens(pos + 1).valor = -lista_tokens(pos + 2).valor
                        End If
                        'Eliminación del descriptor de signo
                        For i = pos + 3 To total_tokens - 1
                            lista_tokens(i - 1) = lista_tokens(i)
                        Next
                        ' The shift is by one only, because the sign token now holds the value and
                        ' just the original operand token is dropped.
                        total_tokens -= 1
                    End If

                    Dim v As Decimal = lista_tokens(pos - 1).valor
                    Dim r As Decimal = lista_tokens(pos + 1).valor
                    ' VB's ^ works on Double, so the Decimals are widened, raised, and converted
                    ' back to Decimal, with Double precision.
                    lista_tokens(pos - 1).valor = v ^ r

                    'Eliminación del signo y el siguiente operando-objetivo
                    For i = pos + 2 To total_tokens - 1
                        ' Shifting by two drops the operator and the right operand, leaving the
                        ' result at pos - 1, where the next operator can use it as its left side.
                        lista_tokens(i - 2) = lista_tokens(i)
                    Next
                    total_tokens -= 2
                Else
                    pos += 1
                End If
            Loop

            'Operador multiplicar y dividir
            pos = 0
            ' Multiply and divide share one left-to-right pass, so they have equal precedence: 8 /
            ' 2 * 4 becomes [4, *, 4] and then 16.
            Do While pos < total_tokens
                If lista_tokens(pos).tipo = 1 Then
                    If lista_tokens(pos).subtipo = 2 Then
                        '*
                        If pos = 0 Or pos = total_tokens - 1 Then error_en_expresion = True : Exit Function
                        ' Same operand checks as the power pass, because '^' has already been
                        ' reduced away and operands must now be plain numbers.
                        If lista_tokens(pos - 1).tipo <> 3 Or (lista_tokens(pos + 1).tipo <> 3 And lista_tokens(pos + 1).tipo <> 1) Then
                            error_en_expresion = True : Exit Function
                        End If

                        If lista_tokens(pos + 1).tipo = 1 Then
                            If lista_tokens(pos + 1).subtipo <> 0 And lista_tokens(pos + 1).subtipo <> 1 Then
                                error_en_expresion = True : Exit Function
                            End If
                            If pos = total_tokens - 2 Then error_en_expresion = True : Exit Function
                            If lista_tokens(pos + 2).tipo <> 3 Then
                                error_en_expresion = True : Exit Function
                            End If

                            lista_tokens(pos + 1).tipo = 3
                            If lista_tokens(pos + 1).subtipo = 0 Then
                                lista_tokens(pos + 1).valor = lista_tokens(pos + 2).valor
                            Else
                                lista_tokens(pos + 1).valor = -lista_tokens(pos + 2).valor
                            End If
                            'Eliminación del descriptor de signo
                            For i = pos + 3 To total_tokens - 1
                                lista_tokens(i - 1) = lista_tokens(i)
                            Next
                            total_tokens -= 1
                        End If

                        Dim v As Decimal = lista_tokens(pos - 1).valor
                        Dim r As Decimal = lista_tokens(pos + 1).valor
                        ' The product goes into the left operand slot, and the shift below removes
                        ' the operator and right operand.
                        lista_tokens(pos - 1).valor = v * r

                        'Eliminación del signo y el siguiente operando-objetivo
                        For i = pos + 2 To total_tokens - 1
                            lista_tokens(i - 2) = lista_tokens(i)
                        Next
                        ' pos is not advanced, so a following '*' or '/' at the same index is
                        ' handled on the next iteration.
                        total_tokens -= 2
                    ElseIf lista_tokens(pos).subtipo = 3 Then
                        '/
                        If pos = 0 Or pos = total_tokens - 1 Then error_en_expresion = True : Exit Function
                        ' Division repeats the multiplication layout so that signed divisors such
                        ' as 6 / - 2 are accepted.
                        If lista_tokens(pos - 1).tipo <> 3 Or (lista_tokens(pos + 1).tipo <> 3 And lista_tokens(pos + 1).tipo <> 1) Then
                            error_en_expresion = True : Exit Function
                        End If

                        If lista_tokens(pos + 1).tipo = 1 Then
                            If lista_tokens(pos + 1).subtipo <> 0 And lista_tokens(pos + 1).subtipo <> 1 Then
                                error_en_expresion = True : Exit Function
                            End If
                            If pos = total_tokens - 2 Then error_en_expresion = True : Exit Function
                            If lista_tokens(pos + 2).tipo <> 3 Then
                                error_en_expresion = True : Exit Function
                            End If

                            lista_tokens(pos + 1).tipo = 3
                            If lista_tokens(pos + 1).subtipo = 0 Then
                                lista_tokens(pos + 1).valor = lista_tokens(pos + 2).valor
                            Else
                                lista_tokens(pos + 1).valor = -lista_tokens(pos + 2).valor
                            End If
                            'Eliminación del descriptor de signo
                            For i = pos + 3 To total_tokens - 1
                                lista_tokens(i - 1) = lista_tokens(i)
                            Next
                            total_tokens -= 1
                        End If

                        Dim v As Decimal = lista_tokens(pos - 1).valor
                        Dim r As Decimal = lista_tokens(pos + 1).valor
                        ' Decimal division by zero throws, and the Catch below logs it and sets
                        ' the error flag.
                        lista_tokens(pos - 1).valor = v / r

                        'Eliminación del signo y el siguiente operando-objetivo
                        For i = pos + 2 To total_tokens - 1
                            lista_tokens(i - 2) = lista_tokens(i)
                        Next
                        total_tokens -= 2
                    Else
                        ' '+', '-' and comparison operators are skipped here and left for the
                        ' later passes.
                        pos += 1
                    End If
                Else
                    pos += 1
                End If
            Loop

            'Operador suma y resta
            pos = 0
            ' A leading sign is handled before the binary loop, so the loop never has to look left
            ' of index 0 for it. Example: [-, 5, +, 2] becomes [-5, +, 2], which gives 3.
            If lista_tokens(0).tipo = 1 Then
                If lista_tokens(0).subtipo = 1 Then
                    '-
                    If total_tokens < 2 Then
                        error_en_expresion = True : Exit Function
                    End If
                    ' The leading minus may only negate a number token.
                    If lista_tokens(1).tipo <> 3 Then
                        error_en_expresion = True : Exit Function
                    End If
                    lista_tokens(1).valor = -lista_tokens(1).valor
                    'Eliminación del signo
                    For i = 1 To total_tokens - 1
                        lista_tokens(i - 1) = lista_tokens(i)
                    Next
                    total_tokens -= 1
                ElseIf lista_tokens(0).subtipo = 0 Then
                    'Unario de doble positivo
                    If total_tokens = 1 Then
                        error_en_expresion = True : Exit Function
                    End If

                    'Eliminación del signo
                    For i = 1 To total_tokens - 1
                        lista_tokens(i - 1) = lista_tokens(i)
                    Next
                    total_tokens -= 1
                End If
            End If

            '"pos" ya debe apuntar al siguiente token de resto de la expresión
            Do While pos < total_tokens
                ' Binary '+' requires a number on its left, and pos = 0 can only be reached here
                ' after the leading sign has been consumed above.
                If lista_tokens(pos).tipo = 1 AndAlso lista_tokens(pos).subtipo = 0 Then
                    '+
                    If pos = total_tokens - 1 Then error_en_expresion = True : Exit Function
                    ' Operand rules match the earlier passes: a number on the left, and a number
                    ' or a foldable sign on the right.
                    If lista_tokens(pos - 1).tipo <> 3 Or (lista_tokens(pos + 1).tipo <> 3 And lista_tokens(pos + 1).tipo <> 1) Then
                        error_en_expresion = True : Exit Function
                    End If

                    ' Folds a signed right operand such as 4 + - 1 into [4, +, -1] before adding.
                    If lista_tokens(pos + 1).tipo = 1 Then
                        If lista_tokens(pos + 1).subtipo <> 0 And lista_tokens(pos + 1).subtipo <> 1 Then
                            error_en_expresion = True : Exit Function
                        End If
                        If pos = total_tokens - 2 Then error_en_expresion = True : Exit Function
                        If lista_tokens(pos + 2).tipo <> 3 Then
                            error_en_expresion = True : Exit Function
                        End If

                        lista_tokens(pos + 1).tipo = 3
                        If lista_tokens(pos + 1).subtipo = 0 Then
                            lista_tokens(pos + 1).valor = lista_tokens(pos + 2).valor
                        Else
                            lista_tokens(pos + 1).valor = -lista_tokens(pos + 2).valor
                        End If
                        'Eliminación del descriptor de signo
                        For i = pos + 3 To total_tokens - 1
                            lista_tokens(i - 1) = lista_tokens(i)
                        Next
                        total_tokens -= 1
                    End If

                    Dim v As Decimal = lista_tokens(pos - 1).valor
                    Dim r As Decimal = lista_tokens(pos + 1).valor
                    ' Addition and subtraction run left to right in one pass: 10 - 3 + 2 becomes
                    ' [7, +, 2] and then 9.
                    lista_tokens(pos - 1).valor = v + r

                    'Eliminación del signo y el siguiente operando-objetivo
                    For i = pos + 2 To total_tokens - 1
                        lista_tokens(i - 2) = lista_tokens(i)
                    Next
                    total_tokens -= 2
                ElseIf lista_tokens(pos).tipo = 1 AndAlso lista_tokens(pos).subtipo = 1 Then
                    '-
                    If pos = 0 Or pos = total_tokens - 1 Then error_en_expresion = True : Exit Function
                    ' Comparison subtipos start at 5, so a '-' right after one is a unary minus on
                    ' the right side of the comparison: [3, <, -, 2] becomes [3, <, -2].
                    If lista_tokens(pos - 1).tipo = 1 AndAlso lista_tokens(pos - 1).subtipo >= 5 Then
                        'Signo negativo tras un operador de comparación
                        If lista_tokens(pos + 1).tipo <> 3 Then
                            error_en_expresion = True : Exit Function
                        End If
                        lista_tokens(pos + 1).valor = -lista_tokens(pos + 1).valor
                        'Eliminación del signo
                        For i = pos + 1 To total_tokens - 1
                            lista_tokens(i - 1) = lista_tokens(i)
                        Next
                        total_tokens -= 1
                        ' Continue Do keeps pos in place, and the token now at pos is the negated
                        ' number, which the Else branch then passes over.
                        Continue Do
                    End If
                    ' From here on the '-' is binary, so its left neighbour must be a number.
                    If lista_tokens(pos - 1).tipo <> 3 Or (lista_tokens(pos + 1).tipo <> 3 And lista_tokens(pos + 1).tipo <> 1) Then
                        error_en_expresion = True : Exit Function
                    End If

                    If lista_tokens(pos + 1).tipo = 1 Then
                        If lista_tokens(pos + 1).subtipo <> 0 And lista_tokens(pos + 1).subtipo <> 1 Then
                            'Funciones unarias dejarlas para depués
                            error_en_expresion = True : Exit Function
                        End If
                        If pos = total_tokens - 2 Then error_en_expresion = True : Exit Function
                        If lista_tokens(pos + 2).tipo <> 3 Then
                            error_en_expresion = True : Exit Function
                        End If

                        lista_tokens(pos + 1).tipo = 3
                        If lista_tokens(pos + 1).subtipo = 0 Then
                            lista_tokens(pos + 1).valor = lista_tokens(pos + 2).valor
                        Else
                            lista_tokens(pos + 1).valor = -lista_tokens(pos + 2).valor
                        End If
                        'Eliminación del descriptor de signo
                        For i = pos + 3 To total_tokens - 1
                            lista_tokens(i - 1) = lista_tokens(i)
                        Next
                        total_tokens -= 1
                    End If

                    Dim v As Decimal = lista_tokens(pos - 1).valor
                    Dim r As Decimal = lista_tokens(pos + 1).valor
                    ' The difference goes into the left operand, and the two tokens after it are
                    ' removed.
                    lista_tokens(pos - 1).valor = v - r

                    'Eliminación del signo y el siguiente operando-objetivo
                    For i = pos + 2 To total_tokens - 1
                        lista_tokens(i - 2) = lista_tokens(i)
                    Next
                    total_tokens -= 2
                Else
                    ' Comparison operators are kept in place for the conditional stage below.
                    pos += 1
                End If
            Loop

            ' With one token left the expression was purely arithmetic, and its value is the
            ' result.
            If total_tokens = 1 Then
                'Devuelve el resultado numérico (típico)
                Return lista_tokens(0).valor
            End If

            'Expresión condicional aritmética ternaria <, >, =, <=, >=, <>
            Dim condicional_ok As Boolean = False
            ' Three tokens must be number, comparison, number, and the result is 1 if the
            ' comparison holds, else 0. Example: [3, <=, 5] gives 1.
            If total_tokens = 3 Then
                'Expresión de ternario
                If lista_tokens(0).tipo <> 3 Or lista_tokens(1).tipo <> 1 Or lista_tokens(2).tipo <> 3 Then
                    error_en_expresion = True : Exit Function
                End If

                ' The subtipo codes 5 to 10 map to the comparisons noted per case, and an
                ' unmatched subtipo leaves condicional_ok False.
                Select Case lista_tokens(1).subtipo
                    Case 5 '<
                        condicional_ok = lista_tokens(0).valor < lista_tokens(2).valor
                    Case 6 '>
                        condicional_ok = lista_tokens(0).valor > lista_tokens(2).valor
                    Case 7 '= 
                        condicional_ok = lista_tokens(0).valor = lista_tokens(2).valor
                    Case 8 '<=
                        condicional_ok = lista_tokens(0).valor <= lista_tokens(2).valor
                    Case 9 '>=
                        condicional_ok = lista_tokens(0).valor >= lista_tokens(2).valor
                    Case 10 '<> 
                        condicional_ok = lista_tokens(0).valor <> lista_tokens(2).valor
                End Select

            ElseIf total_tokens = 5 Then
                'Expresión de 2 condicionales ternarios
                If lista_tokens(0).tipo <> 3 Or lista_tokens(1).tipo <> 1 Or lista_tokens(2).tipo <> 3 _
                    Or lista_tokens(3).tipo <> 1 Or lista_tokens(4).tipo <> 3 Then
                    error_en_expresion = True : Exit Function
                End If

                ' Two comparisons form a range test, and both must point the same way. Example: 1
                ' < 2 <= 2 gives True And True, so 1, while mixed pairs such as < then > are
                ' rejected.
                If lista_tokens(1).subtipo = 5 And lista_tokens(3).subtipo = 5 Then
                    '<...<
                    condicional_ok = lista_tokens(0).valor < lista_tokens(2).valor And _
                                        lista_tokens(2).valor < lista_tokens(4).valor
                ElseIf lista_tokens(1).subtipo = 5 And lista_tokens(3).subtipo = 8 Then
                    '<...<=
                    condicional_ok = lista_tokens(0).valor < lista_tokens(2).valor And _
                                        lista_tokens(2).valor <= lista_tokens(4).valor
                ElseIf lista_tokens(1).subtipo = 8 And lista_tokens(3).subtipo = 5 Then
                    '<=...<
                    condicional_ok = lista_tokens(0).valor <= lista_tokens(2).valor And _
                                        lista_tokens(2).valor < lista_tokens(4).valor
                ElseIf lista_tokens(1).subtipo = 6 And lista_tokens(3).subtipo = 6 Then
                    '>...>
                    condicional_ok = lista_tokens(0).valor > lista_tokens(2).valor And _
                                        lista_tokens(2).valor > lista_tokens(4).valor
                ElseIf lista_tokens(1).subtipo = 6 And lista_tokens(3).subtipo = 9 Then
                    '>...>=
                    condicional_ok = lista_tokens(0).valor > lista_tokens(2).valor And _
                                        lista_tokens(2).valor >= lista_tokens(4).valor
                ElseIf lista_tokens(1).subtipo = 9 And lista_tokens(3).subtipo = 6 Then
                    '>=...>
                    condicional_ok = lista_tokens(0).valor >= lista_tokens(2).valor And _
                                        lista_tokens(2).valor > lista_tokens(4).valor
                Else
                    'Sin operador reconocido
                    error_en_expresion = True : Exit Function
                End If
            Else
                'Error lexicografico, las condiciones no son de 2 ó 1 operadores ternarios con la sintaxis correcta
                error_en_expresion = True : Exit Function
            End If

            ' The count is reported back as one token so the caller sees a single result, even
            ' though the slots themselves are not overwritten with it.
            total_tokens = 1
            If condicional_ok Then
                Return 1
            Else
                Return 0
            End If


        Catch ex As Exception
            ' Any exception, such as an index outside the array from a badly formed token sequence
            ' or a division by zero, is logged and flagged, and the function yields 0.
            AddLog("modExpressions.ProcesarTokensAlgebraicosSP: " & ex.Message)
            error_en_expresion = True : Exit Function
        End Try

    End Function


    ''' <summary>
    ''' Returns True when the expression names codigo_partida directly, or when a concept it names
    ''' is a child, in Descomposiciones, of an item whose type-3 line expressions in LineasMedicion
    ''' (modo "REAL") or LineasCertificacion (any other modo) lead back to it through recursion. A
    ''' tokenizing error returns False, and an exception is logged and also yields False.
    ''' </summary>
    Function contieneReferenciaCiclica(ByVal expresion As String, ByVal codigo_partida As String, ByVal modo As String) As Boolean
        Try
            ' Each recursive call resets the shared flag before tokenizing its own expression.
            error_en_expresion = False

            Dim lista_tokens() As TokenDecimal
            ' ReDim Preserve on an unallocated array just creates a one-element array, so the
            ' tokenizer receives a real array to fill.
            ReDim Preserve lista_tokens(0)
            ' Decimal commas become dots before tokenizing, so "1,5" is read as 1.5.
            Dim total_tokens As Integer = LeerTokensExpresionAlgebraica(expresion.Replace(",", "."), lista_tokens)

            If error_en_expresion Then Return False

            Dim i As Integer = 0
            Dim codigo As String
            Dim con As clsConcepto

            Dim existe As Boolean = False

            ' The scan stops at the first reference found.
            Do While i < total_tokens And Not existe
                If lista_tokens(i).tipo = 2 Then
                    ' Codes are compared in upper case, so codigo_partida must also be upper case
                    ' for the self-reference test below to match.
                    codigo = lista_tokens(i).codigo.ToUpper
                    If pmt.ExisteConcepto(codigo) Then
                        con = pmt.Concepto(codigo)

                        'Partida del token
                        Dim idx_partida As Long = con.GetDataLong("idx")

                        ' A direct mention of the item being edited counts as a cycle straight
                        ' away.
                        If codigo = codigo_partida Then
                            'Referencia ciclica evidente(autoreferencia)
                            existe = True
                        Else
                            'Memorizacion de todas las partidas de primer nivel que dependen del token
                            Dim cmd As System.Data.OleDb.OleDbCommand
                            Dim dta As System.Data.OleDb.OleDbDataAdapter
                            Dim dts As System.Data.DataSet
                            Dim dv_descomposicion As DataView
                            Dim dv_descomposicion_hijo As DataView

                            Dim consulta As String

                            'Partidas que usan a la partida
                            '####################################################################################
                            consulta = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & idx_partida

                            ' The query runs on the shared connection pmt.cnn, and each row it
                            ' returns is a parent item that uses the token's item as a child.
                            cmd = New System.Data.OleDb.OleDbCommand(consulta, pmt.cnn)
                            dta = New System.Data.OleDb.OleDbDataAdapter(cmd)
                            dts = New System.Data.DataSet
                            ' Fill opens and closes the connection itself if it is closed.
                            dta.Fill(dts, "Descomposiciones")
                            dv_descomposicion = New System.Data.DataView(dts.Tables("Descomposiciones"))

                            Dim k, l As Integer
                            For k = 0 To dv_descomposicion.Count - 1
                                ' Each parent's idx selects that parent's type-3 lines in the
                                ' table chosen by modo.
                                Dim idx_partida_padre As Long = dv_descomposicion(k)("idx")

                                'Consulta para cada partida usando al token
                                'Descripcion de la linea de tipo partida
                                '###############################################################
                                If modo = "REAL" Then
                                    consulta = "SELECT descripcion FROM LineasMedicion WHERE [tipo]=3 AND [partida]=" & idx_partida_padre
                                    dta = New System.Data.OleDb.OleDbDataAdapter(consulta, pmt.cnn)
                                    ' The same DataSet is reused for each parent, so the table is
                                    ' cleared first to keep rows of the previous parent from
                                    ' piling up in the view.
                                    If dts.Tables.Contains("LineasMedicion") Then dts.Tables("LineasMedicion").Clear()
                                    dta.Fill(dts, "LineasMedicion")
                                    dv_descomposicion_hijo = New System.Data.DataView(dts.Tables("LineasMedicion"))
                                Else
                                    consulta = "SELECT descripcion FROM LineasCertificacion WHERE [tipo]=3 AND [partida]=" & idx_partida_padre
                                    dta = New System.Data.OleDb.OleDbDataAdapter(consulta, pmt.cnn)
                                    If dts.Tables.Contains("LineasCertificacion") Then dts.Tables("LineasCertificacion").Clear()
                                    dta.Fill(dts, "LineasCertificacion")
                                    dv_descomposicion_hijo = New System.Data.DataView(dts.Tables("LineasCertificacion"))
                                End If

                                l = 0
                                ' Checks each line of the parent until one leads to a cycle.
                                Do While l < dv_descomposicion_hijo.Count And Not existe
                                    Dim expresion_linea As String = dv_descomposicion_hijo(l)("descripcion").ToString
                                    'recursivo
                                    existe = contieneReferenciaCiclica(expresion_linea, codigo_partida, modo)
                                    l += 1
                                Loop
                            Next
                            '####################################################################################
                            'Salida
                        End If

                    End If
                End If
                i += 1
            Loop

            ' Reaches here with False if no concept token is found in pmt or no path leads back to
            ' codigo_partida.
            Return existe
        Catch ex As Exception
            AddLog("modExpressions.contieneReferenciaCiclica: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True as soon as a concept named in the expression appears as hijo in more than one
    ''' Descomposiciones row, meaning the item is used by several parents. It returns False on a
    ''' tokenizing error, and an exception is logged and also yields False.
    ''' </summary>
    Function tieneVariasReferenciasPosibles(ByVal expresion As String) As Boolean
        Try
            error_en_expresion = False

            Dim lista_tokens() As TokenDecimal
            ReDim Preserve lista_tokens(0)
            Dim total_tokens As Integer = LeerTokensExpresionAlgebraica(expresion.Replace(",", "."), lista_tokens)

            If error_en_expresion Then Return False

            Dim i As Integer = 0
            Dim codigo As String
            Dim con As clsConcepto

            Dim repetido As Boolean = False

            Do While i < total_tokens And Not repetido
                If lista_tokens(i).tipo = 2 Then
                    codigo = lista_tokens(i).codigo.ToUpper
                    If pmt.ExisteConcepto(codigo) Then
                        con = pmt.Concepto(codigo)

                        'Partida del token
                        Dim idx_partida As Long = con.GetDataLong("idx")

                        'Respuesta afirmativa si se repite una misma partida hija (idx) un concepto más de una vez
                        Dim consulta As String = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [hijo]=" & idx_partida
                        ' Unlike DataAdapter.Fill, ExecuteScalar does not open the connection, so
                        ' pmt.cnn must already be open here.
                        Dim cmd = New System.Data.OleDb.OleDbCommand(consulta, pmt.cnn)

                        ' The scalar COUNT result is converted implicitly from Object to Integer.
                        Dim total As Integer = cmd.ExecuteScalar

                        ' Each concept token overwrites the flag, and the loop ends on the first
                        ' True.
                        repetido = total > 1
                    End If
                End If
                i += 1
            Loop

            Return repetido
        Catch ex As Exception
            AddLog("modExpressions.tieneVariasReferenciasPosibles: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns each variable token (tipo 2) and boolean sub-expression token (tipo 4) into a number
    ''' token, evaluates the list with ProcesarTokensAlgebraicos, and rounds the result to 2
    ''' decimals. On failure it shows a message box, leaves error_en_expresion set and returns 0.
    ''' </summary>
    Function EvaluarExpresionFormula(ByVal expresion As String, ByVal superficie As Decimal, ByVal medicion_tipo As Decimal) As Decimal
        Try
            error_en_expresion = False

            Dim lista_tokens() As TokenDecimal
            ReDim Preserve lista_tokens(0)
            Dim total_tokens As Integer = LeerTokensFormula(expresion.Replace(",", "."), lista_tokens)

            If error_en_expresion Then Return 0

            Dim i As Integer
            Dim codigo, codigo_aux, nombre As String
            For i = 0 To total_tokens - 1
                ' Variables map by code: "S" is superficie and "T" is medicion_tipo. Z plus a
                ' letter indexes superficies by letter code minus 64 ("ZB" gives superficies(2)).
                ' Y plus two digits gives the length of that trabajos entry. X plus a number and a
                ' lowercase letter indexes valores ("X12c" gives valores(12, 3)). Any other code
                ' uses the code of its first character minus 64 into respuestas ("C" gives
                ' respuestas(3)).
                If lista_tokens(i).tipo = 2 Then
                    lista_tokens(i).tipo = 3
                    If lista_tokens(i).codigo = "S" Then
                        lista_tokens(i).valor = superficie
                    ElseIf lista_tokens(i).codigo = "T" Then
                        lista_tokens(i).valor = medicion_tipo
                    Else
                        'Obtener automaticamente valor de conceptos, opciones, etc...
                        If version_desarrolladores And (Not generando_automatico) Then
                            lista_tokens(i).valor = 0
                        ElseIf lista_tokens(i).codigo.StartsWith("Z") Then
                            nombre = superficies(Asc(lista_tokens(i).codigo.Substring(1, 1)) - 64)
                            ' An empty stored answer counts as 0 so that TDec gets a numeric
                            ' string.
                            If nombre = "" Then nombre = "0"
                            lista_tokens(i).valor = TDec(nombre)
                        ElseIf lista_tokens(i).codigo.StartsWith("Y") Then
                            nombre = lista_tokens(i).codigo.Substring(1, 2)
                            ' The string length of the trabajos entry is assigned to a String and
                            ' then parsed back by TDec, so "Y03" gives the length of trabajos(3).
                            nombre = trabajos(CInt(nombre)).Length
                            lista_tokens(i).valor = TDec(nombre)
                        ElseIf lista_tokens(i).codigo.StartsWith("X") Then
                            codigo = lista_tokens(i).codigo
                            codigo_aux = codigo.Substring(codigo.Length - 1)
                            nombre = codigo.Substring(1, codigo.Length - 2)
                            ' The last character picks the column, with "a" as 1, and the digits
                            ' between X and that letter pick the row.
                            nombre = valores(CInt(nombre), Asc(codigo_aux) - 96)
                            lista_tokens(i).valor = TDec(nombre)
                        Else
                            nombre = respuestas(Asc(lista_tokens(i).codigo) - 64)
                            If nombre = "" Then nombre = "0"
                            lista_tokens(i).valor = TDec(nombre)
                        End If

                    End If
                ElseIf lista_tokens(i).tipo = 4 Then
                    lista_tokens(i).tipo = 3
                    ' A tipo 4 token holds a boolean sub-expression in codigo, evaluated with the
                    ' same superficie and medicion_tipo, and it becomes 1 or 0.
                    If EvaluarExpresionBooleana(lista_tokens(i).codigo, superficie, medicion_tipo) Then
                        lista_tokens(i).valor = 1
                    Else
                        lista_tokens(i).valor = 0
                    End If
                End If
            Next

            ' The reduction leaves error_en_expresion set on failure, and that flag is what the
            ' check below relies on.
            EvaluarExpresionFormula = RoundDec(ProcesarTokensAlgebraicos(lista_tokens, total_tokens), 2)

            'Marcar como erronea la expresion si hubiera falladoel calculo de precios
            If error_en_expresion Then
                ' The user is told which expression failed, and the caller still sees the flag set
                ' along with a result of 0.
                MessageBox.Show("Error en expresión aritmética: " & expresion, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return 0
            End If

            If error_en_expresion Then Return 0
        Catch ex As Exception
            ' An exception during substitution, such as an index outside one of the arrays, is
            ' logged, flagged, and yields 0 with no message box.
            AddLog("modExpressions.EvaluarExpresionFormula: " & ex.Message)
            error_en_expresion = True
            Return 0
        End Try

    End Function

End Module
