Partial Module modExpressions

    ''' <summary>
    ''' Wraps template text in double quotes and turns each $X or %X reference, X being one letter A
    ''' to Z, into a concatenated call. For a$B(x)c the result is "a"+$B(x)+"c". Empty input gives
    ''' just the two quote marks.
    ''' </summary>
    Public Function PreprocesarTextoSustitucion(ByVal expresion As String) As String
        Dim resultado As String
        Try
            Dim temp_exp As String = expresion
            Dim estado As Integer
            Dim c As Char
            Dim nivel_parentesis As Integer
            ' Every call closes the current literal and opens a new one after itself, so the
            ' output always ends inside a literal.
            resultado = """"
            estado = 0
            Do While temp_exp.Length > 0
                c = temp_exp.Chars(0)
                If estado = 0 Then
                    Select Case CStr(c)
                        Case "$" : estado = 1
                        Case "%" : estado = 2
                        Case Else
                            resultado = resultado & c
                    End Select
                    temp_exp = temp_exp.Substring(1)
                ElseIf estado = 1 Then 'buscando nombre de script
                    ' Only one uppercase ASCII letter is taken as the name, and the letters after
                    ' it go back to literal text. After a non-letter the character is copied but
                    ' the $ itself is not.
                    If Asc(c) >= 65 And Asc(c) <= 90 Then
                        resultado = resultado & """" & "+$" & c
                        temp_exp = temp_exp.Substring(1)

                        If temp_exp.StartsWith("(") Then
                            resultado = resultado & "("
                            nivel_parentesis = 1
                            estado = 3
                            temp_exp = temp_exp.Substring(1)
                        Else
                            resultado = resultado & "+" & """"
                            estado = 0
                        End If
                    Else
                        resultado = resultado & c
                        temp_exp = temp_exp.Substring(1)
                        estado = 0
                    End If
                ElseIf estado = 2 Then 'buscando nombre de constante
                    If Asc(c) >= 65 And Asc(c) <= 90 Then
                        resultado = resultado & """" & "+%" & c
                        temp_exp = temp_exp.Substring(1)

                        If temp_exp.StartsWith("(") Then
                            resultado = resultado & "("
                            nivel_parentesis = 1
                            estado = 3
                            temp_exp = temp_exp.Substring(1)
                        Else
                            resultado = resultado & "+" & """"
                            estado = 0
                        End If
                    Else
                        ' The % is not consumed, so the loop reads it again in state 0 and starts
                        ' another constant lookup with it.
                        If c = "%" Then
                            'Debe ser una constante de modelo, así que se asume que en la
                            'plantilla la constante de modelo estaría dentro de una cadena.
                            estado = 0
                        Else
                            resultado = resultado & "%"
                            estado = 0 'si no se encuentra una letra inmediatamente despues del % entonces se copia el % como texto
                        End If
                    End If
                ElseIf estado = 3 Then
                    ' Parentheses are counted as they come; quote marks inside the arguments do
                    ' not change the count.
                    resultado = resultado & c
                    If c = "(" Then
                        nivel_parentesis = nivel_parentesis + 1
                    ElseIf c = ")" Then
                        nivel_parentesis = nivel_parentesis - 1
                        If nivel_parentesis = 0 Then
                            resultado = resultado & "+" & """"
                            estado = 0
                        End If

                    End If
                    temp_exp = temp_exp.Substring(1)
                End If
            Loop

            ' If the text ends inside a call's arguments or right after $ or %, this closing quote
            ' is still appended.
            resultado = resultado & """"
        Catch ex As Exception
            ' On any exception the empty string is returned and error_en_expresion is raised for
            ' the caller.
            modTools.AddLog("modExpressions.PreprocesarTextoSustitucion: " & ex.Message)
            error_en_expresion = True
            resultado = ""
        End Try
        Return resultado
    End Function

    ''' <summary>
    ''' Reduces a token list to a Decimal. Parameter segments are marked by tipo 0 tokens, with
    ''' subtipo 0 for the name and 1 for the end. Each call evaluates one segment with
    ''' ProcesarTokensParametricosSP, stores the result in the name token and recurses on the
    ''' shortened list. Returns 0 on any error.
    ''' </summary>
    Public Function ProcesarTokensParametricosDecimal(ByRef lista_tokens() As Token, ByVal total_tokens As Integer, ByVal id_referencia As Long, ByVal parametros As String, ByRef pmt_origen As clsPMTv8) As Decimal
        Dim resultado As Decimal
        Try
            Dim i As Integer
            Dim inicio_parametro As Integer = -1
            Dim final_parametro As Integer = -1
            Dim tok_resultado As Token
            Dim num_tokens_parametro As Integer
            Dim tokens_parametro() As Token

            'La función busca el último token de tipo nombre de parámetro ( subtipo = 0 para control de varios guiones bajos). Con base en éste 
            'la función busca el término de los parámetros (terminado en 1 por el preprocesador de tokens: )
            'Si encuentra ambos tokens de parámetro entonces extrae los tokens del parámetro
            'y los envía a procesar como un nuevo juego de tokens en otra función

            'Primero se busca el inicio del parámetro
            i = 0
            ' The loop does not stop at the first match, so the last parameter name wins. Nested
            ' parameters are therefore reduced innermost first, one per recursive call.
            Do While i < total_tokens
                If lista_tokens(i).tipo = 0 Then

                    If lista_tokens(i).subtipo = 0 Then
                        'se encontró el inicio de un parámetro, así que guardamos el índice del token
                        inicio_parametro = i
                    End If

                End If
                i = i + 1
            Loop

            If inicio_parametro > -1 Then
                'se encontró el inicio de un nombre de parámetro, así que ahora buscamos el fin del parámetro
                i = inicio_parametro + 1
            Else
                'no se encontró un parámetro entonces iniciamos la búsqueda de un fin de parámetro independientemente
                i = 0
            End If

            ' The end search starts after the chosen name, so an end marker placed before it is
            ' never seen here.
            Do While final_parametro < 0 And i < total_tokens
                If lista_tokens(i).tipo = 0 Then

                    If lista_tokens(i).subtipo = 1 Then
                        'se encontró el fin de un parámetro, así que almacenamos el valor de i y salimos del ciclo
                        final_parametro = i
                    End If

                End If
                i = i + 1
            Loop

            If final_parametro > 0 And inicio_parametro > -1 Then
                'se encontró un parámetro y su fin, así que se procede a extraer los tokens del parámetro y enviarlos a procesar
                'como un juego independiente

                'se redimensiona el arreglo tokens_parametro para que contenga los tokens del parámetro completo
                ReDim tokens_parametro(final_parametro - inicio_parametro - 2)

                For i = 0 To final_parametro - inicio_parametro - 2
                    tokens_parametro(i) = lista_tokens(inicio_parametro + i + 1)
                Next

                'se indica que el parámetro aun no ha sido procesado
                lista_tokens(inicio_parametro).tipo = 6

                tok_resultado = ProcesarTokensParametricosSP(tokens_parametro, final_parametro - inicio_parametro - 1, id_referencia, parametros, pmt_origen)
                lista_tokens(inicio_parametro).subtipo = tok_resultado.subtipo
                lista_tokens(inicio_parametro).valor_decimal = tok_resultado.valor_decimal
                lista_tokens(inicio_parametro).valor_string = tok_resultado.valor_string

                'ya se evaluó el parámetro, así que ahora se eliminan todos los tokens de parámetro (nombre, MLD y separador del arreglo de tokens original
                For i = 1 To total_tokens - final_parametro - 1
                    lista_tokens(inicio_parametro + i) = lista_tokens(final_parametro + i)
                Next

                num_tokens_parametro = total_tokens - (final_parametro - inicio_parametro)

                ' lista_tokens is ByRef and is rewritten in place, so the caller's array no longer
                ' holds the original tokens after this call.
                resultado = ProcesarTokensParametricosDecimal(lista_tokens, num_tokens_parametro, id_referencia, parametros, pmt_origen)
            Else
                ' When a name was found, this holds only because no end marker follows it and
                ' final_parametro is still -1.
                If final_parametro < inicio_parametro Then
                    'Error: se encontró el final de un parámetro antes que el nombre del parámetro
                    error_en_expresion = True
                ElseIf inicio_parametro = -1 And final_parametro > -1 Then
                    'Error: se encontro el final de un parámetro sin que se haya encontrado su inicio
                    error_en_expresion = True
                Else
                    ' Neither a name nor an end marker remains, so the whole list is evaluated in
                    ' one call. This is where the recursion stops.
                    tok_resultado = ProcesarTokensParametricosSP(lista_tokens, total_tokens, id_referencia, parametros, pmt_origen)
                    resultado = tok_resultado.valor_decimal
                End If
            End If

            ' error_en_expresion is module state that this function sets but never clears, so an
            ' error raised by any earlier call also forces 0 here.
            If error_en_expresion Then
                resultado = 0
            End If
        Catch ex As Exception
            modTools.AddLog("modExpressions.ProcesarTokensParametricos: " & ex.Message)
            error_en_expresion = True
            resultado = 0
        End Try
        Return resultado
    End Function

    ''' <summary>
    ''' Same reduction as ProcesarTokensParametricosDecimal, but it returns valor_string and gives
    ''' "" on error.
    ''' </summary>
    Public Function ProcesarTokensParametricosString(ByRef lista_tokens() As Token, ByVal total_tokens As Integer, ByVal id_referencia As Long, ByVal parametros As String, ByRef pmt_origen As clsPMTv8) As String
        Dim resultado As String
        Try
            Dim i As Integer
            Dim inicio_parametro As Integer = -1
            Dim final_parametro As Integer = -1
            Dim tok_resultado As Token
            Dim num_tokens_parametro As Integer
            Dim tokens_parametro() As Token

            'La función busca el último token de tipo nombre de parámetro. Con base en éste la función busca el término de los parámetros (terminado en 1 por el
            'proprocesador de tokens: ). Si encuentra ambos tokens de parámetro entonces extrae dichos tokens y los envía
            'a procesar como un nuevo juego de tokens en otra función

            'Primero se busca el inicio del parámetro
            i = 0
            Do While i < total_tokens
                If lista_tokens(i).tipo = 0 Then

                    If lista_tokens(i).subtipo = 0 Then
                        'se encontró el inicio de un parámetro, así que guardamos el índice del token
                        inicio_parametro = i
                    End If

                End If
                i = i + 1
            Loop

            If inicio_parametro > -1 Then
                'se encontró el inicio de un nombre de parámetro, así que ahora buscamos el fin del parámetro
                i = inicio_parametro + 1
            Else
                'no se encontró un parámetro entonces iniciamos la búsqueda de un fin de parámetro independientemente
                i = 0
            End If

            Do While final_parametro < 0 And i < total_tokens
                If lista_tokens(i).tipo = 0 Then

                    If lista_tokens(i).subtipo = 1 Then
                        'se encontró el fin de un parámetro, así que almacenamos el valor de i y salimos del ciclo
                        final_parametro = i
                    End If

                End If
                i = i + 1
            Loop

            If final_parametro > 0 And inicio_parametro > -1 Then
                'se encontró un parámetro y su fin, así que se procede a extraer los tokens del parámetro y enviarlos a procesar
                'como un juego independiente

                'se redimensiona el arreglo tokens_parametro para que contenga los tokens del parámetro completo
                ReDim tokens_parametro(final_parametro - inicio_parametro - 2)

                For i = 0 To final_parametro - inicio_parametro - 2
                    tokens_parametro(i) = lista_tokens(inicio_parametro + i + 1)
                Next

                tok_resultado = ProcesarTokensParametricosSP(tokens_parametro, final_parametro - inicio_parametro - 1, id_referencia, parametros, pmt_origen)

                ' Unlike the decimal version, an error in the parameter returns before
                ' lista_tokens is changed.
                If error_en_expresion Then
                    Return ""
                End If

                'se indica que el parámetro aun no ha sido procesado
                lista_tokens(inicio_parametro).tipo = 6

                lista_tokens(inicio_parametro).subtipo = tok_resultado.subtipo
                lista_tokens(inicio_parametro).valor_decimal = tok_resultado.valor_decimal
                lista_tokens(inicio_parametro).valor_string = tok_resultado.valor_string

                'ya se evaluó el parámetro, así que ahora se eliminan todos los tokens de parámetro (nombre, MLD y separador del arreglo de tokens original
                For i = 1 To total_tokens - final_parametro - 1
                    lista_tokens(inicio_parametro + i) = lista_tokens(final_parametro + i)
                Next

                num_tokens_parametro = total_tokens - (final_parametro - inicio_parametro)

                resultado = ProcesarTokensParametricosString(lista_tokens, num_tokens_parametro, id_referencia, parametros, pmt_origen)
            Else
                If final_parametro < inicio_parametro Then
                    'Error: se encontró el final de un parámetro antes que el nombre del parámetro
                    error_en_expresion = True
                    resultado = ""
                ElseIf inicio_parametro = -1 And final_parametro > -1 Then
                    'Error: se encontro el final de un parámetro sin que se haya encontrado su inicio
                    error_en_expresion = True
                    resultado = ""
                Else
                    tok_resultado = ProcesarTokensParametricosSP(lista_tokens, total_tokens, id_referencia, parametros, pmt_origen)
                    resultado = tok_resultado.valor_string
                End If
            End If

            If error_en_expresion Then
                resultado = ""
            End If
        Catch ex As Exception
            modTools.AddLog("modExpressions.ProcesarTokensParametricos: " & ex.Message)
            error_en_expresion = True
            resultado = ""
        End Try
        Return resultado
    End Function

End Module
