' Searches the Conceptos table for the text typed in tbBusqueda and lists the hits in tvBusqueda,
' grouped under nodes for their chapter or for their route, ten concepts at a time.
' BuscarTextoBase builds a parameterised LIKE query, filters the rows again in memory by the case
' and whole-word settings, and hands the first ten hits to AñadirConcepto. AñadirConcepto and
' AñadirRutasConceptoDescompuesto avoid duplicate group nodes through two shared marker strings:
' capitulos holds "<id>" entries and rutas_nodos holds "<route>" entries. Both must be cleared
' together with tvBusqueda before a new batch is added. Selecting a result calls GoTo_Nodo, which
' turns the node's Tag into a route like "/3/7/", and AccesoRutaNodo walks that route down
' tvPrecios, loading children on demand.
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class frmViewBase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the route of a concept by climbing Descomposiciones one parent at a time, prepending
    ''' each id. For example, if 7 has parent 3 and 3 has parent 0, the route is "/7/" and then
    ''' "/3/7/", and the loop stops at 0. ExecuteScalar reads only the first row, so a concept with
    ''' several parents gets only one of its routes. On any error the method logs it and returns "".
    ''' </summary>
    Public Function GetRutaNodo(ByVal id_concepto As Long) As String
        Try
            Dim ruta As String = "/"
            Dim ancestro As Long = id_concepto
            Do Until ancestro = 0
                ruta = "/" & ancestro & ruta
                Dim sql As String = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & ancestro
                Dim sqlcmd As New OleDbCommand(sql, db_pmt.cnn)
                ancestro = sqlcmd.ExecuteScalar
            Loop

            Return ruta
        Catch ex As Exception
            AddLog("frmViewBase.GetRutaNodo: " & ex.Message)
            Return ""
        End Try
    End Function

    'Accede al nodo a través de su ruta. Necesita un current node previo.
    Private Sub AccesoRutaNodo(ByVal ruta_completa As String)
        tvPrecios.Focus()

        Dim id_concepto As Long = GetFirstNode(ruta_completa)
        ' The first id in the route must be a top-level concept, because it is looked up with
        ' padre=0 among the root nodes of tvPrecios.
        Dim sql As String = "SELECT posicion FROM Descomposiciones WHERE [padre]=0 AND [hijo]=" & id_concepto
        Dim sqlcmd As New OleDbCommand(sql, db_pmt.cnn)
        Dim posicion As Integer = CInt(sqlcmd.ExecuteScalar) - 1
        Dim temp_node As TreeNode = tvPrecios.Nodes(posicion)

        Dim current_node As Long = id_concepto
        Dim pending_route As String = GetRightRoute(ruta_completa)

        ' The loop ends only when the pending route has shrunk to "/", so the route must have the
        ' "/a/b/c/" form that GetRutaNodo produces.
        Do Until pending_route = "/"
            ' Children are loaded on demand. Without this, indexing temp_node.Nodes on the next
            ' line would fail for a node that was never expanded.
            If temp_node.Nodes.Count = 0 Then
                InsertarHijos(temp_node)
            End If

            id_concepto = GetFirstNode(pending_route)
            sql = "SELECT posicion FROM Descomposiciones WHERE [padre]=" & current_node & " AND [hijo]=" & id_concepto
            sqlcmd = New OleDbCommand(sql, db_pmt.cnn)
            posicion = CInt(sqlcmd.ExecuteScalar) - 1
            temp_node = temp_node.Nodes(posicion)

            current_node = id_concepto
            pending_route = GetRightRoute(pending_route)
        Loop

        tvPrecios.SelectedNode = temp_node

        ' id_concepto now holds the last id of the route, which is the concept the selected node
        ' stands for.
        Dim concepto As clsConcepto = db_pmt.Concepto(id_concepto)

        btInsertar1.Enabled = isOpen("frmGrid1")
        btInsertar2.Enabled = isOpen("frmGrid2")

        btAdjuntarOpening = False

        If Not temp_node.IsExpanded Then
            ' The children are loaded when the node is collapsed and empty, but the node is only
            ' expanded when the concept is a chapter.
            If temp_node.GetNodeCount(True) = 0 Then
                frmMain.Cursor = Cursors.WaitCursor
                InsertarHijos(temp_node)
                frmMain.Cursor = Cursors.Default

                If concepto.esCapitulo Then
                    temp_node.Expand()
                End If
            End If
        End If

        ' The reached node is painted red, the concept's attachments are shown, and its code and
        ' long text go to the main status bar.
        temp_node.ForeColor = Color.Red
        id_textolargo = id_concepto
        Dim codigo As String = concepto.GetDataCodigo
        MostrarArchivosAdjuntos(id_concepto)

        frmMain.ActualizarBarraEstado(codigo, concepto.GetDataTextoLargo)

        tvPrecios.Focus()

    End Sub

    Private Sub tbBusqueda_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBusqueda.GotFocus
        Me.Focus()
    End Sub

    Private Sub tbBusqueda_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBusqueda.KeyUp
        ' Enter on a non-empty box runs the search through btBuscar, so the button's handler stays
        ' the single entry point.
        If e.KeyCode = Keys.Enter And tbBusqueda.Text <> "" Then
            btBuscar.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Runs one search. It refreshes the PMT data set, resets the shared marker strings and the
    ''' paging controls, and reads the user's search options again each time, so a changed option
    ''' applies from the next search.
    ''' </summary>
    Public Sub BuscarTextoBase()
        db_pmt.UpdateDataSet("PMT")
        capitulos = ""
        rutas_nodos = ""

        btSiguiente.Visible = False
        tslPagina.Visible = False
        btAnterior.Visible = False

        ' Each option is stored as "SI" or "NO". Only the last two default to off.
        mostrar_capitulos = GetSetting("NORNEDOR", "CfgUser", "confABC", "SI") = "SI"
        mostrar_partidas = GetSetting("NORNEDOR", "CfgUser", "confABP", "SI") = "SI"
        mostrar_descompuestos = GetSetting("NORNEDOR", "CfgUser", "confABD", "SI") = "SI"
        ocultar_rutas_repetidas = GetSetting("NORNEDOR", "CfgUser", "confORR", "SI") = "SI"
        coincidir_mayusculas_minusculas = GetSetting("NORNEDOR", "CfgUser", "confCMM", "NO") = "SI"
        solo_palabras_completas = GetSetting("NORNEDOR", "CfgUser", "confSPC", "NO") = "SI"

        tvBusqueda.Nodes.Clear()
        tvBusqueda.Enabled = False
        total_conceptos = 0

        Dim texto_completo As String = tbBusqueda.Text
        ' The user wildcards * and ? become the SQL LIKE wildcards % and _. For example, "tub*"
        ' turns into "tub%".
        Dim texto_codigo As String = texto_completo.Replace("*", "%").Replace("?", "_").Trim

        ' A blank term returns with no results, so btBuscar_Click hides the results tree.
        If texto_codigo = "" Then
            Exit Sub
        End If

        tslEspacio.ForeColor = Color.Black
        tslEspacio.Text = "Buscando..."

        Dim listado_conceptos As String
        Dim sql As String
        Dim parametros As New List(Of String)

        ' A term with a space that does not start with a quote is searched word by word. A term
        ' starting with a quote goes to the phrase branch.
        If texto_codigo.Contains(" ") And Not texto_codigo.StartsWith("""") Then
            'Búsqueda por palabras. No se antepone el comodín al principio de la frase.
            Dim word_list As String() = texto_codigo.Split()
            Dim word_count As Integer = 0
            Dim filter As String = ""

            For i As Integer = 0 To word_list.Length - 1
                Dim word As String = word_list(i)
                ' palabras_comunes is matched as "<word>", so a listed word is skipped and adds no
                ' filter. The match is exact and case-sensitive.
                If Not palabras_comunes.Contains("<" & word & ">") Then
                    word_count += 1
                    If word_count = 1 Then
                        ' Every kept word adds a group of three placeholders, joined by AND. For
                        ' example, two kept words give six ? marks.
                        filter = "([codigo] LIKE ? OR [textocorto] LIKE ? OR [textolargo] LIKE ?)"
                    Else
                        filter &= " AND ([codigo] LIKE ? OR [textocorto] LIKE ? OR [textolargo] LIKE ?)"
                    End If
                    ' OleDb parameters are positional, so the three values per word must be added
                    ' in the same order as the three placeholders in the group.
                    parametros.Add("%" & word & "%")
                    parametros.Add("%" & word & "%")
                    parametros.Add("%" & word & "%")
                End If
            Next

            ' When every word is a common word there is no filter. The method returns with an
            ' empty, disabled results tree.
            If word_count = 0 Then
                tslEspacio.Text = ""
                Exit Sub
            End If

            listado_conceptos = "SELECT idx FROM Conceptos WHERE " & filter
        Else
            ' Only a term both opened and closed by quotes loses its quotes, and then it is
            ' searched as one phrase, spaces included.
            If texto_codigo.StartsWith("""") And texto_codigo.EndsWith("""") Then
                texto_codigo = texto_codigo.Replace("""", "")
            End If

            ' With wildcards the code is matched by LIKE. Without them the code must be equal to
            ' the term, while both texts are still matched as substrings through the %term%
            ' parameters.
            If texto_codigo.Contains("%") Or texto_codigo.Contains("_") Then
                listado_conceptos = "SELECT idx FROM Conceptos WHERE [codigo] LIKE ? OR [textocorto] LIKE ? OR [textolargo] LIKE ?"
            Else
                listado_conceptos = "SELECT idx FROM Conceptos WHERE [codigo]=? OR [textocorto] LIKE ? OR [textolargo] LIKE ?"
            End If
            parametros.Add(texto_codigo)
            parametros.Add("%" & texto_codigo & "%")
            parametros.Add("%" & texto_codigo & "%")
        End If

        frmMain.ActivarBarraProgreso()
        frmMain.Cursor = Cursors.WaitCursor

        sql = listado_conceptos
        Dim SQLDAP As New OleDb.OleDbDataAdapter(sql, db_pmt.cnn)
        For Each valor As String In parametros
            SQLDAP.SelectCommand.Parameters.AddWithValue("?", valor)
        Next
        Dim DS As New DataSet

        SQLDAP.Fill(DS, "ResultadosBusqueda")

        Dim resultados As New DataView(DS.Tables("ResultadosBusqueda"))
        Dim id_concepto As Long
        Dim concepto As clsConcepto
        Dim codigo As String
        Dim condicion_satisfecha As Boolean

        Dim textocorto As String
        Dim textolargo As String

        tvConceptos.Nodes.Clear()

        ' The database hits are filtered again here. Only rows that pass become tvConceptos nodes,
        ' keyed by id and labelled with the code.
        For i As Integer = 0 To resultados.Count - 1
            id_concepto = resultados(i).Item("idx")
            concepto = db_pmt.Concepto(id_concepto)
            codigo = concepto.GetDataCodigo
            textocorto = DeltaCase(concepto.GetDataTextoCorto)
            textolargo = DeltaCase(concepto.GetDataTextoLargo)

            condicion_satisfecha = True

            ' In case-sensitive mode the case is checked in memory, since the LIKE filter above
            ' does not enforce it.
            If coincidir_mayusculas_minusculas Then
                ' The code is compared with the upper-cased term, and the texts are compared with
                ' the term exactly as typed. A term with wildcards or several words keeps the
                ' database hit.
                condicion_satisfecha = texto_codigo.Contains("%") Or texto_codigo.Contains("_") Or texto_codigo.Contains(" ") Or codigo.Contains(texto_codigo.ToUpper) Or textocorto.Contains(texto_codigo) Or textolargo.Contains(texto_codigo)

                ' Whole-word mode without %: the code must equal the upper-cased term, or one of
                ' the texts must contain the term as a whole word.
                If condicion_satisfecha And solo_palabras_completas And Not texto_codigo.Contains("%") Then
                    condicion_satisfecha = codigo = texto_codigo.ToUpper

                    If Not condicion_satisfecha Then
                        condicion_satisfecha = ContienePalabraCompleta(textocorto, texto_codigo)
                    End If

                    If Not condicion_satisfecha Then
                        condicion_satisfecha = ContienePalabraCompleta(textolargo, texto_codigo)
                    End If
                End If
            Else
                ' Case-insensitive whole-word mode compares lower-cased copies. Without the
                ' whole-word option every database hit is kept.
                If solo_palabras_completas And Not texto_codigo.Contains("%") Then
                    condicion_satisfecha = codigo = texto_codigo.ToUpper

                    If Not condicion_satisfecha Then
                        condicion_satisfecha = ContienePalabraCompleta(textocorto.ToLower, texto_codigo.ToLower)
                    End If

                    If Not condicion_satisfecha Then
                        condicion_satisfecha = ContienePalabraCompleta(textolargo.ToLower, texto_codigo.ToLower)
                    End If
                End If
            End If

            If condicion_satisfecha Then
                tvConceptos.Nodes.Add(id_concepto.ToString, codigo)
                total_conceptos += 1
            End If

            ' Lets the form repaint and handle input while a long result list is being processed.
            My.Application.DoEvents()
        Next

        ' Sorting by code text fixes which concepts fall on each page of ten.
        tvConceptos.Sort()

        If total_conceptos = 0 Then
            tslEspacio.ForeColor = Color.DarkRed
            tslEspacio.Text = "No hay resultados"
        ElseIf total_conceptos = 1 Then
            tslEspacio.ForeColor = Color.DarkGreen
            tslEspacio.Text = "1 aparición"
        Else
            tslEspacio.ForeColor = Color.DarkGreen
            tslEspacio.Text = total_conceptos & " apariciones"
        End If

        ' Pages hold ten concepts, so the paging controls appear only when Over gives more than
        ' one page. They open on page 1 with the Previous button disabled.
        numero_paginas = Over(New Decimal(tvConceptos.Nodes.Count) / New Decimal(10))
        pagina_actual = 1

        If numero_paginas > 1 Then
            btAnterior.Visible = True
            btAnterior.Enabled = False

            tslPagina.Visible = True
            tslPagina.Text = "Página 1 de " & numero_paginas

            btSiguiente.Visible = True
            btSiguiente.Enabled = True
        Else
            btAnterior.Visible = False
            tslPagina.Visible = False
            btSiguiente.Visible = False
        End If

        ' The marker strings are cleared again so that the group nodes for this batch are created
        ' from scratch.
        capitulos = ""
        rutas_nodos = ""

        ' Only the first ten sorted concepts are added now. For example, with 23 hits, indexes 0
        ' to 9 are added and the loop leaves at 10.
        For i As Integer = 0 To tvConceptos.Nodes.Count - 1
            If i < 10 Then
                codigo = tvConceptos.Nodes(i).Text
                ' The concept is fetched by its code, the text of the tvConceptos node, and not by
                ' id.
                concepto = db_pmt.Concepto(codigo)
                AñadirConcepto(concepto)
            Else
                Exit For
            End If
        Next

        ' Expanding everything shows each hit under its group, and Sort orders the groups and hits
        ' by their display text.
        tvBusqueda.ExpandAll()
        tvBusqueda.Sort()
        tvBusqueda.Enabled = True

        frmMain.Cursor = Cursors.Default
        frmMain.DesactivarBarraProgreso()
    End Sub

    'Añade un concepto al tvBusqueda.
    Public Sub AñadirConcepto(ByRef concepto As clsConcepto)
        ' Picks a layout from the concept kind. A chapter is added as a group node, or under its
        ' parent chapter's group. An item goes under the group of each parent chapter, or under a
        ' route group for a non-chapter parent.
        Dim id_concepto As Long = concepto.GetDataLong("idx")
        Dim codigo As String = concepto.GetDataCodigo

        Dim id_padre As Long
        Dim id_padre_descompuesto As Long
        Dim nodo_padre As TreeNode
        Dim nodo_hijo As TreeNode
        Dim data_padre As clsConcepto

        Dim codigo_padre As String
        Dim textocorto As String = concepto.GetDataTextoCorto
        Dim textolargo As String
        Dim textocorto_padre As String

        If concepto.esCapitulo Then
            If Not mostrar_capitulos Then
                Exit Sub
            End If

            ' ExecuteScalar takes only the first parent row. A 0 parent marks a top-level chapter
            ' of the PMT.
            id_padre = New OleDbCommand("SELECT padre FROM Descomposiciones WHERE [hijo]=" & id_concepto, db_pmt.cnn).ExecuteScalar

            If id_padre = 0 Then
                'Es un capítulo del PMT.
                If Not capitulos.Contains("<" & id_concepto & ">") Then
                    nodo_padre = New TreeNode
                    nodo_padre.Text = codigo & "    " & textocorto.PadRight(50)
                    nodo_padre.NodeFont = snode_font1
                    nodo_padre.Tag = id_concepto

                    tvBusqueda.Nodes.Add(nodo_padre)
                    capitulos &= "<" & id_concepto & ">"
                End If

                Exit Sub
            End If

            'Es un subcapítulo del PMT. Buscar su padre.
            Dim sql As String = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & id_concepto
            Dim sqlcmd As New OleDbCommand(sql, db_pmt.cnn)

            id_padre = sqlcmd.ExecuteScalar

            ' The parent chapter's group shows the parent's code route through GetPrimeraRuta and
            ' ShowCodesRoute. Its Tag is the parent id, so clicking it navigates with GetRutaNodo.
            If Not capitulos.Contains("<" & id_padre & ">") Then
                data_padre = db_pmt.Concepto(id_padre)
                codigo_padre = db_pmt.GetPrimeraRuta(id_padre)
                textocorto_padre = data_padre.GetDataTextoCorto

                nodo_padre = New TreeNode
                nodo_padre.Text = db_pmt.ShowCodesRoute(codigo_padre) & "    " & textocorto_padre.PadRight(50)
                nodo_padre.NodeFont = snode_font1
                nodo_padre.Tag = id_padre

                tvBusqueda.Nodes.Add(nodo_padre)
                capitulos &= "<" & id_padre & ">"
            End If

            'Buscar el índice del nodo recién creado.
            Dim indice As Integer = 0
            Dim encontrado As Boolean = False

            ' Linear search for the group node by Tag. It has no bound, so a group node with this
            ' id must exist in tvBusqueda, which holds as long as capitulos is cleared whenever
            ' tvBusqueda is.
            Do Until encontrado
                ' CStr is needed because chapter groups hold a Long id in Tag, while route groups
                ' hold a route string.
                If CStr(tvBusqueda.Nodes(indice).Tag) = CStr(id_padre) Then
                    encontrado = True
                Else
                    indice += 1
                End If
            Loop

            'Agrego el nohdo hijo en el padre.
            nodo_padre = tvBusqueda.Nodes(indice)
            nodo_hijo = New TreeNode
            nodo_hijo.Text = codigo.PadRight(6) & "    " & textocorto.PadRight(50)
            nodo_hijo.ForeColor = Color.DarkGreen
            nodo_hijo.NodeFont = snode_font2
            nodo_hijo.Tag = id_concepto

            nodo_padre.Nodes.Add(nodo_hijo)

            Exit Sub
        End If

        'El concepto no es un capítulo.
        'Esta partida puede estar en más de un capítulo o subcapítulo del PMT.
        'Busco todos los padres.
        textolargo = concepto.GetDataTextoLargo
        ' Every parent row is read, since the same item can sit in several chapters or under a
        ' non-chapter concept.
        Dim sql2 As String = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & id_concepto
        Dim sqlcmd2 As New OleDbCommand(sql2, db_pmt.cnn)
        Dim data_adapter As New OleDb.OleDbDataAdapter(sqlcmd2)
        Dim DS As New DataSet

        data_adapter.Fill(DS, "Descomposiciones")

        Dim resultados As New DataView(DS.Tables("Descomposiciones"))
        Dim existe_padre_descompuesto As Boolean = False

        For i As Integer = 0 To resultados.Count - 1
            'Para cada padre determino si es un concepto descompuesto o no.
            id_padre = resultados(i).Item("padre")
            data_padre = db_pmt.Concepto(id_padre)

            ' Under each chapter parent the item is shown in dark blue, with its long text as
            ' tooltip. This happens only when items are enabled in the options.
            If data_padre.esCapitulo Then
                'El padre es un capítulo entonces verifico o la partida o el subcapítulo
                'se encuentra en el arbol.
                If mostrar_partidas Then
                    If Not capitulos.Contains("<" & id_padre & ">") Then
                        'Este capítulo no ha sido agregado a la vista.
                        data_padre = db_pmt.Concepto(id_padre)
                        codigo_padre = db_pmt.GetPrimeraRuta(id_padre)
                        textocorto_padre = data_padre.GetDataTextoCorto

                        nodo_padre = New TreeNode
                        nodo_padre.Text = db_pmt.ShowCodesRoute(codigo_padre) & "    " & textocorto_padre.PadRight(50)
                        nodo_padre.NodeFont = snode_font1
                        nodo_padre.Tag = id_padre

                        tvBusqueda.Nodes.Add(nodo_padre)
                        capitulos &= "<" & id_padre & ">"
                    End If

                    'La partida se va a mostrar en el arbol. 
                    'No hay que buscarle las rutas ya que la partida está adentro de un capítulo.
                    'Buscar el índice del nodo recién creado.
                    Dim indice As Integer = 0
                    Dim encontrado As Boolean = False

                    Do Until encontrado
                        If CStr(tvBusqueda.Nodes(indice).Tag) = CStr(id_padre) Then
                            encontrado = True
                        Else
                            indice += 1
                        End If
                    Loop

                    'Agrego el nohdo hijo en el padre.
                    nodo_padre = tvBusqueda.Nodes(indice)
                    nodo_hijo = New TreeNode
                    nodo_hijo.Text = codigo & "    " & textocorto.PadRight(50)
                    nodo_hijo.ForeColor = Color.DarkBlue
                    nodo_hijo.NodeFont = snode_font2
                    nodo_hijo.Tag = id_concepto
                    nodo_hijo.ToolTipText = textolargo

                    nodo_padre.Nodes.Add(nodo_hijo)
                End If
            Else
                ' A non-chapter parent is only remembered. When there are several, the last row
                ' read overwrites the earlier ones.
                existe_padre_descompuesto = True
                id_padre_descompuesto = id_padre
            End If
        Next

        If existe_padre_descompuesto And mostrar_descompuestos Then
            ' Hiding repeated routes shows the item once, under the first route of the remembered
            ' parent. Otherwise every route is expanded through AñadirRutasConceptoDescompuesto.
            If ocultar_rutas_repetidas Then
                'Busco la única ruta de la partida y verifico si ya lia habia pintado.
                Dim ruta_nodo As String
                id_padre = id_padre_descompuesto
                ruta_nodo = db_pmt.GetPrimeraRuta(id_padre)

                If Not rutas_nodos.Contains("<" & ruta_nodo & ">") Then
                    'Esta ruta no se había pintado, entonces se comienza a pintar el arbolito.
                    data_padre = db_pmt.Concepto(id_padre)
                    textocorto_padre = data_padre.GetDataTextoCorto

                    nodo_padre = New TreeNode
                    nodo_padre.Text = db_pmt.ShowCodesRoute(ruta_nodo) & "    " & textocorto_padre.PadRight(50)
                    nodo_padre.NodeFont = snode_font1
                    ' The Tag is the route string, so GoTo_Nodo passes it straight to
                    ' AccesoRutaNodo. It is also the dedup key stored in rutas_nodos.
                    nodo_padre.Tag = ruta_nodo

                    tvBusqueda.Nodes.Add(nodo_padre)
                    rutas_nodos &= "<" & ruta_nodo & ">"
                End If

                'Buscar el padre del nodo hijo.
                Dim indice As Integer = 0
                Dim encontrado As Boolean = False

                Do Until encontrado
                    If CStr(tvBusqueda.Nodes(indice).Tag) = ruta_nodo Then
                        encontrado = True
                    Else
                        indice += 1
                    End If
                Loop

                'Agrego el nodo hijo en el padre.
                nodo_padre = tvBusqueda.Nodes(indice)
                nodo_hijo = New TreeNode
                nodo_hijo.Text = codigo & "    " & textocorto.PadRight(50)
                nodo_hijo.ForeColor = Color.DarkRed
                nodo_hijo.NodeFont = snode_font2
                nodo_hijo.Tag = id_concepto
                nodo_hijo.ToolTipText = textolargo

                nodo_padre.Nodes.Add(nodo_hijo)
            Else
                AñadirRutasConceptoDescompuesto(concepto)
            End If
        End If
    End Sub

    'Añade las rutas de un concepto descompuesto al tvBusqueda.
    Public Sub AñadirRutasConceptoDescompuesto(ByRef concepto As clsConcepto)
        ' Lists every route from a top-level chapter down to this concept, then adds the concept
        ' in dark red under a group node for each route's parent part.
        Dim id_concepto As Long = concepto.GetDataLong("idx")
        Dim codigo As String = concepto.GetDataCodigo

        Dim id_padre As Long
        Dim data_padre As clsConcepto
        Dim codigo_padre As String
        Dim textocorto As String = concepto.GetDataTextoCorto
        Dim textolargo As String
        Dim textocorto_padre As String

        Dim nodo_padre As TreeNode
        Dim nodo_hijo As TreeNode
        Dim i As Integer

        textolargo = concepto.GetDataTextoLargo

        'Buscar las rutas del concepto.
        ReDim rutas(0)
        rutas(0) = "/" & id_concepto & "/"
        numero_rutas = 1

        ObtenerRutas(id_concepto)

        'Revisar en cuál capítulo se ubica la ruta.
        For i = 0 To numero_rutas - 1
            ' GetLeftRoute's result identifies the group. GetLastNode of it gives the id whose
            ' short text labels the group.
            codigo_padre = GetLeftRoute(rutas(i))

            ' rutas_nodos stops a group from being created twice when several hits share a route.
            If Not rutas_nodos.Contains("<" & codigo_padre & ">") Then
                'Esta ruta no se había pintado.
                id_padre = GetLastNode(codigo_padre)
                data_padre = db_pmt.Concepto(id_padre)
                textocorto_padre = data_padre.GetDataTextoCorto

                nodo_padre = New TreeNode
                nodo_padre.Text = db_pmt.ShowCodesRoute(codigo_padre) & "    " & textocorto_padre.PadRight(50)
                nodo_padre.NodeFont = snode_font1
                nodo_padre.Tag = codigo_padre

                tvBusqueda.Nodes.Add(nodo_padre)
                rutas_nodos &= "<" & codigo_padre & ">"
            End If

            'Buscar el padre del nodo hijo.
            Dim indice As Integer = 0
            Dim encontrado As Boolean = False

            ' The loop has no bound. It relies on a group with this route Tag having been added
            ' now or earlier in the same batch.
            Do Until encontrado
                If CStr(tvBusqueda.Nodes(indice).Tag) = codigo_padre Then
                    encontrado = True
                Else
                    indice += 1
                End If
            Loop

            'Agrego el nodo hijo en el padre.
            nodo_padre = tvBusqueda.Nodes(indice)
            nodo_hijo = New TreeNode
            nodo_hijo.Text = codigo & "    " & textocorto.PadRight(50)
            nodo_hijo.ForeColor = Color.DarkRed
            nodo_hijo.NodeFont = snode_font2
            nodo_hijo.Tag = id_concepto
            nodo_hijo.ToolTipText = textolargo

            nodo_padre.Nodes.Add(nodo_hijo)
        Next
    End Sub

    ''' <summary>
    ''' Recursively prepends parents to the routes in rutas and adds a new route for each extra
    ''' parent. The route changed is the first entry whose leading id is id_concepto. For example,
    ''' with rutas = ["/9/"] and 9 having parents 4 and 5, where 4 has parent 1 and 1 has parent 0,
    ''' the result is "/1/4/9/" and "/5/9/..." with numero_rutas = 2.
    ''' </summary>
    Private Sub ObtenerRutas(ByVal id_concepto As Long)
        Dim sql As String = "SELECT DISTINCT padre FROM Descomposiciones WHERE [hijo]=" & id_concepto
        Dim sqlcmd As New OleDbCommand(sql, db_pmt.cnn)

        Dim data_adapter As New OleDb.OleDbDataAdapter(sqlcmd)
        Dim DS As New DataSet

        data_adapter.Fill(DS, "Descomposiciones")

        Dim resultados As New DataView(DS.Tables("Descomposiciones"))

        ' A concept with no parent rows, or whose first parent is 0, is already at the top, and
        ' its route is left as it stands.
        If resultados.Count = 0 Then
            Exit Sub
        End If

        Dim id_padre As Long = resultados(0).Item("padre")

        If id_padre = 0 Then
            Exit Sub
        End If

        ' The search has no bound, so a route headed by id_concepto must already exist. The
        ' caller's seed route and the steps below make sure of that.
        Dim i As Integer = 0

        Do Until CLng(GetFirstNode(rutas(i))) = id_concepto
            i += 1
        Loop

        ' pre_ruta is kept before the change, so each extra parent starts its own route from the
        ' same tail.
        Dim pre_ruta As String = rutas(i)

        rutas(i) = "/" & id_padre & pre_ruta

        ' The first parent's branch is completed before the other parents are handled. Routes
        ' headed by other ids are not touched meanwhile.
        ObtenerRutas(id_padre)

        For j As Integer = 1 To resultados.Count - 1
            id_padre = resultados(j).Item("padre")

            ' The array grows by one slot per extra parent, and numero_rutas moves past the new
            ' route before recursing into it.
            ReDim Preserve rutas(numero_rutas)

            rutas(numero_rutas) = "/" & id_padre & pre_ruta

            numero_rutas += 1
            ObtenerRutas(id_padre)
        Next
    End Sub

    ''' <summary>
    ''' Any key released in the results tree, arrows included, opens the selected result in
    ''' tvPrecios. Errors are logged and reported to the user.
    ''' </summary>
    Private Sub tvBusqueda_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvBusqueda.KeyUp
        Try
            If tvBusqueda.Nodes.Count = 0 Then Exit Sub
            GoTo_Nodo(tvBusqueda.SelectedNode)
            tvBusqueda.Focus()
        Catch ex As Exception
            AddLog("frmViewBase.tbBusqueda_KeyUp: " & ex.Message)
            MessageBox.Show("No se pudo acceder al elemento. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub tvBusqueda_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvBusqueda.NodeMouseClick
        Try
            tvBusqueda.SelectedNode = e.Node
            GoTo_Nodo(e.Node)
            tvBusqueda.Focus()
        Catch ex As Exception
            AddLog("frmViewBase.tvBusqueda_NodeMouseClick: " & ex.Message)
            MessageBox.Show("No se pudo acceder al elemento. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' A Tag containing "/" is already a route, from a route group. Any other Tag is a concept id,
    ''' and its route comes from GetRutaNodo, which follows only first parents.
    ''' </summary>
    Private Sub GoTo_Nodo(ByRef nodo As TreeNode)
        Dim ruta_completa As String

        If nodo.Tag.ToString.Contains("/") Then
            ruta_completa = nodo.Tag.ToString
        Else
            Dim id_concepto As Long = nodo.Tag
            ruta_completa = GetRutaNodo(id_concepto)
        End If

        AccesoRutaNodo(ruta_completa)
    End Sub

    ''' <summary>
    ''' Closes the search panel. It returns the height to tvPrecios, hides the paging controls,
    ''' moves the search box, and sets numero_paginas to 0 before ColocarCapas lays out the layers
    ''' again.
    ''' </summary>
    Private Sub btCerrarBusqueda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCerrarBusqueda.Click
        tvPrecios.Height = Me.Height - 55
        tvBusqueda.Visible = False
        btCerrarBusqueda.Visible = False

        btAnterior.Visible = False
        btSiguiente.Visible = False
        tslPagina.Visible = False

        tslEspacio.Width = Me.Width - 390
        tslEspacio.Text = ""

        tbBusqueda.Left = Me.Width - 150

        numero_paginas = 0

        ColocarCapas()
    End Sub

    Private Sub tsbMaximizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMaximizar.Click
        ' Fills the working area of the screen that shows frmMain, with a height margin that
        ' depends on windows_vista.
        Dim nuevo_ancho As Integer = Screen.GetWorkingArea(frmMain).Width - 4
        Dim nuevo_alto As Integer

        If windows_vista Then
            nuevo_alto = Screen.GetWorkingArea(frmMain).Height - 110
        Else
            nuevo_alto = Screen.GetWorkingArea(frmMain).Height - 114
        End If

        Me.BringToFront()
        Me.Top = 0
        Me.Left = 0
        Me.Width = nuevo_ancho
        Me.Height = nuevo_alto

        tsbMaximizar.Visible = False
        tsbRestaurar.Visible = True

        My.Application.DoEvents()
    End Sub

    Private Sub tsbCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCerrar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the Maximise button again and lets ColocarGrids set the form's size and place.
    ''' </summary>
    Private Sub tsbRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRestaurar.Click
        tsbMaximizar.Visible = True
        tsbRestaurar.Visible = False

        ColocarGrids()

        My.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Switches the stored VerAdjuntosBase option between "YES" and "NO", starting from "YES" when
    ''' it is unset. It then redraws the attachments of the selected concept so the change shows at
    ''' once.
    ''' </summary>
    Private Sub tsbAdjuntos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAdjuntos.Click
        Try
            If GetSetting("NORNEDOR", "Settings", "VerAdjuntosBase", "YES") = "YES" Then
                SaveSetting("NORNEDOR", "Settings", "VerAdjuntosBase", "NO")
            Else
                SaveSetting("NORNEDOR", "Settings", "VerAdjuntosBase", "YES")
            End If

            MostrarArchivosAdjuntos(id_concepto_seleccionado)

            My.Application.DoEvents()
        Catch ex As Exception
            AddLog("frmViewBase.tsbRestaurar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub tsbPrecioP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrecioP.Click
        tsbPrecioP.Visible = False
        tsbPrecioP.Visible = True

        ' The price form is shown first, then loaded with the selected concept id and db_pmt.
        frmPriceP.Show()
        frmPriceP.CargarPrecio(id_concepto_seleccionado, db_pmt)
    End Sub

End Class
