' Evaluates arithmetic formulas written as text, made of numbers, the operators + - * / ^,
' parentheses and concept codes between angle brackets. EvaluarExpresionAlgebraica first tokenizes
' the text with LeerTokensExpresionAlgebraica. It can then replace concept codes with quantities
' read through pmt and the database. ProcesarTokensAlgebraicos then collapses parenthesized
' groups, innermost first, and hands flat token lists to ProcesarTokensAlgebraicosSP. All three
' functions share the flag error_en_expresion, which only EvaluarExpresionAlgebraica clears; on
' failure they set it and return Nothing, which for Decimal is 0, so callers must check the flag
' to tell an error from a real zero.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Module modExpressions

    Function EvaluarExpresionAlgebraica(ByVal expresion As String, ByVal modo As String) As Decimal

        Try

            error_en_expresion = False

            Dim lista_tokens() As TokenDecimal
            ' Gives the array one element before tokenizing; the tokenizer grows it by one slot
            ' per token it emits.
            ReDim Preserve lista_tokens(0)

            ' Commas become dots so that a decimal comma tokenizes as part of a number; this also
            ' rewrites any comma written inside a <code>.
            Dim total_tokens = LeerTokensExpresionAlgebraica(expresion.Replace(",", "."), lista_tokens)

            ' On a tokenizing error the token count is 0 and the list is unusable, so evaluation
            ' stops here with 0.
            If error_en_expresion Then
                Return Nothing
            End If

            ' Concept codes are resolved only in these two modes; in any other mode, tipo 2 tokens
            ' reach the processor unchanged.
            If modo = "REAL" Or modo = "CERT" Then

                ' SI POR LO MENOS UNO DE LOS TOKEN CONTIENE UNA CLAVE DE CONCEPTO SE PROCEDE A SUSTITUIRLA POR SU
                ' VALOR NUMERICO

                Dim i As Integer
                Dim clave_codigo As String
                Dim clave_idx As Long
                Dim idxPartida As Long
                Dim sql_query As String
                Dim cmd As OleDbCommand
                Dim concepto As clsConcepto
                Dim partida As clsPartida

                i = 0
                While i < total_tokens
                    If lista_tokens(i).tipo = 2 Then

                        ' The token is retagged as a number before the lookup, so an unknown code,
                        ' or one with no matching row, evaluates as 0 instead of failing.
                        lista_tokens(i).tipo = 3

                        ' The lookup always uses the upper-case form, whatever case was typed.
                        clave_codigo = lista_tokens(i).codigo.ToUpper

                        If pmt.ExisteConcepto(clave_codigo) Then
                            concepto = pmt.Concepto(clave_codigo)
                            clave_idx = concepto.GetDataLong("idx")

                            ' Finds a Descomposiciones row whose hijo is the concept's idx; that
                            ' row's idx is then used as the key for pmt.Partida.
                            sql_query = "SELECT idx FROM Descomposiciones WHERE [hijo]=" _
                                & clave_idx
                            cmd = New OleDbCommand(sql_query, pmt.cnn)

                            Using cmd
                                ' ExecuteScalar returns the first column of the first row, so only
                                ' one match is used, or Nothing when there are no rows; Option
                                ' Strict Off converts that to Long, and Nothing becomes 0.
                                idxPartida = cmd.ExecuteScalar
                            End Using

                            If idxPartida = 0 Then
                                lista_tokens(i).valor = Nothing
                            Else
                                partida = pmt.Partida(idxPartida)

                                ' REAL takes the partida's cant_real and CERT takes its cant_cert.
                                If modo = "REAL" Then
                                    lista_tokens(i).valor = partida.GetDataDecimal("cant_real")
                                Else
                                    lista_tokens(i).valor = partida.GetDataDecimal("cant_cert")
                                End If
                            End If
                        Else
                            lista_tokens(i).valor = Nothing
                        End If

                    End If

                    i += 1
                End While

            End If

            EvaluarExpresionAlgebraica = RoundDec(ProcesarTokensAlgebraicos(lista_tokens, total_tokens), 2)

            ' An error raised while reducing the tokens also yields 0, never a partial result.
            If error_en_expresion Then EvaluarExpresionAlgebraica = Nothing

        Catch ex As Exception
            ' Any exception is logged, flagged and reported as 0, like the other failures.
            AddLog("modExpressions.EvaluarExpresionAlgebraica: " & ex.Message)
            error_en_expresion = True
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Scans the text one character at a time with a state machine, appending TokenDecimal entries
    ''' to lista_tokens and returning their count. For example, "12+&lt;A1&gt;" gives 12 (tipo 3), +
    ''' (tipo 1, subtipo 0) and A1 (tipo 2), a count of 3.
    ''' </summary>
    Function LeerTokensExpresionAlgebraica(ByVal expresion As String, ByRef lista_tokens() As TokenDecimal) As Integer

        Try
            Dim Exp = expresion
            Dim estado As Integer
            Dim caracter As Char
            Dim token As TokenDecimal
            Dim num_tokens As Integer

            ' estado 0 is between tokens, 1 is inside <...>, 2 is in a number's integer part, 3 is
            ' after its decimal point, and 9 means an invalid character was found.
            estado = 0
            num_tokens = 0
            token = New TokenDecimal

            While Exp.Length > 0
                caracter = Exp.Chars(0)

                If estado = 0 Then
                    ' Appending "" turns the Char into a String for the Case comparisons.
                    Select Case caracter & ""
                        ' Each single-character token is stored at index num_tokens after the
                        ' array grows by one, and then a fresh token is started.
                        Case "(" : token.tipo = 0 : token.subtipo = 0
                            ReDim Preserve lista_tokens(num_tokens)
                            lista_tokens(num_tokens) = token
                            num_tokens += 1
                            token = New TokenDecimal
                        Case ")" : token.tipo = 0 : token.subtipo = 1
                            ReDim Preserve lista_tokens(num_tokens)
                            lista_tokens(num_tokens) = token
                            num_tokens += 1
                            token = New TokenDecimal

                        Case "+" : token.tipo = 1 : token.subtipo = 0
                            ReDim Preserve lista_tokens(num_tokens)
                            lista_tokens(num_tokens) = token
                            num_tokens += 1
                            token = New TokenDecimal
                        Case "-" : token.tipo = 1 : token.subtipo = 1
                            ReDim Preserve lista_tokens(num_tokens)
                            lista_tokens(num_tokens) = token
                            num_tokens += 1
                            token = New TokenDecimal
                        Case "*" : token.tipo = 1 : token.subtipo = 2
                            ReDim Preserve lista_tokens(num_tokens)
                            lista_tokens(num_tokens) = token
                            num_tokens += 1
                            token = New TokenDecimal
                        Case "/" : token.tipo = 1 : token.subtipo = 3
                            ReDim Preserve lista_tokens(num_tokens)
                            lista_tokens(num_tokens) = token
                            num_tokens += 1
                            token = New TokenDecimal
                        Case "^" : token.tipo = 1 : token.subtipo = 4
                            ReDim Preserve lista_tokens(num_tokens)
                            lista_tokens(num_tokens) = token
                            num_tokens += 1
                            token = New TokenDecimal

                        ' The "<" itself is not kept in codigo.
                        Case "<" : token.tipo = 2 : token.codigo = "" : estado = 1

                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9" : token.tipo = 3 : token.codigo = caracter : estado = 2
                        ' A leading point starts the number as "0.", so ".5" is read as "0.5".
                        Case "." : token.tipo = 3 : token.codigo = "0." : estado = 3

                        ' Spaces are skipped only between tokens; inside <...> they become part of
                        ' the code.
                        Case " "

                        ' Any other character, such as a letter outside angle brackets, marks the
                        ' whole expression as invalid.
                        Case Else : estado = 9

                    End Select

                    Exp = Exp.Substring(1)
                ElseIf estado = 1 Then
                    ' A ">" ends the code, and every other character, including another "<", is
                    ' added to codigo.
                    If caracter & "" = ">" Then
                        ReDim Preserve lista_tokens(num_tokens)
                        lista_tokens(num_tokens) = token
                        num_tokens += 1

                        token = New TokenDecimal

                        estado = 0
                    Else
                        token.codigo += caracter
                    End If

                    Exp = Exp.Substring(1)
                ElseIf estado = 2 Then
                    Select Case caracter & ""
                        ' Moving to state 3 means a second point hits Case Else there and makes
                        ' the expression invalid.
                        Case "." : token.codigo += caracter : estado = 3
                            Exp = Exp.Substring(1)

                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9" : token.codigo += caracter
                            Exp = Exp.Substring(1)

                        ' The terminator is not consumed, so state 0 reads it again on the next
                        ' pass and emits it as its own token.
                        Case "(", ")", "+", "-", "*", "/", "^", " "
                            token.valor = TDec(token.codigo)

                            ReDim Preserve lista_tokens(num_tokens)
                            lista_tokens(num_tokens) = token
                            num_tokens += 1

                            token = New TokenDecimal

                            estado = 0

                        ' A character such as a letter right after a digit is not consumed here;
                        ' the Else branch below discards the rest of the text.
                        Case Else : estado = 9

                    End Select
                ElseIf estado = 3 Then
                    Select Case caracter & ""
                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9" : token.codigo += caracter
                            Exp = Exp.Substring(1)

                        Case "(", ")", "+", "-", "*", "/", "^", " "
                            token.valor = TDec(token.codigo)

                            ReDim Preserve lista_tokens(num_tokens)
                            lista_tokens(num_tokens) = token
                            num_tokens += 1

                            token = New TokenDecimal

                            estado = 0

                        Case Else : estado = 9

                    End Select
                Else
                    Exp = Exp.Substring(1)
                End If

            End While

            ' An unclosed "<" or an invalid character sets the error; the return value is left at
            ' its default of 0.
            If estado = 1 Or estado = 9 Then
                error_en_expresion = True
            ElseIf estado = 2 Or estado = 3 Then
                ' A number that runs to the end of the text never meets a terminator, so it is
                ' flushed here and counted with the + 1.
                token.valor = TDec(token.codigo)
                ReDim Preserve lista_tokens(num_tokens)
                lista_tokens(num_tokens) = token
                LeerTokensExpresionAlgebraica = num_tokens + 1
            Else
                LeerTokensExpresionAlgebraica = num_tokens
            End If

        Catch ex As Exception
            AddLog("modExpressions.LeerTokensExpresionAlgebraica: " & ex.Message)
            error_en_expresion = True
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reduces the first total_tokens entries of lista_tokens in place, one parenthesized group per
    ''' call, and recurses until no parentheses are left.
    ''' </summary>
    Function ProcesarTokensAlgebraicos(ByRef lista_tokens() As TokenDecimal, ByVal total_tokens As Integer) As Decimal

        Try
            Dim i As Integer
            Dim index_inicio As Integer
            Dim index_fin As Integer
            Dim total_tokens_sp As Integer
            Dim lista_tokens_pp() As TokenDecimal

            i = 0
            index_inicio = -1

            ' index_inicio keeps the last "(" found, so no other "(" lies between it and the next
            ' ")", which makes that group the innermost one.
            While i < total_tokens
                If lista_tokens(i).tipo = 0 Then

                    If lista_tokens(i).subtipo = 0 Then
                        index_inicio = i
                    End If

                End If

                i += 1
            End While

            If index_inicio > -1 Then
                i = index_inicio + 1
            Else
                i = 0
            End If

            index_fin = -1

            ' Searches for the first ")" after that "(", or from the start of the list when there
            ' is no "(".
            While index_fin < 0 And i < total_tokens

                If lista_tokens(i).tipo = 0 Then
                    If lista_tokens(i).subtipo = 1 Then
                        index_fin = i
                    End If
                End If

                i += 1
            End While

            ' For 2 * ( 3 + 4 ), index_inicio is 2 and index_fin is 6, so tokens 3 to 5 are
            ' evaluated, the "(" slot takes their value, nothing follows to shift, and the list
            ' shrinks from 7 to 3 tokens.
            If index_fin > 0 And index_inicio > -1 Then

                ' An upper bound of index_fin - index_inicio - 2 gives exactly the tokens strictly
                ' between the two parentheses; for "()" the array is empty.
                ReDim lista_tokens_pp(index_fin - index_inicio - 2)

                For i = 0 To index_fin - index_inicio - 2
                    lista_tokens_pp(i) = lista_tokens(index_inicio + i + 1)
                Next

                ' The "(" slot is reused as a number token that holds the group's value.
                lista_tokens(index_inicio).tipo = 3

                lista_tokens(index_inicio).valor = ProcesarTokensAlgebraicosSP(lista_tokens_pp, index_fin - index_inicio - 1)

                ' Tokens after ")" are moved to follow the new number directly; the stale entries
                ' left past the new count are never read.
                For i = 1 To total_tokens - index_fin - 1

                    lista_tokens(index_inicio + i) = lista_tokens(index_fin + i)

                Next

                ' This removes the inner tokens and the ")", which is index_fin - index_inicio
                ' entries.
                total_tokens_sp = total_tokens - (index_fin - index_inicio)

                ProcesarTokensAlgebraicos = ProcesarTokensAlgebraicos(lista_tokens, total_tokens_sp)

            ElseIf index_fin < index_inicio Then
                error_en_expresion = True
            ElseIf index_inicio = -1 And index_fin > -1 Then
                error_en_expresion = True
            Else

                ' With no parentheses left, the flat list is evaluated directly.
                ProcesarTokensAlgebraicos = ProcesarTokensAlgebraicosSP(lista_tokens, total_tokens)

            End If

            If error_en_expresion Then ProcesarTokensAlgebraicos = Nothing

        Catch ex As Exception
            AddLog("modExpressions.ProcesarTokens: " & ex.Message)
            error_en_expresion = True
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Token of a parametric formula (LeerTokensParametricos): tipo and subtipo as described there.
    ''' </summary>
    Public Structure Token
        Public tipo As Integer
        Public subtipo As Integer
        Public codigo As String
        Public valor_decimal As Decimal
        Public valor_string As String
    End Structure

    ''' <summary>
    ''' Token of an arithmetic formula (LeerTokensExpresionAlgebraica).
    ''' </summary>
    Public Structure TokenDecimal
        ''' <summary>
        ''' 0 parenthesis, 1 operator, 2 concept code still unresolved, 3 number.
        ''' </summary>
        Public tipo As Integer
        ''' <summary>
        ''' For a parenthesis, 0 opens and 1 closes; for an operator, 0 to 4 are + - * / ^ in that
        ''' order.
        ''' </summary>
        Public subtipo As Integer
        Public codigo As String
        ''' <summary>
        ''' Holds the parsed number, a concept's resolved quantity, or the value of a collapsed
        ''' group.
        ''' </summary>
        Public valor As Decimal
    End Structure

    ''' <summary>
    ''' Token of a condition (LeerTokensBooleanos).
    ''' </summary>
    Public Structure TokenBool
        Public tipo As Integer
        Public subtipo As Integer
        Public codigo As String
        Public valor As Boolean
    End Structure

    ''' <summary>
    ''' Token.tipo of a variable: 5 still to be resolved, 6 resolved to a value.
    ''' </summary>
    Public Enum ENUM_TOKENS
        Variable_de_Texto = 5
        Variable_Escalar = 6
    End Enum

End Module
