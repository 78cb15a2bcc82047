' Splits a formula string into tokens in the caller's TokenDecimal array and returns how many it
' stored, using a state machine driven by each character. State 0 classifies each character.
' Parentheses and operator symbols become tokens at once, and letters A to W become one-letter
' tokens. X, Y and Z open a longer name (state 4), a digit or a leading dot opens a number (states
' 2 and 3), and an opening brace opens a braced group (state 5). An unexpected character moves to
' state 9, which drains the rest of the string, and the end-of-input checks or the handler then
' raise the shared error_en_expresion flag.
Imports System.Math
Partial Module modExpressions

#Region " CALCULOS "

    ''' <summary>
    ''' lista_tokens is grown with ReDim Preserve by one slot for each stored token. After a
    ''' successful non-empty read it holds exactly the returned number of tokens, with upper bound
    ''' count minus one.
    ''' </summary>
    Public Function LeerTokensFormula(ByVal expresion As String, ByRef lista_tokens() As TokenDecimal) As Integer
        Try
            Dim s As String = expresion
            Dim cant_tokens, estado As Integer
            Dim c As Char
            Dim token As New TokenDecimal

            cant_tokens = 0
            estado = 0
            token = Nothing

            ' Each pass reads only the first remaining character. Only branches that accept a
            ' character strip it from s, so states 2, 3 and 4 leave a closing delimiter in place
            ' for state 0 to read on the next pass.
            Do While s.Length > 0
                c = s.Chars(0)
                Select Case estado
                    Case 0
                        ' X, Y and Z are tested before the range below, so they open a name in
                        ' state 4 instead of becoming one-letter tokens.
                        If Asc(c) = Asc("Z") Then
                            token.tipo = 2 : token.codigo = "Z" : estado = 4
                        ElseIf Asc(c) = Asc("Y") Then
                            token.tipo = 2 : token.codigo = "Y" : estado = 4
                        ElseIf Asc(c) = Asc("X") Then
                            token.tipo = 2 : token.codigo = "X" : estado = 4
                        ElseIf Asc(c) = Asc("{") Then
                            token.tipo = 4 : token.codigo = "" : estado = 5
                        ElseIf Asc(c) >= Asc("A") And Asc(c) < Asc("Y") Then
                            token.tipo = 2 : token.codigo = c
                            ReDim Preserve lista_tokens(cant_tokens)
                            lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                        Else
                            Select Case c
                                ' Parentheses are tipo 0, with subtipo 0 for open and 1 for close.
                                ' The operator symbols that follow are tipo 1, with subtipo 0 to
                                ' 10 in the order listed.
                                Case "(" : token.tipo = 0 : token.subtipo = 0
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case ")" : token.tipo = 0 : token.subtipo = 1
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "+" : token.tipo = 1 : token.subtipo = 0
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "-" : token.tipo = 1 : token.subtipo = 1
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "*" : token.tipo = 1 : token.subtipo = 2
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "/" : token.tipo = 1 : token.subtipo = 3
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "^" : token.tipo = 1 : token.subtipo = 4
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "<" : token.tipo = 1 : token.subtipo = 5
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case ">" : token.tipo = 1 : token.subtipo = 6
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "=" : token.tipo = 1 : token.subtipo = 7
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "«" : token.tipo = 1 : token.subtipo = 8
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "»" : token.tipo = 1 : token.subtipo = 9
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "±" : token.tipo = 1 : token.subtipo = 10
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                    token.tipo = 3 : token.codigo = c : estado = 2
                                ' A number that starts with a dot gets a leading zero, so ".5" is
                                ' kept as codigo "0.5" for TDec.
                                Case "." : token.tipo = 3 : token.codigo = "0." : estado = 3
                                Case " "
                                    'solo ignorar un espacio
                                Case Else : estado = 9
                            End Select
                        End If
                        ' State 0 consumes one character on every branch, including the one that
                        ' sets state 9, so no character is seen twice here.
                        s = s.Substring(1) 'quitar un char de la izquierda.
                    ' Integer part of a number. Digits accumulate and a dot moves to state 3. A
                    ' delimiter stores the token with valor from TDec and is left unconsumed.
                    ' Anything else, such as the X in "2X", sets state 9.
                    Case 2
                        Select Case c
                            Case "."
                                token.codigo &= c : estado = 3
                                s = s.Substring(1)
                            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                token.codigo &= c
                                s = s.Substring(1)
                            Case "(", ")", _
                                 "+", "-", "*", "/", "^", "<", ">", "=", "«", "»", "±", _
                                 " "
                                token.valor = TDec(token.codigo)
                                ReDim Preserve lista_tokens(cant_tokens)
                                lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                estado = 0
                            Case Else : estado = 9
                        End Select
                    ' Fraction part, where only digits may follow, so "1.2.3" reaches state 9 at
                    ' the second dot. Trace of "2.5*": "2" opens state 2, "." moves here with
                    ' "2.", "5" makes "2.5", and "*" stores the number, then becomes its own token
                    ' in state 0.
                    Case 3
                        Select Case c
                            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                token.codigo &= c
                                s = s.Substring(1)
                            Case "(", ")", _
                                 "+", "-", "*", "/", "^", "<", ">", "=", "«", "»", "±", _
                                 " "
                                token.valor = TDec(token.codigo)
                                ReDim Preserve lista_tokens(cant_tokens)
                                lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                estado = 0
                            Case Else : estado = 9
                        End Select
                    ' Name opened by X, Y or Z. Digits keep it open, while one letter from A to Y
                    ' or a to y is appended and closes it at once. So "X12B" is one token, and
                    ' "XAB" gives "XA" then "B".
                    Case 4
                        If Asc(c) >= Asc("A") And Asc(c) < Asc("Z") Then
                            token.codigo &= c
                            ReDim Preserve lista_tokens(cant_tokens)
                            lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                            estado = 0
                            s = s.Substring(1)
                        ElseIf Asc(c) >= Asc("a") And Asc(c) < Asc("z") Then
                            token.codigo &= c
                            ReDim Preserve lista_tokens(cant_tokens)
                            lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                            estado = 0
                            s = s.Substring(1)
                        Else
                            Select Case c
                                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                    token.codigo &= c
                                    s = s.Substring(1)
                                ' A delimiter closes a name that has no closing letter, such as
                                ' "X1" in "X1+2", without consuming the delimiter.
                                Case "(", ")", _
                                     "+", "-", "*", "/", "^", "<", ">", "=", "«", "»", "±", _
                                     " "
                                    ReDim Preserve lista_tokens(cant_tokens)
                                    lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                                    estado = 0
                                Case Else : estado = 9
                            End Select
                        End If

                    ' Every character up to the next closing brace is kept as typed, spaces and
                    ' further opening braces included. The closing brace is consumed but not
                    ' stored, so "{a b}" gives one tipo 4 token with codigo "a b".
                    Case 5 'estado agregado en la v9.x para contar dim tokens = {}
                        If c = "}" Then
                            ReDim Preserve lista_tokens(cant_tokens)
                            lista_tokens(cant_tokens) = token : cant_tokens += 1 : token = Nothing
                            estado = 0
                        Else
                            token.codigo &= c
                        End If
                        s = s.Substring(1)
                    ' State 9 only consumes characters, so the loop runs to the end of the string
                    ' with estado still 9.
                    Case Else
                        s = s.Substring(1)
                End Select
            Loop

            ' This only ever sets the flag and never clears it. States 5 and 9, an unclosed brace
            ' or an earlier error, have no Return, so the function yields 0 while lista_tokens
            ' keeps whatever was stored before the error.
            If estado = 5 Or estado = 9 Then
                error_en_expresion = True
            ElseIf estado = 2 Or estado = 3 Then
                token.valor = TDec(token.codigo)
                ReDim Preserve lista_tokens(cant_tokens)
                lista_tokens(cant_tokens) = token
                Return cant_tokens + 1
            ElseIf estado = 4 Then
                ReDim Preserve lista_tokens(cant_tokens)
                lista_tokens(cant_tokens) = token
                Return cant_tokens + 1
            Else '0
                ' An empty expresion returns 0 and leaves lista_tokens untouched.
                Return cant_tokens
            End If
        Catch ex As Exception
            ' Any exception in the loop is logged under the method name and reported through the
            ' flag with a zero count. lista_tokens keeps the tokens stored before the failure.
            AddLog("modExpressions.LeerTokensFormula: " & ex.Message)
            error_en_expresion = True
            Return 0
        End Try
    End Function

#End Region

End Module
