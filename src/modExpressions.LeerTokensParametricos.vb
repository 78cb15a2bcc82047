' Splits an expression string into an array of Token records using a character-by-character state
' machine, and returns how many tokens it produced. State 0 recognises function names, the PI
' constant and single-character symbols. States 1 to 4 build up a % or $ reference, a quoted
' string or a number over several passes. State 5 captures a function's argument text whole by
' tracking parenthesis depth, and state 9 discards the rest of the input after an error. Each
' finished token is appended by growing the caller's array by one, and failures are reported
' through the shared error_en_expresion flag and AddLog instead of an exception.
Imports System.Math
Partial Module modExpressions

    ''' <summary>
    ''' Returns the number of tokens stored in lista_tokens, or 0 after any error. Example:
    ''' "%A(1,2)+x&lt;=3" yields five tokens: %A with argument text "1,2", then +, x, the &lt;=
    ''' comparison, and the number 3.
    ''' </summary>
    Function LeerTokensParametricos(ByVal expresion As String, ByRef lista_tokens() As Token) As Integer
        'Recoloca los símbolos de comparación para no confundirlos con los bloques definidos con <>
        Dim caracter_actual As Char
        ' Each two-character comparison becomes a single character so that state 0 can match it
        ' with one Case. For example, "x<=3" becomes "x«3" and yields x, « (tipo 4 subtipo 3) and
        ' 3. The substitutes also stay in any text captured in states 2 and 5.
        Dim expresionaux As String = expresion.Replace("<=", "«").Replace(">=", "»").Replace("<>", "±")
        Dim lectura_numero As Double
        ' Depth of open parentheses inside a function call; it is set to 1 once the call's own
        ' opening parenthesis has been consumed, and the call ends when it returns to 0.
        Dim error_parentesis As Integer
        ' 0 = between tokens, 1 = after % or $, 2 = inside quotes, 3 = reading a number, 4 =
        ' reading a number that began with a dot, 5 = inside function arguments, 9 = error.
        Dim estado As Integer = 0
        ' Both the count of stored tokens and the next free index in lista_tokens.
        Dim ind_tok As Integer = 0
        ' A fresh Token is started after every store, so each token begins from new fields rather
        ' than from the previous token's fields.
        Dim token_aux As New Token
        Try
            ' Any pass that leaves the text unconsumed (a terminator seen in state 3 or 4) also
            ' moves to state 0 or 9, and both of those consume on the next pass, so the loop
            ' always ends.
            While expresionaux.Length > 0
                caracter_actual = expresionaux.Chars(0)
                ' ************* ESTADO INICIAL *****************************************
                If estado = 0 Then
                    ' Every function prefix includes its "(", so "SIN(" cannot match inside
                    ' "ASIN(", and "ATAN(" does not catch "ATAN2(" because their fifth characters
                    ' differ. The name and parenthesis are consumed together, and the argument
                    ' text is collected in state 5.
                    If expresionaux.StartsWith("ABS(") Then
                        ' Function tokens are tipo 2, and subtipo numbers the names in the order
                        ' they are tested here, from 0 for ABS to 12 for FTOA.
                        token_aux.tipo = 2
                        token_aux.subtipo = 0
                        expresionaux = expresionaux.Substring(4)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("INT(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 1
                        expresionaux = expresionaux.Substring(4)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("ROUND(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 2
                        expresionaux = expresionaux.Substring(6)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5

                    ElseIf expresionaux.StartsWith("SIN(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 3
                        expresionaux = expresionaux.Substring(4)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("COS(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 4
                        expresionaux = expresionaux.Substring(4)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("TAN(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 5
                        expresionaux = expresionaux.Substring(4)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("ASIN(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 6
                        expresionaux = expresionaux.Substring(5)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("ACOS(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 7
                        expresionaux = expresionaux.Substring(5)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("ATAN(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 8
                        expresionaux = expresionaux.Substring(5)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5

                    ElseIf expresionaux.StartsWith("ATAN2(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 9
                        expresionaux = expresionaux.Substring(6)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("SQRT(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 10
                        expresionaux = expresionaux.Substring(5)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("ATOF(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 11
                        expresionaux = expresionaux.Substring(5)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("FTOA(") Then
                        token_aux.tipo = 2
                        token_aux.subtipo = 12
                        expresionaux = expresionaux.Substring(5)
                        error_parentesis = 1
                        token_aux.valor_string = ""
                        estado = 5
                    ElseIf expresionaux.StartsWith("PI") Then
                        ' PI is matched on its two letters alone and emitted as an ordinary
                        ' numeric literal (tipo 6 subtipo 0), so later stages cannot tell it apart
                        ' from a typed number.
                        token_aux.tipo = 6
                        token_aux.subtipo = 0
                        lectura_numero = PI
                        ' The Double from System.Math is passed to TDec through its string form.
                        token_aux.valor_decimal = TDec(lectura_numero.ToString)
                        ReDim Preserve lista_tokens(ind_tok)
                        lista_tokens(ind_tok) = token_aux
                        ind_tok += 1
                        token_aux = New Token
                        ' This branch consumes its own two characters, so it skips the
                        ' single-character Substring at the end of the Else branch.
                        expresionaux = expresionaux.Substring(2)
                    Else
                        ' An uppercase letter that did not begin a known function name reaches
                        ' Case Else here and starts the error state.
                        Select Case caracter_actual
                            ' Tipo 0 groups the structural characters: ( is subtipo 0, ) is 1 and
                            ' , is 2. Parentheses outside function calls become separate tokens.
                            Case "("
                                token_aux.tipo = 0
                                token_aux.subtipo = 0
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case ")"
                                token_aux.tipo = 0
                                token_aux.subtipo = 1
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case ","
                                token_aux.tipo = 0
                                token_aux.subtipo = 2
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "+"
                                ' Tipo 1 holds arithmetic operators in the order + - * / ^ as
                                ' subtipo 0 to 4.
                                token_aux.tipo = 1
                                token_aux.subtipo = 0
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "-"
                                token_aux.tipo = 1
                                token_aux.subtipo = 1
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "*"
                                token_aux.tipo = 1
                                token_aux.subtipo = 2
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "/"
                                token_aux.tipo = 1
                                token_aux.subtipo = 3
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "^"
                                token_aux.tipo = 1
                                token_aux.subtipo = 4
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "@"
                                ' @, & and ! share tipo 3 as subtipo 0, 1 and 2.
                                token_aux.tipo = 3
                                token_aux.subtipo = 0
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "&"
                                token_aux.tipo = 3
                                token_aux.subtipo = 1
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "!"
                                token_aux.tipo = 3
                                token_aux.subtipo = 2
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "<"
                                ' Tipo 4 holds the comparisons: < > = as subtipo 0 to 2, then the
                                ' substituted <=, >= and <> as 3 to 5.
                                token_aux.tipo = 4
                                token_aux.subtipo = 0
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case ">"
                                token_aux.tipo = 4
                                token_aux.subtipo = 1
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "="
                                token_aux.tipo = 4
                                token_aux.subtipo = 2
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "«"
                                token_aux.tipo = 4
                                token_aux.subtipo = 3
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "»"
                                token_aux.tipo = 4
                                token_aux.subtipo = 4
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "±"
                                token_aux.tipo = 4
                                token_aux.subtipo = 5
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            Case "%"
                                token_aux.tipo = 5
                                token_aux.subtipo = 0
                                ' codigo keeps the sigil, so the finished code reads "%A" or "$A".
                                ' State 1 then requires an uppercase letter.
                                token_aux.codigo = caracter_actual
                                estado = 1
                            Case "$"
                                token_aux.tipo = 5
                                token_aux.subtipo = 1
                                token_aux.codigo = caracter_actual
                                estado = 1
                            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                token_aux.tipo = 6
                                token_aux.subtipo = 0
                                ' The digits are held as text in codigo until a terminator or the
                                ' end of input, and only then converted to a value.
                                token_aux.codigo = caracter_actual
                                estado = 3
                            Case "."
                                token_aux.tipo = 6
                                token_aux.subtipo = 0
                                ' Prefixing "0" means ".5" is later converted from "0.5". State 4
                                ' accepts only digits, so a second dot is an error.
                                token_aux.codigo = "0."
                                estado = 4
                            Case """"
                                token_aux.tipo = 6
                                token_aux.subtipo = 1
                                ' The opening quote is not kept. State 2 collects everything up to
                                ' the next quote.
                                token_aux.valor_string = ""
                                estado = 2
                            Case "a" To "z"
                                token_aux.tipo = 6
                                token_aux.subtipo = 2
                                ' Each character in this range is a complete token by itself, so
                                ' "xy" gives two separate tokens, x and y.
                                token_aux.valor_string = caracter_actual
                                ReDim Preserve lista_tokens(ind_tok)
                                lista_tokens(ind_tok) = token_aux
                                ind_tok += 1
                                token_aux = New Token
                            ' Spaces separate tokens and are dropped.
                            Case " "
                            Case Else
                                ' Once in state 9, the final Else branch consumes the rest of the
                                ' text without producing tokens.
                                estado = 9 ' error
                        End Select
                        ' Consumes the one character handled by the Select. The function-name
                        ' branches consumed their own prefix width above.
                        expresionaux = expresionaux.Substring(1)
                    End If
                ElseIf estado = 1 Then
                    ' Exactly one letter follows the sigil. For "%AB", the token %A is emitted and
                    ' B is then rejected in state 0.
                    If Asc(caracter_actual) >= 65 And Asc(caracter_actual) <= 90 Then 'Letras mayúsculas
                        token_aux.codigo = token_aux.codigo & CType(caracter_actual, String)
                        expresionaux = expresionaux.Substring(1)
                        ' In this case codigo keeps the reference name, for example "%F", and
                        ' valor_string receives the raw argument text just as it does for the
                        ' built-in functions.
                        If expresionaux.StartsWith("(") Then  'Las funciones introducidas con %nombre_interno o $nombre (definidas por el programador)
                            expresionaux = expresionaux.Substring(1)
                            token_aux.valor_string = ""  'Para buscar los argumentos de la función
                            error_parentesis = 1
                            estado = 5
                        Else
                            token_aux.valor_string = ""  'Los campos para las variables
                            ReDim Preserve lista_tokens(ind_tok)
                            lista_tokens(ind_tok) = token_aux
                            ind_tok += 1
                            token_aux = New Token
                            estado = 0
                        End If
                    Else
                        estado = 9 ' error
                    End If
                ElseIf estado = 2 Then
                    ' There is no escape sequence, so the first quote always closes the literal.
                    ' Operators inside it are kept as text, with their substitutes: "a<=b" in
                    ' quotes gives valor_string a«b.
                    If caracter_actual = """"c Then
                        ReDim Preserve lista_tokens(ind_tok)
                        lista_tokens(ind_tok) = token_aux
                        ind_tok += 1
                        token_aux = New Token
                        estado = 0
                    Else
                        token_aux.valor_string &= caracter_actual
                    End If
                    expresionaux = expresionaux.Substring(1)
                ElseIf estado = 3 Then
                    ' Digits and dots accumulate. A listed terminator ends the number, and any
                    ' other character is an error.
                    Select Case caracter_actual
                        Case "."
                            token_aux.codigo &= caracter_actual
                            estado = 3
                            expresionaux = expresionaux.Substring(1)
                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                            token_aux.codigo &= caracter_actual
                            expresionaux = expresionaux.Substring(1)
                        ' The character that ends a number is not consumed here. State 0 reads it
                        ' again on the next pass and emits it as its own token. Any other
                        ' follower, such as a letter or a quote, switches to the error state.
                        Case "(", ")", "+", "-", "*", "/", "^", " ", ",", "@", "&", "!", "<", ">", "=", "«", "»", "±"
                            ' The number's text is converted by TDec only when the number is
                            ' complete.
                            token_aux.valor_decimal = TDec(token_aux.codigo)
                            ReDim Preserve lista_tokens(ind_tok)
                            lista_tokens(ind_tok) = token_aux
                            ind_tok += 1
                            token_aux = New Token
                            estado = 0
                        Case Else
                            estado = 9 ' error
                    End Select
                ElseIf estado = 4 Then
                    ' Reached only after a leading dot, so only digits can extend the number here.
                    Select Case caracter_actual
                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                            token_aux.codigo = token_aux.codigo & caracter_actual
                            expresionaux = expresionaux.Substring(1)
                        ' These are the same terminators as in state 3, and they are left
                        ' unconsumed for state 0 in the same way.
                        Case "(", ")", "+", "-", "*", "/", "^", " ", ",", "@", "&", "!", "<", ">", "=", "«", "»", "±"
                            token_aux.valor_decimal = TDec(token_aux.codigo)
                            ReDim Preserve lista_tokens(ind_tok)
                            lista_tokens(ind_tok) = token_aux
                            ind_tok += 1
                            token_aux = New Token
                            estado = 0
                        Case Else
                            estado = 9 ' error
                    End Select
                ElseIf estado = 5 Then
                    ' Nested parentheses are kept in the text and counted. For "ABS(INT(x)+1)" the
                    ' depth goes 1, 2, 1, 0, and valor_string ends as INT(x)+1.
                    If caracter_actual = "(" Then
                        error_parentesis += 1
                        token_aux.valor_string &= caracter_actual
                    ElseIf caracter_actual = ")" Then
                        error_parentesis -= 1
                        ' The call's final ")" is not stored. Commas between arguments stay in
                        ' valor_string, so splitting the arguments is not done here.
                        If error_parentesis = 0 Then  'CierreParentesis
                            ReDim Preserve lista_tokens(ind_tok)
                            lista_tokens(ind_tok) = token_aux
                            ind_tok += 1
                            token_aux = New Token
                            estado = 0
                        Else
                            token_aux.valor_string &= caracter_actual
                        End If
                    Else
                        token_aux.valor_string &= caracter_actual
                    End If
                    ' Every character in state 5 is consumed, including the closing parenthesis
                    ' that ends the call.
                    expresionaux = expresionaux.Substring(1)
                Else
                    ' State 9: the text is discarded one character per pass until the input runs
                    ' out.
                    expresionaux = expresionaux.Substring(1)
                End If
            End While
            ' States 1, 2, 5 and 9 at the end of input mean a dangling % or $, an unclosed quote,
            ' an unclosed function call, or an earlier error. States 3 and 4 mean the text ended
            ' in the middle of a number, which has had no terminator to emit it yet.
            If estado = 1 Or estado = 2 Or estado = 5 Or estado = 9 Then
                ' This branch has no Return, so the function ends with the Integer default of 0.
                ' Tokens stored before the error stay in lista_tokens, and this function sets
                ' error_en_expresion only to True, never back to False.
                error_en_expresion = True
            ElseIf estado = 3 Or estado = 4 Then
                ' The pending number is converted and stored here because no terminator arrived to
                ' do it inside the loop.
                token_aux.valor_decimal = TDec(token_aux.codigo)
                ReDim Preserve lista_tokens(ind_tok)
                lista_tokens(ind_tok) = token_aux
                ' ind_tok was not advanced for this last token, hence the +1. For "2+3", 2 and +
                ' are stored with ind_tok = 2, and 3 is stored here, giving 3.
                Return ind_tok + 1
            Else
                ' In state 0 every token is already stored. Empty or all-space input returns 0 and
                ' leaves lista_tokens as it was passed in.
                Return ind_tok
            End If
        Catch ex As Exception
            ' Any exception is logged with the function's name as a prefix and reported the same
            ' way as a parse error: the flag is set and 0 is returned.
            AddLog("modExpressions.LeerTokensParametricos: " & ex.Message())
            error_en_expresion = True
            Return 0
        End Try
    End Function
End Module
