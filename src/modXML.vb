''' <summary>
''' Reads and rewrites XML fragments held in plain strings by searching for the literal text
''' "&lt;name&gt;" and "&lt;/name&gt;", with no XML parser. GetValueXML and GetTagXML return the
''' first matching element's content or whole text, and DelTagXML removes that element. SetValueXML
''' walks a slash route, recursing into inner text and wrapping values with XMLTag. Matching is
''' purely textual: the first closing tag found ends the element.
''' </summary>
Module modXML

    Public Function GetValueXML(ByVal texto As String, _
                           ByVal nombre As String) As String
        Try
            Dim ip As Integer = texto.IndexOf("<" & nombre & ">")
            If ip > -1 Then
                Dim t1 As String
                Dim devolver As String
                ' Adding nombre.Length + 2 skips the '<', the name and the '>'. For texto
                ' "<a><b>5</b></a>" and nombre "b", ip is 3, t1 is "5</b></a>", p is 1, and the
                ' result is "5". An empty element returns "", the same as a missing one.
                t1 = texto.Substring(ip + nombre.Length + 2)
                Dim p As Integer = t1.IndexOf("</" & nombre & ">")
                If p > -1 Then
                    devolver = t1.Substring(0, p)
                Else
                    devolver = ""
                End If
                Return devolver
            Else
                Return ""
            End If
        Catch ex As Exception
            AddLog("modTools.GetValueXML: " & ex.Message)
            Return ""
        End Try
    End Function

    Public Function GetTagXML(ByVal texto As String, _
                           ByVal nombre As String) As String
        Try
            Dim ip As Integer = texto.IndexOf("<" & nombre & ">")
            If ip > -1 Then
                Dim t1 As String
                Dim devolver As String
                t1 = texto.Substring(ip)
                Dim p As Integer = t1.IndexOf("</" & nombre & ">")
                If p > -1 Then
                    ' Adding nombre.Length + 3 covers "</nombre>". In the "<b>5</b>" example p is
                    ' 4, so 8 characters are kept.
                    devolver = t1.Substring(0, p + nombre.Length + 3)
                Else
                    devolver = ""
                End If
                Return devolver
            Else
                Return ""
            End If
        Catch ex As Exception
            AddLog("modTools.GetTagXML: " & ex.Message)
            Return ""
        End Try
    End Function

    Public Sub DelTagXML(ByRef texto As String, _
                         ByVal nombre As String)
        ' If the tag is missing, the search string is empty and Replace leaves texto unchanged.
        ' Otherwise every identical copy of that element is removed.
        texto = Replace(texto, GetTagXML(texto, nombre), "")
    End Sub

    Public Function XMLTag(ByVal nombre As String, ByVal valor As String) As String
        XMLTag = "<" & nombre & ">" & valor & "</" & nombre & ">"
    End Function

    Public Sub SetValueXML(ByRef texto As String, _
                           ByVal ruta As String, _
                           ByVal valor As String)
        Dim nodo As String
        Dim s As String
        Dim nueva_ruta As String
        Dim valor_del_nodo As String
        Dim ip, fp As Integer
        Dim v1, v2 As String
        Dim v3 As String
        nodo = GetFirstNode(ruta)
        ' Text before the opening tag and after the first closing tag is kept, so sibling elements
        ' survive and only this element is rebuilt.
        If texto.Contains("<" & nodo & ">") Then 'el nodo está en el texto
            ip = texto.IndexOf("<" & nodo & ">")
            If ip > 0 Then
                v1 = texto.Substring(0, ip)
            Else
                v1 = ""
            End If
            fp = texto.IndexOf("</" & nodo & ">")
            v3 = texto.Substring(fp + nodo.Length + 3)
            nueva_ruta = GetRightRoute(ruta)
            If nueva_ruta = "/" Then 'solo hay un nodo. ej: ruta = "/escala"
                v2 = XMLTag(nodo, valor)
            Else 'hay más nodos. ej: ruta = "/escala/color/R"
                valor_del_nodo = GetValueXML(texto, nodo)
                SetValueXML(valor_del_nodo, nueva_ruta, valor)
                v2 = XMLTag(nodo, valor_del_nodo)
            End If
            texto = v1 & v2 & v3
        Else 'el nodo no está en el texto
            s = ruta
            v2 = valor
            ' The value is wrapped from the end of the route outward, so the route's first node
            ' becomes the outermost tag. The new element is appended after all existing text.
            Do While s <> "/"
                nodo = GetLastNode(s)
                v2 = XMLTag(nodo, v2)
                s = GetLeftRoute(s)
            Loop
            texto = texto & v2
        End If

    End Sub


End Module
