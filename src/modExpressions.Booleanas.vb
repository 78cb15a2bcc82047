Partial Module modExpressions

    'PUBLIC USO GENERAL
    Public Function EvaluarExpresionBooleana(ByVal expresion As String, ByVal superficie As Decimal, ByVal medicion_tipo As Decimal) As Boolean
        ' Returns False both when the rule does not apply and when it is malformed;
        ' error_en_expresion tells the two apart.
        Dim lista_tokenBools() As TokenBool
        Dim resultado As Boolean
        Dim trabajos_codigo As String
        Dim pos_trabajo As String
        Dim pos_id_trabajo As Integer
        Dim total_tokens As Integer
        Dim pos As Integer

        Try
            error_en_expresion = False
            ' One slot is allocated so the array is never Nothing; an empty expression yields 0
            ' tokens and is then flagged by ProcesarTokensBooleanosSP.
            ReDim Preserve lista_tokenBools(0)

            'leo los tokens, ya sean operandos o números
            total_tokens = LeerTokensBooleanos(expresion, lista_tokenBools)
            If error_en_expresion Then
                Return False
            End If

            For pos = 0 To total_tokens - 1

                'evaluamos elementos boolean
                If lista_tokenBools(pos).tipo = 2 Then

                    trabajos_codigo = lista_tokenBools(pos).codigo
                    ' A code token is digits plus one trailing letter: 12a gives pos_id_trabajo 12
                    ' and pos_trabajo "a".
                    pos_id_trabajo = CInt(trabajos_codigo.Substring(0, trabajos_codigo.Length - 1))
                    pos_trabajo = CStr(trabajos_codigo.Chars(trabajos_codigo.Length - 1))

                    ' Tipo 3 marks a resolved True/False value; the processors only combine tokens
                    ' of this type.
                    lista_tokenBools(pos).tipo = 3

                    ' In developer mode, unless generating automatically, every code counts as
                    ' True so all special conditions can be exercised.
                    If version_desarrolladores And (Not generando_automatico) Then
                        'en modo de pruebas me interesa evaluar todas las posibles condiciones especiales
                        lista_tokenBools(pos).valor = True
                    Else
                        ' Identifiers above 30 look up a list of letters in trabajos and match if
                        ' the letter appears anywhere in it, with a missing entry counting as
                        ' False. Identifiers up to 30 match only when calidades holds exactly that
                        ' letter.
                        If pos_id_trabajo > 30 Then
                            'operaciones especiales, con una lista de códigos de trabajo
                            If trabajos(pos_id_trabajo) Is Nothing Then
                                lista_tokenBools(pos).valor = False
                            Else
                                lista_tokenBools(pos).valor = trabajos(pos_id_trabajo).Contains(pos_trabajo)
                            End If
                        Else
                            'operaciones normales: la calidad requerida debe ser la indicada
                            lista_tokenBools(pos).valor = (calidades(pos_id_trabajo) = pos_trabajo)
                        End If
                    End If

                ElseIf lista_tokenBools(pos).tipo = 4 Then

                    'evaluar expresión condicional
                    lista_tokenBools(pos).tipo = 3
                    ' Bracketed text is a numeric condition; its True/False result is stored like
                    ' any other value.
                    lista_tokenBools(pos).valor = EvaluarExpresionCondicional(lista_tokenBools(pos).codigo, superficie, medicion_tipo)
                    If error_en_expresion Then
                        Return False
                    End If

                End If

            Next

            'procesamos las expresiones booleanas teniendo en cuente las prioridades
            resultado = ProcesarTokensBooleanos(lista_tokenBools, total_tokens)
            If error_en_expresion Then
                Return False
            End If

            Return resultado

        Catch ex As Exception
            AddLog("modExpressions.EvaluarExpresionBooleana: " & ex.Message)
            error_en_expresion = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits a rule into tokens: tipo 0 brackets (subtipo 0 open, 1 close), tipo 1 operators
    ''' (subtipo 0 ¬, 1 &amp;, 2 |), tipo 2 quality codes, tipo 4 bracketed conditions. Returns the
    ''' count, and the array grows by one slot per token.
    ''' </summary>
    Public Function LeerTokensBooleanos(ByVal expresion As String, ByRef lista_tokenBools() As TokenBool) As Integer
        Dim intermedio As String
        Dim car As Char
        Dim estado As Integer
        Dim token As TokenBool
        Dim pos_tokenActual As Integer
        'reemplazamos los caracteres 2
        Try
            intermedio = expresion
            ' The two-character comparisons are shortened to one character before scanning, and
            ' the text collected between [ and ] keeps these short forms when it is passed on to
            ' EvaluarExpresionCondicional.
            intermedio = expresion.Replace("<=", "«").Replace(">=", "»").Replace("<>", "±")
            'Parseamos el texto y lo convertimos en tokens
            estado = 0
            pos_tokenActual = 0
            token = New TokenBool
            Do While intermedio.Length > 0
                car = intermedio.Chars(0)
                ' States: 0 expects any token, 1 is reading the digits of a code, 2 follows a
                ' complete code and only &, | or ) leave it, 3 follows ¬ and refuses &, | and ), 4
                ' copies everything up to ] into a condition, 9 marks an error and the rest of the
                ' text is discarded.
                Select Case estado
                    Case 0
                        Select Case CStr(car)
                            Case "("
                                token.tipo = 0 'operador
                                token.subtipo = 0 'apertura
                                'colocamos el elemento en la lista de tokens
                                ReDim Preserve lista_tokenBools(pos_tokenActual)
                                lista_tokenBools(pos_tokenActual) = token
                                pos_tokenActual += 1
                                token = New TokenBool
                            Case ")"
                                token.tipo = 0 'operador
                                token.subtipo = 1 'cierre
                                'colocamos el operador en la lista de tokens
                                ReDim Preserve lista_tokenBools(pos_tokenActual)
                                lista_tokenBools(pos_tokenActual) = token
                                pos_tokenActual += 1
                                token = New TokenBool
                            Case "¬"
                                token.tipo = 1 'operando
                                token.subtipo = 0 'no
                                'colocamos el operador en la lista de tokens
                                ReDim Preserve lista_tokenBools(pos_tokenActual)
                                lista_tokenBools(pos_tokenActual) = token
                                pos_tokenActual += 1
                                token = New TokenBool
                                ' After ¬ an operator or closing bracket is refused, so ¬& and ¬)
                                ' fail at scan time.
                                estado = 3
                            Case "&"
                                token.tipo = 1 'operando
                                token.subtipo = 1 'and
                                'colocamos el operador en la lista de tokens
                                ReDim Preserve lista_tokenBools(pos_tokenActual)
                                lista_tokenBools(pos_tokenActual) = token
                                pos_tokenActual += 1
                                token = New TokenBool
                            Case "|"
                                token.tipo = 1 'operando
                                token.subtipo = 2 'or
                                'colocamos el operador en la lista de tokens
                                ReDim Preserve lista_tokenBools(pos_tokenActual)
                                lista_tokenBools(pos_tokenActual) = token
                                pos_tokenActual += 1
                                token = New TokenBool
                            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                token.tipo = 2 'numeros en minúsculas se trata de codigos de trabajo requeridos
                                token.codigo = CStr(car)
                                estado = 1
                            Case "["
                                token.tipo = 4
                                token.codigo = ""
                                estado = 4
                            Case " "
                                '(ignoramos todos los espacios)
                            Case Else
                                estado = 9
                        End Select
                        intermedio = intermedio.Substring(1)
                    Case 1
                        'estamos construyendo números
                        If ((Asc(car) >= Asc("0")) And (Asc(car) <= Asc("9"))) Then
                            ' Digits accumulate without limit; the first lowercase letter a to z
                            ' closes the code, so a code is one or more digits followed by exactly
                            ' one letter. Uppercase or any other character here is an error.
                            token.codigo &= car
                        ElseIf ((Asc(car) >= Asc("a")) And (Asc(car) <= Asc("z"))) Then
                            'el número ha terminado porque la letra de la calidad va pegada a los dígitos
                            token.codigo &= car
                            'colocamos el elemento en la lista de tokens
                            ReDim Preserve lista_tokenBools(pos_tokenActual)
                            lista_tokenBools(pos_tokenActual) = token
                            pos_tokenActual += 1
                            token = New TokenBool
                            estado = 2
                        Else
                            estado = 9
                        End If
                        intermedio = intermedio.Substring(1)
                    Case 2
                        'el tipo de dato ha sido establecido y  solo admitiremos operadores
                        If CStr(car) = "&" Then
                            token.tipo = 1
                            token.subtipo = 1
                            'colocamos el operador en la lista de tokens
                            ReDim Preserve lista_tokenBools(pos_tokenActual)
                            lista_tokenBools(pos_tokenActual) = token
                            pos_tokenActual += 1
                            token = New TokenBool
                            estado = 0
                        ElseIf CStr(car) = "|" Then
                            token.tipo = 1
                            token.subtipo = 2
                            'colocamos el operador en la lista de tokens
                            ReDim Preserve lista_tokenBools(pos_tokenActual)
                            lista_tokenBools(pos_tokenActual) = token
                            pos_tokenActual += 1
                            token = New TokenBool
                            estado = 0
                        ElseIf CStr(car) = ")" Then
                            token.tipo = 0
                            token.subtipo = 1
                            'colocamos el operador en la lista de tokens
                            ReDim Preserve lista_tokenBools(pos_tokenActual)
                            lista_tokenBools(pos_tokenActual) = token
                            pos_tokenActual += 1
                            token = New TokenBool
                            estado = 0
                        ElseIf CStr(car) = " " Then
                            '(ignoramos todos los espacios)
                        Else
                            estado = 9
                        End If
                        intermedio = intermedio.Substring(1)
                    Case 3
                        Select Case CStr(car)
                            Case "("
                                token.tipo = 0 'operador
                                token.subtipo = 0 'apertura
                                'colocamos el elemento en la lista de tokens
                                ReDim Preserve lista_tokenBools(pos_tokenActual)
                                lista_tokenBools(pos_tokenActual) = token
                                pos_tokenActual += 1
                                token = New TokenBool
                                ' ( after ¬ stays in state 3, so ¬(& is refused as well.
                                estado = 3
                            Case "¬"
                                token.tipo = 1 'operando
                                token.subtipo = 0 'no
                                'colocamos el operador en la lista de tokens
                                ReDim Preserve lista_tokenBools(pos_tokenActual)
                                lista_tokenBools(pos_tokenActual) = token
                                pos_tokenActual += 1
                                token = New TokenBool
                                estado = 3
                            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                token.tipo = 2 'numeros en minúsculas se trata de codigos de trabajo requeridos
                                token.codigo = CStr(car)
                                estado = 1
                            Case "["
                                token.tipo = 4
                                token.codigo = ""
                                estado = 4
                            Case " "
                                '(ignoramos todos los espacios)
                            Case Else
                                estado = 9
                        End Select
                        intermedio = intermedio.Substring(1)
                    Case 4
                        ' Brackets do not nest: the first ] ends the condition, and every other
                        ' character, spaces included, goes into its text.
                        If CStr(car) = "]" Then
                            'colocamos el elemento en la lista de tokens
                            ReDim Preserve lista_tokenBools(pos_tokenActual)
                            lista_tokenBools(pos_tokenActual) = token
                            pos_tokenActual += 1
                            token = New TokenBool
                            estado = 2
                        Else
                            token.codigo &= car
                        End If
                        intermedio = intermedio.Substring(1)
                    Case Else
                        intermedio = intermedio.Substring(1)
                End Select
            Loop

            ' A code still missing its letter, or a rejected character, flags the error; this path
            ' then reaches End Function and returns 0, the Integer default.
            If (estado = 1) Or (estado = 9) Then
                error_en_expresion = True
            Else
                Return pos_tokenActual
            End If

        Catch ex As Exception
            AddLog("modExpressions.LeerTokensBooleanos: " & ex.Message)
            error_en_expresion = True
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Removes the innermost bracket pair, replaces it by its value, and repeats by recursion until
    ''' no brackets remain.
    ''' </summary>
    Public Function ProcesarTokensBooleanos(ByRef lista_tokenBools() As TokenBool, ByVal total_tokens As Integer) As Boolean
        Dim resultado As Boolean
        Dim nueva_lista_tokenBools() As TokenBool
        Dim total_tokens_segmento As Integer
        Dim pos_apertura As Integer
        Dim pos_cierre As Integer
        Dim j As Integer

        Try
            'buscamos el último operador de apertura (si lo hay)
            j = 0
            pos_apertura = -1
            Do While j < total_tokens
                If lista_tokenBools(j).tipo = 0 Then
                    If lista_tokenBools(j).subtipo = 0 Then
                        pos_apertura = j
                    End If
                End If
                j += 1
            Loop

            'buscamos el primer operador de cierre a partir de la apertura (si lo hay)
            If pos_apertura > -1 Then
                j = pos_apertura + 1
            Else
                j = 0
            End If
            pos_cierre = -1
            Do While (pos_cierre < 0) And (j < total_tokens)
                If lista_tokenBools(j).tipo = 0 Then
                    If lista_tokenBools(j).subtipo = 1 Then
                        pos_cierre = j
                    End If
                End If
                j += 1
            Loop

            If (pos_cierre > 0) And (pos_apertura > -1) Then
                'ya se han identificado operadores de cierre y apertura
                'procesamos la expresion entre paréntesis y los reemplazamos por un miembro de la lista

                'llenamos una nueva lista_expresiones con las expresiones atrapadas dentro de los paréntesis
                ReDim nueva_lista_tokenBools(pos_cierre - pos_apertura - 2)
                For j = 0 To pos_cierre - pos_apertura - 2
                    nueva_lista_tokenBools(j) = lista_tokenBools(pos_apertura + j + 1)
                Next

                'agrupamos los paréntesis en uno solo
                lista_tokenBools(pos_apertura).tipo = 3
                lista_tokenBools(pos_apertura).valor = ProcesarTokensBooleanosSP(nueva_lista_tokenBools, pos_cierre - pos_apertura - 1)

                'movemos los siguientes miembros de la izq hacia la nueva posición
                For j = 1 To total_tokens - pos_cierre - 1
                    lista_tokenBools(pos_apertura + j) = lista_tokenBools(pos_cierre + j)
                Next

                'ajustamos el tamaño de la lista_expresiones a su nueva longitud
                total_tokens_segmento = total_tokens - (pos_cierre - pos_apertura)

                'procesamos la siguiente expresión
                resultado = ProcesarTokensBooleanos(lista_tokenBools, total_tokens_segmento)
            ElseIf pos_cierre < pos_apertura Then
                ' A ( with no ) after it leaves pos_cierre at -1, below pos_apertura.
                error_en_expresion = True
            ElseIf (pos_apertura = -1) And (pos_cierre > -1) Then
                ' A ) with no ( before it, including a surplus ) left once the inner pairs have
                ' been removed.
                error_en_expresion = True
            Else
                'se puede llamar directamente al procesador de operaciones de suma y resta
                resultado = ProcesarTokensBooleanosSP(lista_tokenBools, total_tokens)
            End If

            'ha ocurrido algún error
            If error_en_expresion Then resultado = False

        Catch ex As Exception
            AddLog("modExpressions.ProcesarTokensBooleanos: " & ex.Message)
            error_en_expresion = True
            resultado = False
        End Try

        Return resultado
    End Function

    ''' <summary>
    ''' Reduces a bracket-free list in place to one value in slot 0; total_tokens is ByRef and is
    ''' left at the reduced count.
    ''' </summary>
    Public Function ProcesarTokensBooleanosSP(ByRef lista_tokenBools() As TokenBool, ByRef total_tokens As Integer) As Boolean
        Dim i As Integer
        Dim j As Integer

        Try
            'verificamos si hay terminos (puede haberse usado un par de paréntesis terminal
            If total_tokens = 0 Then
                error_en_expresion = True
                Return False
            End If
            j = 0
            'para simplificar, trataremos a la negación como un término aritmético de prioridad alta
            If (lista_tokenBools(0).tipo = 1) And (lista_tokenBools(0).subtipo = 0) Then
                If total_tokens < 2 Then
                    error_en_expresion = True
                    Return False
                End If
                ' Only a resolved value may follow a leading ¬. A bracket group qualifies because
                ' it was reduced to a value first, so ¬(a | b) works but ¬¬a is rejected.
                If Not (lista_tokenBools(1).tipo = 3) Then
                    error_en_expresion = True
                    Return False
                End If

                lista_tokenBools(1).valor = Not lista_tokenBools(1).valor
                For i = 1 To total_tokens - 1
                    lista_tokenBools(i - 1) = lista_tokenBools(i)
                Next
                total_tokens -= 1
            End If

            ' AND and OR share one priority and are folded strictly left to right, so true | false
            ' & false gives (true | false) & false = False. A rule that needs AND first must use
            ' brackets.
            Do While j < total_tokens
                If lista_tokenBools(j).tipo = 1 Then
                    'es un operando
                    If lista_tokenBools(j).subtipo = 1 Then
                        'es "and"
                        If j = total_tokens - 1 Then
                            error_en_expresion = True
                            Return False
                        ElseIf (Not (lista_tokenBools(j - 1).tipo = 3)) Or ((Not (lista_tokenBools(j + 1).tipo = 3)) And (Not (lista_tokenBools(j + 1).tipo = 1))) Then
                            error_en_expresion = True
                            Return False
                        ElseIf lista_tokenBools(j + 1).tipo = 1 Then
                            'el siguiente elemento es "no" (esto es lo único que puede ser)
                            If Not (lista_tokenBools(j + 1).subtipo = 0) Then
                                error_en_expresion = True
                                Return False
                            End If
                            If j = total_tokens - 2 Then
                                error_en_expresion = True
                                Return False
                            ElseIf Not (lista_tokenBools(j + 2).tipo = 3) Then
                                error_en_expresion = True
                                Return False
                            Else
                                ' The ¬ slot takes the negated value and the list closes up by
                                ' one, so j + 1 now holds the right operand.
                                lista_tokenBools(j + 1).tipo = 3
                                lista_tokenBools(j + 1).valor = Not lista_tokenBools(j + 2).valor
                                For i = j + 3 To total_tokens - 1
                                    lista_tokenBools(i - 1) = lista_tokenBools(i)
                                Next
                                total_tokens -= 1
                            End If
                        End If

                        ' The result replaces the left operand and the list closes up by two; j is
                        ' not advanced because the next operator now sits at j.
                        lista_tokenBools(j - 1).valor = lista_tokenBools(j - 1).valor And lista_tokenBools(j + 1).valor
                        For i = j + 2 To total_tokens - 1
                            lista_tokenBools(i - 2) = lista_tokenBools(i)
                        Next
                        total_tokens -= 2

                    ElseIf lista_tokenBools(j).subtipo = 2 Then
                        'es "or"
                        If (j = 0) Or (j = total_tokens - 1) Then
                            error_en_expresion = True
                            Return False
                        ElseIf (Not (lista_tokenBools(j - 1).tipo = 3)) Or ((Not (lista_tokenBools(j + 1).tipo = 3)) And (Not (lista_tokenBools(j + 1).tipo = 1))) Then
                            error_en_expresion = True
                            Return False
                        ElseIf lista_tokenBools(j + 1).tipo = 1 Then
                            'el siguiente elemento es "no" (esto es lo único que puede ser)
                            If Not (lista_tokenBools(j + 1).subtipo = 0) Then
                                error_en_expresion = True
                                Return False
                            End If
                            If j = total_tokens - 2 Then
                                error_en_expresion = True
                                Return False
                            ElseIf Not (lista_tokenBools(j + 2).tipo = 3) Then
                                error_en_expresion = True
                                Return False
                            Else
                                lista_tokenBools(j + 1).tipo = 3
                                lista_tokenBools(j + 1).valor = Not lista_tokenBools(j + 2).valor
                                For i = j + 3 To total_tokens - 1
                                    lista_tokenBools(i - 1) = lista_tokenBools(i)
                                Next
                                total_tokens -= 1
                            End If
                        End If

                        lista_tokenBools(j - 1).valor = lista_tokenBools(j - 1).valor Or lista_tokenBools(j + 1).valor
                        For i = j + 2 To total_tokens - 1
                            lista_tokenBools(i - 2) = lista_tokenBools(i)
                        Next
                        total_tokens -= 2
                    Else
                        'hay un operador desconocido
                        error_en_expresion = True
                        Return False
                    End If
                Else
                    j += 1
                End If

            Loop

            'al final del procesamiento, el primer elemento contendrá el valor buscado
            Return lista_tokenBools(0).valor

        Catch ex As Exception
            AddLog("modExpressions.ProcesarTokensBooleanosSP: " & ex.Message)
            error_en_expresion = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Evaluates the text of one [ ] group against the surface and measurement type supplied.
    ''' </summary>
    Public Function EvaluarExpresionCondicional(ByVal expresion As String, ByVal superficie As Decimal, ByVal medicion_tipo As Decimal) As Boolean
        Dim lista_tokenDecs() As TokenDecimal
        Dim resultado As Decimal
        Dim total_tokens As Integer
        Dim pos As Integer
        Dim respuesta_codigo As String

        Try
            ' The error flag is shared module state and is cleared on entry.
            error_en_expresion = False

            ' Numeric conditions cannot group; any bracket flags the error.
            If expresion.Contains("(") Or expresion.Contains(")") Then
                EvaluarExpresionCondicional = False
                error_en_expresion = True
                Exit Function
            End If

            ' One slot keeps the array from being Nothing. Decimal commas are turned into points
            ' before scanning, so 1,5 is read as 1.5.
            ReDim Preserve lista_tokenDecs(0)

            'leo los tokens, ya sean operandos o números
            total_tokens = LeerTokensFormula(expresion.Replace(",", "."), lista_tokenDecs)
            If error_en_expresion Then
                EvaluarExpresionCondicional = False
                Exit Function
            End If

            For pos = 0 To total_tokens - 1

                'evaluamos elementos decimales
                If lista_tokenDecs(pos).tipo = 2 Then

                    lista_tokenDecs(pos).tipo = 3
                    ' S and T are checked first, so they take the arguments and never read
                    ' respuestas.
                    If lista_tokenDecs(pos).codigo = "S" Then
                        lista_tokenDecs(pos).valor = superficie
                    ElseIf lista_tokenDecs(pos).codigo = "T" Then
                        lista_tokenDecs(pos).valor = medicion_tipo
                    Else
                        ' In developer mode, unless generating automatically, every answer and
                        ' surface reads as 1, while S and T keep their real values.
                        If (version_desarrolladores And (Not generando_automatico)) Then
                            lista_tokenDecs(pos).valor = Decimal.One
                        Else
                            ' Z plus a letter indexes superficies from 1: ZA reads superficies(1),
                            ' ZC reads superficies(3).
                            If (lista_tokenDecs(pos).codigo.StartsWith("Z")) Then 'superficies
                                'buscamos el numero de trabajos real para esta superficie, los que usaremos como divisores
                                respuesta_codigo = superficies(Asc(lista_tokenDecs(pos).codigo.Substring(1, 1)) - Asc("A") + 1)
                                'temporal, mientras arreglamos lo de las tomográficas
                                If respuesta_codigo = "" Then respuesta_codigo = "0"
                                lista_tokenDecs(pos).valor = TDec(respuesta_codigo)
                            Else
                                ' Any other code indexes respuestas by its first letter, counting
                                ' from 1: B reads respuestas(2).
                                respuesta_codigo = respuestas(Asc(lista_tokenDecs(pos).codigo) - Asc("A") + 1)
                                'temporal, mientras arreglamos lo de las tomográficas
                                If respuesta_codigo = "" Then respuesta_codigo = "0"
                                lista_tokenDecs(pos).valor = TDec(respuesta_codigo)
                            End If
                        End If
                    End If
                End If
            Next

            'a estas alturas sólo nos quedan operadores y valores, solo aceptamos una operación + o -
            resultado = ProcesarTokensAlgebraicosSP(lista_tokenDecs, total_tokens)
            If error_en_expresion Then
                EvaluarExpresionCondicional = False
                Exit Function
            End If

            ' The condition holds only when the computed value is exactly 1; any other value, 2 or
            ' 0.5 included, gives False.
            EvaluarExpresionCondicional = (resultado = Decimal.One)

        Catch ex As Exception
            AddLog("modExpressions.EvaluarExpresionCondicional: " & ex.Message)
            error_en_expresion = True
            EvaluarExpresionCondicional = False
        End Try
    End Function

End Module
