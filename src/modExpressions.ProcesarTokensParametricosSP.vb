' Reduces a flat list of tokens to a single value token by making one left-to-right pass per
' precedence level: function calls, powers, products and quotients, a leading sign, sums and
' differences, comparisons, logical negation, and then the binary logical operators. Each pass
' folds an operator and its operands into the left operand's slot, shifts the rest of the array
' down and shrinks a local count. After most passes, a lone remaining value token is returned at
' once. Function arguments are stored as text inside their tokens and are evaluated through
' EvaluarExpresionParametricaDecimal or EvaluarExpresionParametricaString, which receive the same
' reference id, parameter text and source object. Failures set the shared error_en_expresion flag
' and return a default numeric zero; exceptions are also logged through AddLog.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modExpressions

    ''' <summary>
    ''' The token array is rewritten in place: function tokens become values, and reduced tokens are
    ''' overwritten by shifting. Because total_tokens is passed ByVal, the caller's count stays
    ''' unchanged while the array contents no longer match it. The code reads tipo 6 as a value,
    ''' with subtipo 0 a number, subtipo 1 text, and any other subtipo read through the first
    ''' character of valor_string. Tipo 1 tokens are + - * / ^ (subtipo 0 to 4), tipo 2 tokens are
    ''' functions, tipo 4 tokens are comparisons, and tipo 3 tokens are logical operators.
    ''' </summary>
    Public Function ProcesarTokensParametricosSP(ByRef lista_tokens() As Token, ByVal total_tokens As Integer, ByVal id_referencia As Long, ByVal parametros As String, ByRef pmt_origen As clsPMTv8) As Token

        Dim Resultado As Token

        ' i is the scan position of the current pass. j is only the copy index used when tokens
        ' are shifted left after a reduction.
        Dim i, j As Integer
        ' Left and right operands of the binary passes, each read either from valor_decimal or
        ' from a character mapped to a number.
        Dim valor_anterior As Decimal
        Dim valor_siguiente As Decimal

        ' Copy of i used to address the function token in the first pass.
        Dim s As Integer

        ' Evaluated arguments of the function tokens. For the two-argument functions,
        ' valor_decimal2 holds the second argument.
        Dim valor_decimal1 As Decimal
        Dim valor_decimal2 As Decimal

        ' Outcome of the current comparison in the relational pass.
        Dim valor_boolean As Boolean

        Dim valor_string1 As String
        Dim valor_string2 As String

        ' Base and exponent of the power being reduced.
        Dim valor_decimal_a, valor_decimal_b As Decimal

        ' Exceptions raised inside the passes go to the Catch below. Examples are a Decimal
        ' division by zero and a Math result that cannot be converted back to Decimal. The caller
        ' then sees the same default result as on any other error.
        Try

            ' This default is returned by every error path. It is tipo 6 with subtipo 0 and empty
            ' text, so it looks like the number zero. A caller must check error_en_expresion to
            ' tell a failure from a real 0.
            Resultado.tipo = 6
            Resultado.subtipo = 0
            Resultado.valor_string = ""
            ' Nothing assigned to a Decimal is 0, so the default numeric value is zero.
            Resultado.valor_decimal = Nothing
            Resultado.codigo = ""

            ' An empty list is an error, not a zero result. This function only ever sets
            ' error_en_expresion to True, so the flag must already be False before the call for it
            ' to mean anything.
            If total_tokens = 0 Then
                error_en_expresion = True
                ProcesarTokensParametricosSP = Resultado
                Exit Function
            End If

            ' The default is set as the return value before any work starts, so every exit below
            ' returns it unless a later line replaces it.
            ProcesarTokensParametricosSP = Resultado

            i = 0

            ' Function pass. Each function token is replaced in place by a value token, so no
            ' token is removed, and the positions the later passes rely on stay the same.
            While i < total_tokens

                ' s always equals i in this loop, so the two-argument branch below, which indexes
                ' with i, addresses the same token.
                s = i

                ' A tipo 2 token whose subtipo matches none of the cases below is left as it is.
                ' Since it is not tipo 6, it can never be returned as the final value.
                If lista_tokens(s).tipo = 2 Then

                    ' A function token carries its own argument text, so it may stand last, alone
                    ' or after an operator.
                    Select Case lista_tokens(s).subtipo

                        Case 0, 1, 3, 4, 5, 6, 7, 8, 10 ' Funciones: abs, int, sin, cos, tan, asin, acos, atan, raizc

                            Dim funcion As Integer = lista_tokens(s).subtipo

                            ' The whole argument text stored in the token is evaluated as a
                            ' decimal expression. Clearing the text and setting tipo 6, subtipo 0
                            ' then turns the token into a plain number.
                            valor_decimal1 = EvaluarExpresionParametricaDecimal(lista_tokens(s).valor_string, id_referencia, parametros, pmt_origen)

                            lista_tokens(s).valor_string = ""

                            lista_tokens(s).tipo = 6
                            lista_tokens(s).subtipo = 0

                            Select Case funcion

                                ' The Math functions take and return Double. Under Option Strict
                                ' Off, the Decimal argument widens to Double and the result
                                ' narrows back to Decimal. A NaN result, such as Math.Asin(2) or
                                ' Math.Sqrt(-4), cannot become a Decimal and ends in the Catch.
                                Case 0 : lista_tokens(s).valor_decimal = Math.Abs(valor_decimal1)

                                ' Int rounds toward negative infinity: Int(2.7) is 2 and Int(-2.7)
                                ' is -3.
                                Case 1 : lista_tokens(s).valor_decimal = Int(valor_decimal1)

                                ' The trigonometric functions work in radians, so an argument of 0
                                ' gives sin 0 and cos 1.
                                Case 3 : lista_tokens(s).valor_decimal = Math.Sin(valor_decimal1)
                                Case 4 : lista_tokens(s).valor_decimal = Math.Cos(valor_decimal1)
                                Case 5 : lista_tokens(s).valor_decimal = Math.Tan(valor_decimal1)
                                Case 6 : lista_tokens(s).valor_decimal = Math.Asin(valor_decimal1)
                                Case 7 : lista_tokens(s).valor_decimal = Math.Acos(valor_decimal1)
                                Case 8 : lista_tokens(s).valor_decimal = Math.Atan(valor_decimal1)

                                Case 10 : lista_tokens(s).valor_decimal = Math.Sqrt(valor_decimal1)

                            End Select

                        Case 2, 9 ' Round, Atan2

                            ' Both arguments are written in one text, separated by the first comma
                            ' at bracket depth zero. For example, "(1,2)+3,1" splits into
                            ' "(1,2)+3" and "1", because the inner comma sits at depth one.
                            Dim funcion As Integer = lista_tokens(i).subtipo

                            lista_tokens(i).subtipo = 0

                            Dim cadena_token As String
                            Dim parentesis As Integer
                            Dim c As Char
                            Dim cadena_argumento As String

                            cadena_token = lista_tokens(i).valor_string

                            parentesis = 0

                            cadena_argumento = ""

                            ' Characters are moved one at a time from the front of cadena_token
                            ' into cadena_argument, counting bracket depth. When the loop stops at
                            ' a top-level comma, cadena_token still begins with that comma.
                            While cadena_token.Length > 0
                                c = cadena_token(0)

                                If c = "(" Then
                                    parentesis += 1
                                ElseIf c = ")" Then
                                    parentesis -= 1
                                ElseIf c = "," Then
                                    If parentesis = 0 Then
                                        Exit While
                                    End If
                                End If

                                cadena_argumento = cadena_argumento & c

                                cadena_token = cadena_token.Substring(1)
                            End While

                            ' A positive depth means an opening bracket was not closed before the
                            ' split point or the end of the text. This is treated as a malformed
                            ' call.
                            If parentesis > 0 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            valor_decimal1 = EvaluarExpresionParametricaDecimal(cadena_argumento, id_referencia, parametros, pmt_origen)

                            ' Substring(1) drops the comma. Everything after it, including any
                            ' further commas, becomes the second argument's expression.
                            cadena_argumento = cadena_token.Substring(1)

                            valor_decimal2 = EvaluarExpresionParametricaDecimal(cadena_argumento, id_referencia, parametros, pmt_origen)

                            lista_tokens(s).valor_string = ""
                            lista_tokens(s).tipo = 6
                            lista_tokens(s).subtipo = 0

                            If funcion = 2 Then
                                ' The second argument is the number of decimal places. CInt rounds
                                ' it half to even, so 2.5 gives 2. Math.Round on a Decimal also
                                ' rounds midpoints to even: "2.345,2" gives 2.34 and "2.355,2"
                                ' gives 2.36. A place count outside 0 to 28 raises an exception
                                ' that is handled by the Catch.
                                lista_tokens(s).valor_decimal = Math.Round(valor_decimal1, CInt(valor_decimal2))
                            Else
                                ' Math.Atan2 takes (y, x), so the first written argument is used
                                ' as x and the second as y. Arguments "0,1" give Atan2(1, 0),
                                ' about 1.5708.
                                lista_tokens(s).valor_decimal = Math.Atan2(valor_decimal2, valor_decimal1)
                            End If

                        ' Subtipo 11 evaluates its argument as a number but stores the result as a
                        ' text value (subtipo 1). Assigning a Decimal to a String under Option
                        ' Strict Off formats it with the current culture, so 2.5 may become "2.5"
                        ' or "2,5". valor_decimal keeps whatever the token already held.
                        Case 11

                            valor_decimal1 = EvaluarExpresionParametricaDecimal(lista_tokens(s).valor_string, id_referencia, parametros, pmt_origen)

                            lista_tokens(s).tipo = 6
                            lista_tokens(s).subtipo = 1
                            lista_tokens(s).valor_string = valor_decimal1

                        Case 12

                            ' Subtipo 12 evaluates its argument as a text expression. The implicit
                            ' String to Decimal conversion then turns the result into a number.
                            ' Text that is not numeric raises an exception, handled by the Catch.
                            valor_decimal1 = EvaluarExpresionParametricaString(lista_tokens(s).valor_string, id_referencia, parametros, pmt_origen)

                            lista_tokens(s).valor_string = ""

                            lista_tokens(s).tipo = 6
                            lista_tokens(s).subtipo = 0

                            lista_tokens(s).valor_decimal = valor_decimal1

                    End Select

                End If

                ' Every token is visited exactly once here because nothing is removed in this
                ' pass.
                i = i + 1

            End While

            ' Single-token shortcut, repeated after the later passes. A lone value is returned
            ' with its own subtipo and text, so a text result survives. A lone operator or
            ' function token is an error.
            If total_tokens = 1 Then
                If lista_tokens(0).tipo = 6 Then
                    Resultado.tipo = 6
                    Resultado.subtipo = lista_tokens(0).subtipo
                    Resultado.valor_decimal = lista_tokens(0).valor_decimal
                    Resultado.valor_string = lista_tokens(0).valor_string
                    ProcesarTokensParametricosSP = Resultado
                Else
                    error_en_expresion = True
                    ProcesarTokensParametricosSP = Resultado
                End If
                Exit Function
            End If

            ' **** Potenciación ****

            i = 0

            ' Power pass. i advances only past tokens that are not ^. After a reduction, position
            ' i holds whatever followed the exponent, so chains group from the left: 2^3^2 becomes
            ' (2^3)^2 = 64.
            While i < total_tokens

                ' exponente opr valores
                ' opr = ^

                If lista_tokens(i).tipo = 1 Then

                    If lista_tokens(i).subtipo = 4 Then

                        ' ^ needs an operand on each side, so it cannot be the first or last
                        ' token.
                        If i = 0 Or i = total_tokens - 1 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        ' The base must be a number. Text and character-mapped values are rejected
                        ' before any arithmetic.
                        If lista_tokens(i - 1).tipo <> 6 Or lista_tokens(i - 1).subtipo <> 0 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        valor_decimal_a = lista_tokens(i - 1).valor_decimal

                        ' A + or - right after ^ is read as the exponent's sign. This needs two
                        ' more tokens, the sign and a number, which is why i + 3 must not exceed
                        ' the count. For example, 2^-1 gives 0.5.
                        If lista_tokens(i + 1).tipo = 1 Then

                            If i + 3 > total_tokens Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i + 2).tipo <> 6 Or lista_tokens(i + 2).subtipo <> 0 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            ' + keeps the exponent and - negates it. Any other operator in that
                            ' position, such as * or ^, is an error.
                            If lista_tokens(i + 1).subtipo = 0 Then
                                valor_decimal_b = lista_tokens(i + 2).valor_decimal
                            ElseIf lista_tokens(i + 1).subtipo = 1 Then
                                valor_decimal_b = -lista_tokens(i + 2).valor_decimal
                            Else
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            ' Shifting by three removes ^, the sign and the exponent. The base at
                            ' i - 1 stays where it is and receives the result.
                            For j = i + 3 To total_tokens - 1
                                lista_tokens(j - 3) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 3

                        Else

                            If lista_tokens(i + 1).tipo <> 6 Or lista_tokens(i + 1).subtipo <> 0 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            valor_decimal_b = lista_tokens(i + 1).valor_decimal

                            ' Shifting by two removes ^ and the exponent, leaving the base slot at
                            ' i - 1 for the result.
                            For j = i + 2 To total_tokens - 1
                                lista_tokens(j - 2) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 2

                        End If

                        lista_tokens(i - 1).tipo = 6
                        lista_tokens(i - 1).subtipo = 0
                        ' Math.Pow works in Double: 2^0.5 gives about 1.41421. Results that cannot
                        ' be held as a Decimal raise an exception that is handled by the Catch.
                        ' Examples are 10^30, beyond the Decimal range of about 7.9E28, and a
                        ' negative base with a fractional exponent, which gives NaN.
                        lista_tokens(i - 1).valor_decimal = Math.Pow(valor_decimal_a, valor_decimal_b)
                        lista_tokens(i - 1).valor_string = ""

                    Else

                        i = i + 1

                    End If

                Else

                    i = i + 1

                End If

            End While

            If total_tokens = 1 Then
                If lista_tokens(0).tipo = 6 Then
                    Resultado.tipo = 6
                    Resultado.subtipo = lista_tokens(0).subtipo
                    Resultado.valor_decimal = lista_tokens(0).valor_decimal
                    Resultado.valor_string = lista_tokens(0).valor_string
                    ProcesarTokensParametricosSP = Resultado
                Else
                    error_en_expresion = True
                    ProcesarTokensParametricosSP = Resultado
                End If
                Exit Function
            End If

            ' **** Multiplicación y división ****

            i = 0

            ' * and / share one left-to-right pass, so neither takes precedence over the other:
            ' 8/2*2 = (8/2)*2 = 8, and 8/2/2 = 2.
            While i < total_tokens

                If lista_tokens(i).tipo = 1 Then

                    If lista_tokens(i).subtipo = 2 Then

                        ' valor_anterior opr valor_siguiente
                        ' opr = *

                        If i = 0 Or i = total_tokens - 1 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        ' Only tipo is checked for the left operand here. Its subtipo picks the
                        ' number, text or character-mapped handling below.
                        If lista_tokens(i - 1).tipo <> 6 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        ' A signed right operand, as in 3*-2, must be a plain number. A - sign
                        ' negates it, so valor_siguiente becomes -2 and the product is -6.
                        If lista_tokens(i + 1).tipo = 1 Then

                            If i + 3 > total_tokens Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i + 2).tipo <> 6 Or lista_tokens(i + 2).subtipo <> 0 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i + 1).subtipo = 0 Then
                                valor_siguiente = lista_tokens(i + 2).valor_decimal
                            ElseIf lista_tokens(i + 1).subtipo = 1 Then
                                valor_siguiente = -lista_tokens(i + 2).valor_decimal
                            Else
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i - 1).subtipo = 0 Then

                                valor_anterior = lista_tokens(i - 1).valor_decimal

                                lista_tokens(i - 1).valor_decimal = valor_anterior * valor_siguiente
                                lista_tokens(i - 1).valor_string = ""

                            ElseIf lista_tokens(i - 1).subtipo = 1 Then

                                ' Text times a number stays text. Its numeric field is zeroed, and
                                ' the text is kept unless the factor is 0, in which case it
                                ' becomes empty. For example, text*-3 keeps the text and text*0
                                ' gives "".
                                lista_tokens(i - 1).valor_decimal = Nothing

                                If valor_siguiente = 0 Then
                                    lista_tokens(i - 1).valor_string = ""
                                End If

                            Else

                                ' For any other value subtipo, the first character of valor_string
                                ' is mapped through Asc(c) - Asc("a") + 1, so "a" gives 1 and "c"
                                ' gives 3. The token then becomes a number: "c"*-2 gives -6.
                                lista_tokens(i - 1).subtipo = 0

                                valor_anterior = Asc(lista_tokens(i - 1).valor_string) - Asc("a") + 1

                                lista_tokens(i - 1).valor_decimal = valor_anterior * valor_siguiente
                                lista_tokens(i - 1).valor_string = ""

                            End If

                            ' Removes the operator, the sign and the right operand. i is not
                            ' advanced, so the next operator, now at position i, is examined on
                            ' the next iteration.
                            For j = i + 3 To total_tokens - 1
                                lista_tokens(j - 3) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 3

                        Else

                            ' Without a sign, the right operand only has to be a value. The
                            ' combination of the two subtypes decides the result.
                            If lista_tokens(i + 1).tipo <> 6 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i - 1).subtipo = 0 Then

                                valor_anterior = lista_tokens(i - 1).valor_decimal

                                If lista_tokens(i + 1).subtipo = 0 Then
                                    valor_siguiente = lista_tokens(i + 1).valor_decimal

                                    lista_tokens(i - 1).valor_decimal = valor_anterior * valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                ElseIf lista_tokens(i + 1).subtipo = 1 Then

                                    ' A number times text gives text: the right operand's text, or
                                    ' an empty text when the number is 0. For example, 2*text
                                    ' keeps the text and 0*text gives "".
                                    lista_tokens(i - 1).subtipo = 1

                                    valor_string2 = lista_tokens(i + 1).valor_string

                                    lista_tokens(i - 1).valor_decimal = Nothing

                                    If valor_anterior = 0 Then
                                        lista_tokens(i - 1).valor_string = ""
                                    Else
                                        lista_tokens(i - 1).valor_string = valor_string2
                                    End If

                                Else

                                    ' A number times a character-mapped value multiplies by the
                                    ' mapped number, so 4*"b" gives 8.
                                    valor_siguiente = Asc(lista_tokens(i + 1).valor_string) - Asc("a") + 1

                                    lista_tokens(i - 1).valor_decimal = valor_anterior * valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                End If

                            ElseIf lista_tokens(i - 1).subtipo = 1 Then

                                ' With text on the left, only a number may follow, and it keeps or
                                ' empties the text as above. Text times text, or text times a
                                ' character-mapped value, is an error.
                                valor_string1 = lista_tokens(i - 1).valor_string

                                If lista_tokens(i + 1).subtipo = 0 Then

                                    valor_siguiente = lista_tokens(i + 1).valor_decimal

                                    lista_tokens(i - 1).valor_decimal = Nothing

                                    If valor_siguiente = 0 Then
                                        lista_tokens(i - 1).valor_string = ""
                                    Else
                                        lista_tokens(i - 1).valor_string = valor_string1
                                    End If

                                Else

                                    error_en_expresion = True
                                    ProcesarTokensParametricosSP = Resultado
                                    Exit Function

                                End If

                            Else

                                ' A character-mapped left operand becomes numeric before the right
                                ' side is examined. For example, "b"*"c" gives 2*3 = 6, while a
                                ' text right operand is an error.
                                valor_anterior = Asc(lista_tokens(i - 1).valor_string) - Asc("a") + 1

                                lista_tokens(i - 1).subtipo = 0

                                If lista_tokens(i + 1).subtipo = 0 Then

                                    valor_siguiente = lista_tokens(i + 1).valor_decimal

                                    lista_tokens(i - 1).valor_decimal = valor_anterior * valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                ElseIf lista_tokens(i + 1).subtipo = 1 Then

                                    error_en_expresion = True
                                    ProcesarTokensParametricosSP = Resultado
                                    Exit Function

                                Else

                                    valor_siguiente = Asc(lista_tokens(i + 1).valor_string) - Asc("a") + 1

                                    lista_tokens(i - 1).valor_decimal = valor_anterior * valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                End If

                            End If

                            ' Removes the operator and the right operand, leaving the result at i
                            ' - 1.
                            For j = i + 2 To total_tokens - 1
                                lista_tokens(j - 2) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 2

                        End If

                    ElseIf lista_tokens(i).subtipo = 3 Then

                        ' valor_anterior opr valor_siguiente
                        ' opr = /

                        If i = 0 Or i = total_tokens - 1 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        ' Division never accepts text on either side. Numbers and character-mapped
                        ' values may be divided. A Decimal division by zero raises an exception,
                        ' handled by the Catch.
                        If lista_tokens(i - 1).tipo <> 6 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        ' A signed divisor follows the same rules as for *, so 6/-2 gives -3.
                        If lista_tokens(i + 1).tipo = 1 Then

                            If i + 3 > total_tokens Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i + 2).tipo <> 6 Or lista_tokens(i + 2).subtipo <> 0 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i + 1).subtipo = 0 Then
                                valor_siguiente = lista_tokens(i + 2).valor_decimal
                            ElseIf lista_tokens(i + 1).subtipo = 1 Then
                                valor_siguiente = -lista_tokens(i + 2).valor_decimal
                            Else
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i - 1).subtipo = 0 Then

                                valor_anterior = lista_tokens(i - 1).valor_decimal

                                lista_tokens(i - 1).valor_decimal = valor_anterior / valor_siguiente
                                lista_tokens(i - 1).valor_string = ""

                            ElseIf lista_tokens(i - 1).subtipo = 1 Then

                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function

                            Else

                                ' A character-mapped dividend is converted first: "f" maps to 6,
                                ' so "f"/-2 gives -3.
                                lista_tokens(i - 1).subtipo = 0

                                valor_anterior = Asc(lista_tokens(i - 1).valor_string) - Asc("a") + 1

                                lista_tokens(i - 1).valor_decimal = valor_anterior / valor_siguiente
                                lista_tokens(i - 1).valor_string = ""

                            End If

                            For j = i + 3 To total_tokens - 1
                                lista_tokens(j - 3) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 3

                        Else

                            If lista_tokens(i + 1).tipo <> 6 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i - 1).subtipo = 0 Then

                                valor_anterior = lista_tokens(i - 1).valor_decimal

                                If lista_tokens(i + 1).subtipo = 0 Then

                                    valor_siguiente = lista_tokens(i + 1).valor_decimal

                                    lista_tokens(i - 1).valor_decimal = valor_anterior / valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                ElseIf lista_tokens(i + 1).subtipo = 1 Then

                                    error_en_expresion = True
                                    ProcesarTokensParametricosSP = Resultado
                                    Exit Function

                                Else

                                    ' A character-mapped divisor uses the same mapping, so 6/"c"
                                    ' gives 6/3 = 2.
                                    valor_siguiente = Asc(lista_tokens(i + 1).valor_string) - Asc("a") + 1

                                    lista_tokens(i - 1).valor_decimal = valor_anterior / valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                End If

                            ElseIf lista_tokens(i - 1).subtipo = 1 Then

                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function

                            Else

                                ' The left character is mapped and the token becomes numeric
                                ' before the divisor's subtipo is checked: "f"/"b" gives 6/2 = 3.
                                valor_anterior = Asc(lista_tokens(i - 1).valor_string) - Asc("a") + 1

                                lista_tokens(i - 1).subtipo = 0

                                If lista_tokens(i + 1).subtipo = 0 Then

                                    valor_siguiente = lista_tokens(i + 1).valor_decimal

                                    lista_tokens(i - 1).valor_decimal = valor_anterior / valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                ElseIf lista_tokens(i + 1).subtipo = 1 Then

                                    error_en_expresion = True
                                    ProcesarTokensParametricosSP = Resultado
                                    Exit Function

                                Else

                                    valor_siguiente = Asc(lista_tokens(i + 1).valor_string) - Asc("a") + 1

                                    lista_tokens(i - 1).valor_decimal = valor_anterior / valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                End If

                            End If

                            ' Removes / and the divisor. i stays put so the next * or / is checked
                            ' against the new result.
                            For j = i + 2 To total_tokens - 1
                                lista_tokens(j - 2) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 2

                        End If

                    Else

                        ' Any other arithmetic operator (+ or -) is skipped here and left for the
                        ' addition pass.
                        i = i + 1

                    End If

                Else

                    i = i + 1

                End If

            End While

            ' Single-token shortcut after products and quotients, with the same rules as before.
            If total_tokens = 1 Then
                If lista_tokens(0).tipo = 6 Then
                    Resultado.tipo = 6
                    Resultado.subtipo = lista_tokens(0).subtipo
                    Resultado.valor_decimal = lista_tokens(0).valor_decimal
                    Resultado.valor_string = lista_tokens(0).valor_string
                    ProcesarTokensParametricosSP = Resultado
                Else
                    error_en_expresion = True
                    ProcesarTokensParametricosSP = Resultado
                End If
                Exit Function
            End If

            ' **** Unarios ****

            If lista_tokens(0).tipo = 1 Then

                ' This pass handles a sign only at the very start, and only after powers and products
                ' have been reduced. So -2^2 becomes -(2^2) = -4, and -2*3 = -6. Only the numeric
                ' field is negated; a text value keeps its text.
                If lista_tokens(0).subtipo = 1 Then

                    ' - valor

                    If total_tokens < 2 Then
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If

                    ' The token after a leading sign must be a value. Earlier passes have already
                    ' reduced any power or product that follows it.
                    If lista_tokens(1).tipo <> 6 Then
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If

                    lista_tokens(1).valor_decimal = -lista_tokens(1).valor_decimal

                    ' Shifting by one drops the sign, so the negated value becomes token 0 for the
                    ' addition pass.
                    For j = 1 To total_tokens - 1
                        lista_tokens(j - 1) = lista_tokens(j)
                    Next j

                    total_tokens = total_tokens - 1

                ElseIf lista_tokens(0).subtipo = 0 Then
                    ' Se mantiene la expresión
                    If total_tokens = 1 Then
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If
                    ' A leading + is dropped without changing the value. A leading *, / or ^ has
                    ' already failed in its own pass, so only + and - reach this point.
                    For j = 1 To total_tokens - 1
                        lista_tokens(j - 1) = lista_tokens(j)
                    Next j
                    total_tokens = total_tokens - 1
                End If

            End If

            ' **** Adición y substracción ****
            ' siendo sólo símbolos infijos, no es posible tener dos valores consecutivos

            i = 0

            ' Addition and subtraction share one left-to-right pass: 10-3-2 = (10-3)-2 = 5.
            While i < total_tokens

                If lista_tokens(i).tipo = 1 Then

                    If lista_tokens(i).subtipo = 0 Then

                        ' valor_anterior + valor_siguiente
                        ' opr = +

                        If i = total_tokens - 1 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        ' The left neighbour of + must be a value. A + right after a comparison is
                        ' rejected, while a - in that position is accepted as a sign by the
                        ' subtraction branch.
                        If lista_tokens(i - 1).tipo <> 6 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        ' A signed right operand must be a plain number: 5+-2 gives 3.
                        If lista_tokens(i + 1).tipo = 1 Then

                            If i + 3 > total_tokens Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i + 2).tipo <> 6 Or lista_tokens(i + 2).subtipo <> 0 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i + 1).subtipo = 0 Then
                                valor_siguiente = lista_tokens(i + 2).valor_decimal
                            ElseIf lista_tokens(i + 1).subtipo = 1 Then
                                valor_siguiente = -lista_tokens(i + 2).valor_decimal
                            Else
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i - 1).subtipo = 0 Then

                                valor_anterior = lista_tokens(i - 1).valor_decimal

                                lista_tokens(i - 1).valor_decimal = valor_anterior + valor_siguiente
                                lista_tokens(i - 1).valor_string = ""

                            ElseIf lista_tokens(i - 1).subtipo = 1 Then

                                ' Text cannot take part in a sum with a signed number.
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function

                            Else

                                ' A character-mapped left operand becomes numeric: "b"+-1 gives
                                ' 2-1 = 1.
                                lista_tokens(i - 1).subtipo = 0

                                valor_anterior = Asc(lista_tokens(i - 1).valor_string) - Asc("a") + 1

                                lista_tokens(i - 1).valor_decimal = valor_anterior + valor_siguiente
                                lista_tokens(i - 1).valor_string = ""

                            End If

                            ' Removes +, the sign and the number. i stays so that the next + or -
                            ' is applied to the new sum.
                            For j = i + 3 To total_tokens - 1
                                lista_tokens(j - 3) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 3

                        Else

                            If lista_tokens(i + 1).tipo <> 6 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            ' Without a sign, number plus number adds, and number plus a
                            ' character-mapped value adds the mapped number (3+"b" = 5). Number
                            ' plus text is an error.
                            If lista_tokens(i - 1).subtipo = 0 Then

                                valor_anterior = lista_tokens(i - 1).valor_decimal

                                If lista_tokens(i + 1).subtipo = 0 Then
                                    valor_siguiente = lista_tokens(i + 1).valor_decimal

                                    lista_tokens(i - 1).valor_decimal = valor_anterior + valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                ElseIf lista_tokens(i + 1).subtipo = 1 Then

                                    error_en_expresion = True
                                    ProcesarTokensParametricosSP = Resultado
                                    Exit Function

                                Else

                                    valor_siguiente = Asc(lista_tokens(i + 1).valor_string) - Asc("a") + 1

                                    lista_tokens(i - 1).valor_decimal = valor_anterior + valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                End If

                            ElseIf lista_tokens(i - 1).subtipo = 1 Then

                                ' With text on the left, a number on the right is an error.
                                If lista_tokens(i + 1).subtipo = 0 Then

                                    error_en_expresion = True
                                    ProcesarTokensParametricosSP = Resultado
                                    Exit Function

                                Else

                                    ' Text plus text, or text plus a character-mapped value, joins
                                    ' the two valor_string fields. For example, "ab" plus "cd"
                                    ' gives "abcd", and the result stays subtipo 1.
                                    valor_string1 = lista_tokens(i - 1).valor_string
                                    valor_string2 = lista_tokens(i + 1).valor_string

                                    lista_tokens(i - 1).valor_string = valor_string1 & valor_string2

                                End If

                            Else

                                ' A character-mapped left operand turns numeric: "c"+1 gives 4 and
                                ' "a"+"b" gives 3. A text right operand is an error.
                                valor_anterior = Asc(lista_tokens(i - 1).valor_string) - Asc("a") + 1

                                lista_tokens(i - 1).subtipo = 0

                                If lista_tokens(i + 1).subtipo = 0 Then

                                    valor_siguiente = lista_tokens(i + 1).valor_decimal

                                    lista_tokens(i - 1).valor_decimal = valor_anterior + valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                ElseIf lista_tokens(i + 1).subtipo = 1 Then

                                    error_en_expresion = True
                                    ProcesarTokensParametricosSP = Resultado
                                    Exit Function

                                Else

                                    valor_siguiente = Asc(lista_tokens(i + 1).valor_string) - Asc("a") + 1

                                    lista_tokens(i - 1).valor_decimal = valor_anterior + valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                End If

                            End If

                            ' Removes + and the right operand, leaving the result at i - 1.
                            For j = i + 2 To total_tokens - 1
                                lista_tokens(j - 2) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 2

                        End If

                    ElseIf lista_tokens(i).subtipo = 1 Then

                        ' valor_anterior - valor_siguiente
                        ' opr = -

                        If i = total_tokens - 1 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        If lista_tokens(i - 1).tipo = 4 Then
                            'Signo negativo tras un operador de comparación
                            If lista_tokens(i + 1).tipo <> 6 Or lista_tokens(i + 1).subtipo <> 0 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If
                            ' The number after the comparison is negated in place. The shift then
                            ' removes the minus sign, so 3 < - 2 becomes 3 < -2. Continue While
                            ' leaves i unchanged, so the next iteration sees the number at i and
                            ' moves on. The signed operand must be a plain number.
                            lista_tokens(i + 1).valor_decimal = -lista_tokens(i + 1).valor_decimal
                            'Eliminación del signo
                            For j = i + 1 To total_tokens - 1
                                lista_tokens(j - 1) = lista_tokens(j)
                            Next j
                            total_tokens = total_tokens - 1
                            Continue While
                        End If

                        ' Outside that case, - is a binary operator and needs a value on its left.
                        If lista_tokens(i - 1).tipo <> 6 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        ' A signed right operand works as for +: 5--2 gives 5-(-2) = 7.
                        If lista_tokens(i + 1).tipo = 1 Then

                            If i + 3 > total_tokens Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i + 2).tipo <> 6 Or lista_tokens(i + 2).subtipo <> 0 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i + 1).subtipo = 0 Then
                                valor_siguiente = lista_tokens(i + 2).valor_decimal
                            ElseIf lista_tokens(i + 1).subtipo = 1 Then
                                valor_siguiente = -lista_tokens(i + 2).valor_decimal
                            Else
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            If lista_tokens(i - 1).subtipo = 0 Then

                                valor_anterior = lista_tokens(i - 1).valor_decimal

                                lista_tokens(i - 1).valor_decimal = valor_anterior - valor_siguiente
                                lista_tokens(i - 1).valor_string = ""

                            ElseIf lista_tokens(i - 1).subtipo = 1 Then

                                ' Subtraction never accepts text on either side, signed or not.
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function

                            Else

                                lista_tokens(i - 1).subtipo = 0

                                ' A character-mapped left operand becomes numeric: "c"-+1 gives 2.
                                valor_anterior = Asc(lista_tokens(i - 1).valor_string) - Asc("a") + 1

                                lista_tokens(i - 1).valor_decimal = valor_anterior - valor_siguiente
                                lista_tokens(i - 1).valor_string = ""

                            End If

                            ' Removes -, the sign and the number. The difference stays at i - 1.
                            For j = i + 3 To total_tokens - 1
                                lista_tokens(j - 3) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 3

                        Else

                            If lista_tokens(i + 1).tipo <> 6 Then
                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function
                            End If

                            ' Number minus number subtracts, and number minus a character-mapped
                            ' value subtracts the mapped number: 5-"b" gives 3.
                            If lista_tokens(i - 1).subtipo = 0 Then

                                valor_anterior = lista_tokens(i - 1).valor_decimal

                                If lista_tokens(i + 1).subtipo = 0 Then
                                    valor_siguiente = lista_tokens(i + 1).valor_decimal

                                    lista_tokens(i - 1).valor_decimal = valor_anterior - valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                ElseIf lista_tokens(i + 1).subtipo = 1 Then

                                    error_en_expresion = True
                                    ProcesarTokensParametricosSP = Resultado
                                    Exit Function

                                Else

                                    valor_siguiente = Asc(lista_tokens(i + 1).valor_string) - Asc("a") + 1

                                    lista_tokens(i - 1).valor_decimal = valor_anterior - valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                End If

                            ElseIf lista_tokens(i - 1).subtipo = 1 Then

                                error_en_expresion = True
                                ProcesarTokensParametricosSP = Resultado
                                Exit Function

                            Else

                                ' The left character is mapped and the token becomes numeric
                                ' before the right side is checked: "c"-"a" gives 2.
                                valor_anterior = Asc(lista_tokens(i - 1).valor_string) - Asc("a") + 1

                                lista_tokens(i - 1).subtipo = 0

                                If lista_tokens(i + 1).subtipo = 0 Then

                                    valor_siguiente = lista_tokens(i + 1).valor_decimal

                                    lista_tokens(i - 1).valor_decimal = valor_anterior - valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                ElseIf lista_tokens(i + 1).subtipo = 1 Then

                                    error_en_expresion = True
                                    ProcesarTokensParametricosSP = Resultado
                                    Exit Function

                                Else

                                    valor_siguiente = Asc(lista_tokens(i + 1).valor_string) - Asc("a") + 1

                                    lista_tokens(i - 1).valor_decimal = valor_anterior - valor_siguiente
                                    lista_tokens(i - 1).valor_string = ""

                                End If

                            End If

                            ' Removes - and the right operand, leaving the result at i - 1.
                            For j = i + 2 To total_tokens - 1
                                lista_tokens(j - 2) = lista_tokens(j)
                            Next j

                            total_tokens = total_tokens - 2

                        End If

                    Else

                        i = i + 1

                    End If

                Else
                    ' Tokens that are not arithmetic operators, such as comparisons and logical
                    ' operators, are skipped by this pass.
                    i = i + 1

                End If

            End While

            ' Single-token shortcut after sums and differences, with the same rules as before.
            If total_tokens = 1 Then
                If lista_tokens(0).tipo = 6 Then
                    Resultado.tipo = 6
                    Resultado.subtipo = lista_tokens(0).subtipo
                    Resultado.valor_decimal = lista_tokens(0).valor_decimal
                    Resultado.valor_string = lista_tokens(0).valor_string
                    ProcesarTokensParametricosSP = Resultado
                Else
                    error_en_expresion = True
                    ProcesarTokensParametricosSP = Resultado
                End If
                Exit Function
            End If

            ' **** Relacionales ****

            valor_boolean = False

            i = 0

            ' Comparisons are reduced left to right with no grouping. 1 < 2 < 3 becomes (1 < 2) <
            ' 3, that is 1 < 3, which is 1. 3 > 2 > 1 becomes 1 > 1, which is 0.
            While i < total_tokens

                If lista_tokens(i).tipo = 4 Then

                    If i = 0 Or i = total_tokens - 1 Then
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If

                    ' Both neighbours must be values. Text on either side is rejected next, so
                    ' only numbers and character-mapped values are compared.
                    If lista_tokens(i - 1).tipo <> 6 Or lista_tokens(i + 1).tipo <> 6 Then
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If

                    If lista_tokens(i - 1).subtipo = 1 Or lista_tokens(i + 1).subtipo = 1 Then
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If

                    ' Character-mapped values are compared by their mapped numbers, so "a" < "c"
                    ' is true because 1 < 3.
                    If lista_tokens(i - 1).subtipo = 0 Then
                        valor_anterior = lista_tokens(i - 1).valor_decimal
                    Else
                        valor_anterior = Asc(lista_tokens(i - 1).valor_string) - Asc("a") + 1
                    End If

                    If lista_tokens(i + 1).subtipo = 0 Then
                        valor_siguiente = lista_tokens(i + 1).valor_decimal
                    Else
                        valor_siguiente = Asc(lista_tokens(i + 1).valor_string) - Asc("a") + 1
                    End If

                    ' Subtipo 0 to 5 select <, >, =, <=, >= and <>, compared as Decimals.
                    Select Case lista_tokens(i).subtipo
                        Case 0 : valor_boolean = valor_anterior < valor_siguiente
                        Case 1 : valor_boolean = valor_anterior > valor_siguiente
                        Case 2 : valor_boolean = valor_anterior = valor_siguiente
                        Case 3 : valor_boolean = valor_anterior <= valor_siguiente
                        Case 4 : valor_boolean = valor_anterior >= valor_siguiente
                        Case 5 : valor_boolean = valor_anterior <> valor_siguiente
                    End Select

                    ' The result replaces the left operand as a number: 1 for true, or Nothing,
                    ' which stores 0, for false. These 0/1 values are what the logical passes
                    ' below accept.
                    lista_tokens(i - 1).subtipo = 0

                    If valor_boolean Then
                        lista_tokens(i - 1).valor_decimal = 1
                    Else
                        lista_tokens(i - 1).valor_decimal = Nothing
                    End If

                    lista_tokens(i - 1).valor_string = ""

                    ' Removes the comparison operator and its right operand. i stays so that a
                    ' following comparison uses this result as its left side.
                    For j = i + 2 To total_tokens - 1
                        lista_tokens(j - 2) = lista_tokens(j)
                    Next j

                    total_tokens = total_tokens - 2

                Else
                    i = i + 1
                End If

            End While

            ' Single-token shortcut after comparisons, with the same rules as before.
            If total_tokens = 1 Then
                If lista_tokens(0).tipo = 6 Then
                    Resultado.tipo = 6
                    Resultado.subtipo = lista_tokens(0).subtipo
                    Resultado.valor_decimal = lista_tokens(0).valor_decimal
                    Resultado.valor_string = lista_tokens(0).valor_string
                    ProcesarTokensParametricosSP = Resultado
                Else
                    error_en_expresion = True
                    ProcesarTokensParametricosSP = Resultado
                End If
                Exit Function
            End If

            ' **** Negación lógica ****

            i = 0

            ' Negation (tipo 3, subtipo 2) is a prefix operator on one number. Its operand must be
            ' a plain number; 0 gives 1, and any non-zero value, such as 5 or -1, gives 0. The
            ' operator token itself becomes the result. The shift starts at i + 2 and writes into
            ' i + 1, which drops the operand. Two negations in a row fail, because the first one
            ' sees a tipo 3 token instead of a value.
            While i < total_tokens

                If lista_tokens(i).tipo = 3 Then

                    If lista_tokens(i).subtipo = 2 Then

                        If i = total_tokens - 1 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        If lista_tokens(i + 1).tipo <> 6 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        If lista_tokens(i + 1).subtipo <> 0 Then
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                        lista_tokens(i).tipo = 6
                        lista_tokens(i).subtipo = 0
                        lista_tokens(i).valor_string = ""

                        If lista_tokens(i + 1).valor_decimal <> 0 Then
                            lista_tokens(i).valor_decimal = Nothing
                        Else
                            lista_tokens(i).valor_decimal = 1
                        End If

                        For j = i + 2 To total_tokens - 1
                            lista_tokens(j - 1) = lista_tokens(j)
                        Next j

                        ' Only one token is removed, since the operator's slot is reused for the
                        ' result. i is not advanced, so the next iteration sees the new value and
                        ' moves past it.
                        total_tokens = total_tokens - 1

                    Else
                        i = i + 1
                    End If

                Else
                    i = i + 1
                End If

            End While

            ' Binary logical pass. Every negation has by now been replaced or has ended the
            ' function, so every tipo 3 token left is a binary operator between two numbers. The
            ' operators are applied left to right with no precedence among them.
            i = 0

            While i < total_tokens

                If lista_tokens(i).tipo = 3 Then

                    If i = 0 Or i = total_tokens - 1 Then
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If

                    If lista_tokens(i - 1).tipo <> 6 Or lista_tokens(i + 1).tipo <> 6 Then
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If

                    ' Both operands must be plain numbers, and the checks below accept only 0 and
                    ' 1. A value such as 2 is an error, so operands are normally comparison or
                    ' negation results.
                    If lista_tokens(i - 1).subtipo <> 0 Or lista_tokens(i + 1).subtipo <> 0 Then
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If

                    ' With subtipo 0, the result is 1 when either side is 1. With any other
                    ' subtipo, the result is 1 only when both sides are 1. For example, (1 with
                    ' subtipo 0 and 0) gives 1, and that 1 combined with 0 under another subtipo
                    ' gives 0.
                    If lista_tokens(i - 1).valor_decimal = 0 Then

                        If lista_tokens(i + 1).valor_decimal = 0 Then
                            ' Mantiene valor cero
                        ElseIf lista_tokens(i + 1).valor_decimal = 1 Then
                            If lista_tokens(i).subtipo = 0 Then
                                lista_tokens(i - 1).valor_decimal = 1
                            Else
                                ' Mantiene valor cero
                            End If
                        Else
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                    ElseIf lista_tokens(i - 1).valor_decimal = 1 Then

                        If lista_tokens(i + 1).valor_decimal = 0 Then
                            If lista_tokens(i).subtipo = 0 Then
                                lista_tokens(i - 1).valor_decimal = 1
                            Else
                                lista_tokens(i - 1).valor_decimal = Nothing
                            End If
                        ElseIf lista_tokens(i + 1).valor_decimal = 1 Then
                            ' Mantiene valor 1
                        Else
                            error_en_expresion = True
                            ProcesarTokensParametricosSP = Resultado
                            Exit Function
                        End If

                    Else
                        error_en_expresion = True
                        ProcesarTokensParametricosSP = Resultado
                        Exit Function
                    End If

                    ' Removes the operator and the right operand, leaving the combined value at i
                    ' - 1 for the next operator.
                    For j = i + 2 To total_tokens - 1
                        lista_tokens(j - 2) = lista_tokens(j)
                    Next j

                    total_tokens = total_tokens - 2

                Else
                    i = i + 1
                End If

            End While

            ' Final check. Exactly one value token must remain. Anything else, such as two values
            ' with no operator between them, is reported as an error.
            If total_tokens = 1 Then
                If lista_tokens(0).tipo = 6 Then
                    Resultado.tipo = 6
                    Resultado.subtipo = lista_tokens(0).subtipo
                    Resultado.valor_decimal = lista_tokens(0).valor_decimal
                    Resultado.valor_string = lista_tokens(0).valor_string
                    ProcesarTokensParametricosSP = Resultado
                Else
                    error_en_expresion = True
                    ProcesarTokensParametricosSP = Resultado
                End If
            Else
                error_en_expresion = True
                ProcesarTokensParametricosSP = Resultado
            End If

        Catch exc As Exception
            ' The message is prefixed with the module and function name. The result is reset to
            ' empty text and zero so that the return matches the other error paths.
            AddLog("modExpressions.ProcesarTokensParametricosSP: " & exc.Message)
            error_en_expresion = True
            Resultado.valor_decimal = Nothing
            Resultado.valor_string = ""
            ProcesarTokensParametricosSP = Resultado
        End Try

    End Function

End Module
