' Normalizes the spacing of condition and formula strings, and evaluates parametric expressions to
' a Decimal or a String. Each evaluator runs the same pipeline: LeerTokensParametricos fills a
' token array, a variable pass resolves variable tokens against the clsPMTv8 object using the
' characters of the parametros string, and a final pass computes the result. The module-level
' error_en_expresion flag carries failures between these stages. Failing steps report through
' AddLog, set the flag and return 0 or "". Array subscripts are evaluated by calling
' EvaluarExpresionParametricaDecimal again from inside the variable pass, so a nested evaluation
' shares that same flag.
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid


Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Partial Module modExpressions

    ''' <summary>
    ''' Makes two passes over the string. The first pass puts a space before each of ¬ &amp; | =
    ''' &lt; &gt;, and the second puts a space after each of them. The final Replace calls then
    ''' rejoin the two-character comparisons that the passes split apart.
    ''' </summary>
    Function DarFormatoCondiciones(ByVal cadena As String) As String

        Try

            ' Returns at once on empty input, because s(0) below would throw. The error flag is
            ' not touched in that case.
            If cadena = "" Then
                DarFormatoCondiciones = ""
                Exit Function
            End If

            Dim s As String = cadena
            Dim c As Char
            Dim c0 As Char = s(0)
            s = s.Substring(1)
            Dim res As String = c0

            ' The first character is copied unchanged, so an operator at the very start never gets
            ' a leading space.
            While s <> ""

                c = s(0)

                If c = "¬" Then
                    ' A negation only gets a leading space when it does not already follow a space
                    ' or an opening parenthesis, so "(¬x" stays tight.
                    If c0 <> " " And c0 <> "(" Then res += " "
                ElseIf c = "&" Or c = "|" Or c = "=" Or c = "<" Or c = ">" Then
                    If c0 <> " " Then
                        res += " "
                    End If
                End If

                res += c
                c0 = c
                s = s.Substring(1)
            End While

            s = res

            c0 = s(0)
            s = s.Substring(1)
            res = c0
            ' The second pass works on the output of the first and looks at the previous
            ' character, so it adds a space after an operator unless one is already there.
            While s <> ""


                c = s(0)
                If c0 = "¬" Or c0 = "&" Or c0 = "|" Or c0 = "=" Or c0 = "<" Or c0 = ">" Then
                    If c <> " " Then
                        res += " "
                    End If
                End If

                res += c
                c0 = c
                s = s.Substring(1)
            End While

            ' For "a<=b", the first pass gives "a < =b", the second gives "a < = b", and the
            ' Replace turns it into "a <= b".
            DarFormatoCondiciones = res.Replace("< =", "<=").Replace("> =", ">=")


        Catch ex As Exception
            ' Any failure is logged and raises error_en_expresion, and the caller receives "".
            AddLog("modExpressions.DarFormatoCondiciones: " & ex.Message)
            error_en_expresion = True
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Uses the same two-pass scheme as DarFormatoCondiciones, for the arithmetic operators - * / +
    ''' ^. It then applies fixes for a leading decimal comma and for a leading # or ® prefix.
    ''' </summary>
    Function DarFormatoFormula(ByVal cadena As String) As String

        Try

            If cadena = "" Then
                DarFormatoFormula = ""
                Exit Function
            End If

            Dim s As String = cadena
            Dim c As Char
            Dim c0 As Char = s(0)
            s = s.Substring(1)
            Dim res As String = c0

            While s <> ""

                c = s(0)

                ' A minus sign right after "(" or a space gets no extra space, so a sign that
                ' opens a group stays attached to it.
                If c = "-" Then
                    If c0 <> " " And c0 <> "(" Then
                        res += " "
                    End If
                ElseIf c = "*" Or c = "/" Or c = "+" Or c = "^" Then
                    If c0 <> " " Then
                        res += " "
                    End If
                End If

                res += c
                c0 = c
                s = s.Substring(1)
            End While

            s = res

            c0 = s(0)
            s = s.Substring(1)
            res = c0
            While s <> ""


                c = s(0)
                If c0 = "-" Then
                    ' After a minus, no space is added before a digit, a comma or a space, so
                    ' numeric literals stay attached. "2*-3" becomes "2 * -3" and "a-b" becomes "a
                    ' - b". However, "a-3" becomes "a -3", which keeps the literal "-3".
                    If c <> "0" And c <> "1" And c <> "2" And c <> "3" And c <> "4" And c <> "5" And c <> "6" And c <> "7" And c <> "8" And c <> "9" And c <> "," And c <> " " Then
                        res += " "
                    End If
                ElseIf c0 = "*" Or c0 = "/" Or c0 = "+" Or c0 = "^" Then
                    If c <> " " Then
                        res += " "
                    End If
                End If

                res += c
                c0 = c
                s = s.Substring(1)
            End While

            ' A value that starts with the decimal comma gets a zero in front, so ",5" becomes
            ' "0,5".
            If res.StartsWith(",") Then
                res = "0" & res
            End If

            ' Wraps the rest of the string in parentheses after a leading #, so "#x" becomes
            ' "#(x)". The string is left as is when the parentheses are already there or when it
            ' is only "#".
            If res.StartsWith("#") And res.Length > 1 Then
                If res(1) <> "(" Then
                    res = "#(" & res.Substring(1) & ")"
                End If
            End If

            If res.StartsWith("®") And res.Length > 1 Then
                If res(1) <> "(" Then
                    res = "®(" & res.Substring(1) & ")"
                End If
            End If

            DarFormatoFormula = res

        Catch ex As Exception
            AddLog("modExpressions.DarFormatoFormula: " & ex.Message)
            error_en_expresion = True
            Return ""
        End Try
    End Function

#Region " Expresiones parametricas "

    ''' <summary>
    ''' The stages run in order: tokenize, resolve variables, then evaluate. Unlike the two String
    ''' variants, this function does not clear error_en_expresion itself. Instead it checks the flag
    ''' after each stage and returns 0 as soon as the flag is set.
    ''' </summary>
    Function EvaluarExpresionParametricaDecimal(ByVal expresion As String, ByVal id_referencia As Long, ByVal parametros As String, ByRef pmt_origen As clsPMTv8) As Decimal

        Dim lista_tokens() As Token
        ' ReDim Preserve on an unassigned array gives it one element, so the tokenizer starts from
        ' an array that exists.
        ReDim Preserve lista_tokens(0)

        Dim total_tokens As Integer = LeerTokensParametricos(expresion, lista_tokens)

        If error_en_expresion Then

            Return 0
        End If

        ProcesarVariablesParametricas(lista_tokens, total_tokens, id_referencia, parametros, pmt_origen)

        If error_en_expresion Then

            Return 0
        End If

        EvaluarExpresionParametricaDecimal = ProcesarTokensParametricosDecimal(lista_tokens, total_tokens, id_referencia, parametros, pmt_origen)

        If error_en_expresion Then

            Return 0
        End If

    End Function

    Function EvaluarExpresionParametricaString(ByVal expresion As String, ByVal id_referencia As Long, ByVal parametros As String, ByRef pmt_origen As clsPMTv8) As String

        ' Clears the shared flag so that an earlier failure does not make this evaluation return
        ' "".
        error_en_expresion = False

        Dim lista_tokens() As Token
        ReDim Preserve lista_tokens(0)

        Dim total_tokens As Integer = LeerTokensParametricos(expresion, lista_tokens)

        If error_en_expresion Then

            Return ""
        End If

        ' Variables are resolved with no flag check in between. The check after evaluation decides
        ' between the computed string and "".
        ProcesarVariablesParametricas(lista_tokens, total_tokens, id_referencia, parametros, pmt_origen)

        EvaluarExpresionParametricaString = ProcesarTokensParametricosString(lista_tokens, total_tokens, id_referencia, parametros, pmt_origen)

        If error_en_expresion Then

            Return ""
        End If

    End Function

    Function EvaluarExpresionTextoSustitucion(ByVal expresion As String, ByVal id_referencia As Long, ByVal parametros As String, ByRef pmt_origen As clsPMTv8) As String

        error_en_expresion = False

        Dim lista_tokens() As Token
        ReDim Preserve lista_tokens(0)

        ' The text is rewritten by PreprocesarTextoSustitucion before tokenizing. Variables are
        ' then resolved by ProcesarVariablesTextoSustitucion instead of the parametric resolver.
        Dim expresion_convertida As String = PreprocesarTextoSustitucion(expresion)
        Dim total_tokens As Integer = LeerTokensParametricos(expresion_convertida, lista_tokens)

        If error_en_expresion Then

            Return ""
        End If

        ProcesarVariablesTextoSustitucion(lista_tokens, total_tokens, id_referencia, parametros, pmt_origen)

        EvaluarExpresionTextoSustitucion = ProcesarTokensParametricosString(lista_tokens, total_tokens, id_referencia, parametros, pmt_origen)

        If error_en_expresion Then

            Return ""
        End If

    End Function

    ''' <summary>
    ''' Replaces every token of tipo 5 with a resolved value. An empty valor_string marks a scalar
    ''' variable, and a non-empty one holds comma-separated subscript expressions. subtipo 0 selects
    ''' a Decimal lookup and any other subtipo selects a String lookup. Each parameter is a single
    ''' character of parametros: %A uses parametros(0), %B uses parametros(1), and so on.
    ''' </summary>
    Sub ProcesarVariablesParametricas(ByRef lista_tokens() As Token, ByVal total_tokens As Integer, ByVal id_referencia As Long, ByVal parametros As String, ByRef pmt_origen As clsPMTv8)

        Try

            Dim i, k, n, valor As Integer


            For i = 0 To total_tokens - 1

                If lista_tokens(i).tipo = 5 Then
                    ' The type is changed before any lookup, so a token whose lookup throws is
                    ' still left as tipo 6.
                    lista_tokens(i).tipo = 6

                    If lista_tokens(i).valor_string = "" Then
                        If lista_tokens(i).subtipo = 0 Then
                            Select Case lista_tokens(i).codigo

                                Case "%A"

                                    ' %A indexes parametros(0) with no length check. An empty
                                    ' parametros therefore throws here, and the Catch turns that
                                    ' into error_en_expresion.
                                    valor = pmt_origen.PosicionParametro(id_referencia, "%A", parametros(0))
                                    lista_tokens(i).valor_decimal = valor

                                Case "%B"

                                    If parametros.Length > 1 Then
                                        valor = pmt_origen.PosicionParametro(id_referencia, "%B", parametros(1))
                                        lista_tokens(i).valor_decimal = valor
                                    Else
                                        ' When there are too few parameter characters, %B, %C and
                                        ' %D fall back to the variable's own value at position 1,
                                        ' the same path used by every other code.
                                        lista_tokens(i).valor_decimal = pmt_origen.ValorParametroDecimal(id_referencia, lista_tokens(i).codigo, parametros, 1)
                                    End If

                                Case "%C"

                                    If parametros.Length > 2 Then
                                        valor = pmt_origen.PosicionParametro(id_referencia, "%C", parametros(2))
                                        lista_tokens(i).valor_decimal = valor
                                    Else
                                        lista_tokens(i).valor_decimal = pmt_origen.ValorParametroDecimal(id_referencia, lista_tokens(i).codigo, parametros, 1)
                                    End If

                                Case "%D"

                                    If parametros.Length > 3 Then
                                        valor = pmt_origen.PosicionParametro(id_referencia, "%D", parametros(3))
                                        lista_tokens(i).valor_decimal = valor
                                    Else
                                        lista_tokens(i).valor_decimal = pmt_origen.ValorParametroDecimal(id_referencia, lista_tokens(i).codigo, parametros, 1)
                                    End If

                                Case Else

                                    lista_tokens(i).valor_decimal = pmt_origen.ValorParametroDecimal(id_referencia, lista_tokens(i).codigo, parametros, 1)

                            End Select

                            ' codigo is cleared once the value is stored, so only valor_decimal or
                            ' valor_string carries the result.
                            lista_tokens(i).valor_string = ""
                            lista_tokens(i).codigo = ""
                        Else
                            ' For string variables, $A to $D become the position of the matching
                            ' parameter character, and any other code uses position 1. The value
                            ' is then looked up by that position.
                            Select Case lista_tokens(i).codigo
                                Case "$A"
                                    valor = pmt_origen.PosicionParametro(id_referencia, "%A", parametros(0))
                                Case "$B"
                                    If parametros.Length > 1 Then
                                        valor = pmt_origen.PosicionParametro(id_referencia, "%B", parametros(1))
                                    Else
                                        valor = 1
                                    End If
                                Case "$C"
                                    If parametros.Length > 2 Then
                                        valor = pmt_origen.PosicionParametro(id_referencia, "%C", parametros(2))
                                    Else
                                        valor = 1
                                    End If
                                Case "$D"
                                    If parametros.Length > 3 Then
                                        valor = pmt_origen.PosicionParametro(id_referencia, "%D", parametros(3))
                                    Else
                                        valor = 1
                                    End If
                                Case Else
                                    valor = 1
                            End Select
                            lista_tokens(i).valor_string = pmt_origen.ValorParametroString(id_referencia, lista_tokens(i).codigo, parametros, valor)
                            lista_tokens(i).valor_decimal = 0
                            lista_tokens(i).codigo = ""
                        End If

                    Else 'es array

                        Dim arr_val As String = lista_tokens(i).valor_string
                        ' DimensionesVariable is expected to return sizes joined by "x", such as
                        ' "3x4". The loop below runs once per dimension, so a subscript list
                        ' shorter than that throws and is caught.
                        Dim array_indices() As String = arr_val.Split(",".ToCharArray)
                        Dim array_dimensiones() As String = pmt_origen.DimensionesVariable(id_referencia, lista_tokens(i).codigo).Split("x".ToCharArray)

                        Dim tv As Integer = 0

                        For k = 0 To array_dimensiones.Length - 1
                            If array_indices(k) = "%A" Then
                                valor = pmt_origen.PosicionParametro(id_referencia, "%A", parametros(0))
                            ElseIf array_indices(k) = "%B" And parametros.Length > 1 Then
                                valor = pmt_origen.PosicionParametro(id_referencia, "%B", parametros(1))
                            ElseIf array_indices(k) = "%C" And parametros.Length > 2 Then
                                valor = pmt_origen.PosicionParametro(id_referencia, "%C", parametros(2))
                            ElseIf array_indices(k) = "%D" And parametros.Length > 3 Then
                                valor = pmt_origen.PosicionParametro(id_referencia, "%D", parametros(3))
                            Else
                                ' Any subscript other than a usable %A to %D is evaluated as a
                                ' nested decimal expression and converted with CInt. That nested
                                ' call can raise the shared error flag without stopping this loop.
                                valor = CInt(EvaluarExpresionParametricaDecimal(array_indices(k), id_referencia, parametros, pmt_origen))
                            End If

                            ' Builds a 1-based, row-major linear position. For sizes "3x4" and
                            ' subscripts 2,3, the first dimension adds (2-1)*4 = 4 and the last
                            ' adds 3, so tv = 7.
                            If k < array_dimensiones.Length - 1 Then
                                valor -= 1
                                For n = k + 1 To array_dimensiones.Length - 1
                                    valor *= CType(array_dimensiones(n), Integer)
                                Next

                                tv += valor
                            Else
                                tv += valor
                            End If
                        Next

                        ' The subscripts have been folded into tv, so the whole array element is
                        ' read with a single lookup, either Decimal or String according to
                        ' subtipo.
                        If lista_tokens(i).subtipo = 0 Then
                            lista_tokens(i).subtipo = 0
                            lista_tokens(i).valor_decimal = pmt_origen.ValorParametroDecimal(id_referencia, lista_tokens(i).codigo, parametros, tv)
                            lista_tokens(i).codigo = ""
                        Else
                            lista_tokens(i).subtipo = 1
                            lista_tokens(i).valor_string = pmt_origen.ValorParametroString(id_referencia, lista_tokens(i).codigo, parametros, tv)
                            lista_tokens(i).codigo = ""
                        End If
                    End If


                End If
            Next

        Catch ex As Exception
            ' The exception is logged and flags the expression as erroneous. Tokens already resolved keep their values.
            AddLog("modExpressions.ProcesarVariablesParametricas: " & ex.Message)
            error_en_expresion = True
        End Try


    End Sub

#End Region

End Module
