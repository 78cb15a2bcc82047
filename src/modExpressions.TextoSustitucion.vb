' Rewrites the text-variable tokens of a parsed expression into scalar tokens that hold concrete
' values, fetched through a clsPMTv8 object for one reference id and a parameter string. Each
' character of the parameter string selects the current entry of %A, %B, %C and %D in turn. A
' token with an empty valor_string names a plain variable and is read directly. A token with text
' in valor_string carries comma-separated subscripts, which are flattened into one position using
' the variable's dimensions before its value is read. Any exception is logged and sets
' error_en_expresion.
Option Strict Off
Option Explicit On

Partial Module modExpressions


#Region "Analizador de expresión - Procesamiento de los tokens"

    ''' <summary>
    ''' Works in place on the first total_tokens entries; tokens of other types are left unchanged.
    ''' In the result, subtipo 0 means the value is in valor_decimal and subtipo 1 means it is in
    ''' valor_string. parametros needs at least one character wherever %A or $A appears; when it is
    ''' shorter than the index a %B–%D code needs, that code goes to the general lookup instead.
    ''' </summary>
    Public Sub ProcesarVariablesTextoSustitucion(ByRef lista_tokens() As Token, ByVal total_tokens As Integer, ByVal id_referencia As Long, ByVal parametros As String, ByRef pmt_origen As clsPMTv8)

        Try
            Dim i As Integer
            Dim codigo_variable As String
            Dim valores_variable() As String
            Dim dimensiones() As String
            Dim j As Integer
            Dim posicion_acu As Integer
            Dim posicion_actual As Integer
            Dim dim_posicion As Integer
            Dim posicion As Integer

            For i = 0 To total_tokens - 1

                If lista_tokens(i).tipo = ENUM_TOKENS.Variable_de_Texto Then

                    ' The type is switched before the value is resolved, so a token that is
                    ' reached in the loop always ends up scalar.
                    lista_tokens(i).tipo = ENUM_TOKENS.Variable_Escalar


                    ' An empty valor_string means the token has no subscripts, so the variable is
                    ' read as a single value.
                    If lista_tokens(i).valor_string = "" Then

                        If lista_tokens(i).subtipo = 0 Then

                            ' %A–%D resolve to the matching character of parametros and become
                            ' string tokens (subtipo 1), even on the numeric path; every other
                            ' numeric variable is read at position 1.
                            If lista_tokens(i).codigo = "%A" Then
                                lista_tokens(i).subtipo = 1
                                lista_tokens(i).valor_string = parametros.Chars(0)
                                lista_tokens(i).valor_decimal = 0
                            ElseIf lista_tokens(i).codigo = "%B" And parametros.Length > 1 Then
                                lista_tokens(i).subtipo = 1
                                lista_tokens(i).valor_string = parametros.Chars(1)
                                lista_tokens(i).valor_decimal = 0
                            ElseIf lista_tokens(i).codigo = "%C" And parametros.Length > 2 Then
                                lista_tokens(i).subtipo = 1
                                lista_tokens(i).valor_string = parametros.Chars(2)
                                lista_tokens(i).valor_decimal = 0
                            ElseIf lista_tokens(i).codigo = "%D" And parametros.Length > 3 Then
                                lista_tokens(i).subtipo = 1
                                lista_tokens(i).valor_string = parametros.Chars(3)
                                lista_tokens(i).valor_decimal = 0
                            Else
                                lista_tokens(i).subtipo = 0
                                lista_tokens(i).valor_decimal = pmt_origen.ValorParametroDecimal(id_referencia, lista_tokens(i).codigo, parametros, 1)
                                lista_tokens(i).valor_string = ""
                            End If

                            ' Clearing codigo marks the token as resolved, so it no longer names a
                            ' variable.
                            lista_tokens(i).codigo = ""

                        Else

                            lista_tokens(i).subtipo = 1

                            Dim nombre_variable As String

                            ' A $ variable is read at the position that the matching parameter
                            ' character has in its % list. For example, with parametros "XY", $B
                            ' looks up where 'Y' sits in %B and reads $B at that position.
                            If lista_tokens(i).codigo = "$A" Then
                                posicion_acu = pmt_origen.PosicionParametro(id_referencia, "%A", parametros.Chars(0))
                                nombre_variable = pmt_origen.ValorParametroString(id_referencia, "$A", parametros, posicion_acu)

                            ElseIf lista_tokens(i).codigo = "$B" And parametros.Length > 1 Then
                                posicion_acu = pmt_origen.PosicionParametro(id_referencia, "%B", parametros.Chars(1))
                                nombre_variable = pmt_origen.ValorParametroString(id_referencia, "$B", parametros, posicion_acu)

                            ElseIf lista_tokens(i).codigo = "$C" And parametros.Length > 2 Then
                                posicion_acu = pmt_origen.PosicionParametro(id_referencia, "%C", parametros.Chars(2))
                                nombre_variable = pmt_origen.ValorParametroString(id_referencia, "$C", parametros, posicion_acu)

                            ElseIf lista_tokens(i).codigo = "$D" And parametros.Length > 3 Then
                                posicion_acu = pmt_origen.PosicionParametro(id_referencia, "%D", parametros.Chars(3))
                                nombre_variable = pmt_origen.ValorParametroString(id_referencia, "$D", parametros, posicion_acu)

                            Else
                                ' Other string variables without subscripts are read at position
                                ' 1.
                                nombre_variable = pmt_origen.ValorParametroString(id_referencia, lista_tokens(i).codigo, parametros, 1)

                            End If

                            lista_tokens(i).valor_string = nombre_variable
                            lista_tokens(i).valor_decimal = 0
                            lista_tokens(i).codigo = ""

                        End If

                    Else
                        codigo_variable = lista_tokens(i).valor_string
                        valores_variable = codigo_variable.Split(",".ToCharArray)

                        ' A dimensions text such as "3x4" splits into {"3","4"}. Each dimension
                        ' consumes the subscript with the same index, so valores_variable needs at
                        ' least as many entries as there are dimensions.
                        dimensiones = pmt_origen.DimensionesVariable(id_referencia, lista_tokens(i).codigo).Split("x".ToCharArray)

                        dim_posicion = 0
                        For j = 0 To dimensiones.Length - 1

                            ' A subscript that is %A–%D becomes that parameter's position. Any
                            ' other subscript is evaluated as an expression and converted to
                            ' Integer.
                            If valores_variable(j) = "%A" Then
                                posicion = pmt_origen.PosicionParametro(id_referencia, "%A", parametros.Chars(0))
                            ElseIf valores_variable(j) = "%B" And parametros.Length > 1 Then
                                posicion = pmt_origen.PosicionParametro(id_referencia, "%B", parametros.Chars(1))
                            ElseIf valores_variable(j) = "%C" And parametros.Length > 2 Then
                                posicion = pmt_origen.PosicionParametro(id_referencia, "%C", parametros.Chars(2))
                            ElseIf valores_variable(j) = "%D" And parametros.Length > 3 Then
                                posicion = pmt_origen.PosicionParametro(id_referencia, "%D", parametros.Chars(3))
                            Else
                                posicion = CType(EvaluarExpresionParametricaDecimal(valores_variable(j), id_referencia, parametros, pmt_origen), Integer)
                            End If

                            ' The position is flattened row-major and is 1-based. With dimensions
                            ' 3x4 and subscripts 2,3, the first subscript adds (2-1)*4 = 4 and the
                            ' last adds 3, giving position 7. A subscript of zero or below adds
                            ' nothing.
                            If posicion > 0 Then
                                If j < dimensiones.Length - 1 Then
                                    posicion = posicion - 1

                                    For posicion_actual = j + 1 To dimensiones.Length - 1
                                        posicion = posicion * CType(dimensiones(posicion_actual), Integer)
                                    Next posicion_actual

                                    dim_posicion = dim_posicion + posicion
                                Else
                                    dim_posicion = dim_posicion + posicion
                                End If

                            End If

                        Next j

                        ' subtipo chooses whether the flattened position is read as a decimal or
                        ' as a string.
                        If lista_tokens(i).subtipo = 0 Then

                            lista_tokens(i).subtipo = 0
                            lista_tokens(i).valor_decimal = pmt_origen.ValorParametroDecimal(id_referencia, lista_tokens(i).codigo, parametros, dim_posicion)
                            lista_tokens(i).codigo = ""

                        Else
                            lista_tokens(i).subtipo = 1
                            lista_tokens(i).valor_string = pmt_origen.ValorParametroString(id_referencia, lista_tokens(i).codigo, parametros, dim_posicion)
                            lista_tokens(i).codigo = ""
                        End If

                    End If

                End If

            Next

        Catch exc As Exception
            ' The message is logged and the expression is flagged as erroneous. Tokens before
            ' the failing one are already rewritten; later ones keep their original type.
            AddLog("modExpressions.ProcesarVariablesTextoSustitucion: " & exc.Message)
            error_en_expresion = True
        End Try

    End Sub

#End Region

End Module
