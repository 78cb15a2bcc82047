' Searches the open budget or price base held in pmt by code, short text, long text and, for super
' users, attachment names, and shows where each hit sits in the decomposition hierarchy as a tree
' inside an MDI child window. A search first collects the matching concepts into the hidden
' tvConceptos tree, which serves as a list of codes sorted by text, and then passes the first ten
' to AñadirConcepto, which hangs each one under group nodes for its chapters or for routes through
' its other parents. The form-level strings capitulos and rutas_nodos record which group nodes
' already exist, so they must be emptied every time tvBusqueda is cleared. The paging buttons
' rebuild the tree ten entries at a time from the same list. Clicking a node or releasing a key in
' the tree turns the node's tag, either a concept id or a slash-separated route, into a route for
' GoTo_RutaPresupuesto.
Imports C1.Win.C1FlexGrid
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports BrateTo.clsConcepto
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Public Class frmSearch

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    ''' <summary>
    ''' Options for the current search. BuscarTexto loads them from the user's settings, while
    ''' BuscarAparicionesConcepto sets fixed values. The text filters read the case and whole-word
    ''' flags, and AñadirConcepto reads the display flags.
    ''' </summary>
    Dim ocultar_rutas_repetidas As Boolean
    Dim solo_palabras_completas As Boolean
    Dim coincidir_mayusculas_minusculas As Boolean
    Dim mostrar_capitulos As Boolean
    Dim mostrar_partidas As Boolean
    Dim mostrar_descompuestos As Boolean
    ''' <summary>
    ''' Holds the chapter ids that already have a group node under the root, as "&lt;id&gt;" tokens
    ''' in one string. The brackets stop "&lt;1&gt;" from matching inside "&lt;12&gt;". Clear it
    ''' whenever tvBusqueda is cleared: otherwise AñadirConcepto would skip creating a group node
    ''' and then fail to find it.
    ''' </summary>
    Dim capitulos As String
    ''' <summary>
    ''' Same registry as capitulos, but for route group nodes, stored as "&lt;route&gt;" tokens.
    ''' </summary>
    Dim rutas_nodos As String
    ''' <summary>
    ''' node_font1 is bold and is used for the root and group nodes; node_font2 is used for the
    ''' concept leaves under them.
    ''' </summary>
    Dim node_font1 As New Font("Arial", 9, FontStyle.Bold)
    Dim node_font2 As New Font("Arial", 8, FontStyle.Regular)
    ''' <summary>
    ''' Routes gathered by ObtenerRutas for one decomposed concept. Only the first numero_rutas
    ''' entries are valid, and AñadirRutasConceptoDescompuesto resets both fields before each
    ''' concept.
    ''' </summary>
    Dim rutas As String()
    Dim numero_rutas As Integer
    ''' <summary>
    ''' Paging state. Each page shows ten entries of tvConceptos, and pagina_actual counts from 1.
    ''' </summary>
    Dim numero_paginas As Integer
    Dim pagina_actual As Integer
    ''' <summary>
    ''' Number of entries the last search put in tvConceptos; tsbSiguiente_Click uses it as the
    ''' upper bound when filling a page.
    ''' </summary>
    Dim total_conceptos As Integer
    ''' <summary>
    ''' Set when the search text is exactly an existing code. AñadirConcepto then retitles the
    ''' window with the concept's appearance count and draws every route instead of one collapsed
    ''' group.
    ''' </summary>
    Dim buscando_codigo As Boolean

    ''' <summary>
    ''' Runs the first time the form is shown; it shrinks the form to a 100-pixel strip before
    ''' making it visible.
    ''' </summary>
    Private Sub frmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        Me.Height = 100
        Me.Show()
    End Sub

    ''' <summary>
    ''' Keeps the tree filling the form and the search box at a fixed distance from the right edge,
    ''' using different margins when windows_vista is set.
    ''' </summary>
    Private Sub frmSearch_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        tvBusqueda.Top = 0
        tvBusqueda.Left = 0
        tbBusqueda.Top = tsFiltro.Top + 4
        If windows_vista Then
            tvBusqueda.Width = Me.Width - 13
            tbBusqueda.Left = Me.Width - 240
            tvBusqueda.Height = Me.Height - 65
        Else
            tvBusqueda.Width = Me.Width - 5
            tbBusqueda.Left = Me.Width - 233
            tvBusqueda.Height = Me.Height - 53
        End If
        ' The label narrows to 30 pixels when this form is less than half as wide as the main
        ' window, which leaves room for the search box.
        If Me.Width < frmMain.Width / 2.0 Then
            ToolStripLabel2.Width = 30
        Else
            ToolStripLabel2.Width = 200
        End If

        ' A VisibleCount below the total node count is taken to mean the tree needs a vertical
        ' scroll bar, so the button panel moves 16 pixels further left to stay clear of it.
        If tvBusqueda.VisibleCount < tvBusqueda.GetNodeCount(True) Then
            flpBotones.Left = Me.Width - 58
        Else
            flpBotones.Left = Me.Width - 42
        End If
        flpBotones.Top = 1
    End Sub

    ''' <summary>
    ''' Only a close started by the user is intercepted. It is cancelled and the form is hidden, so
    ''' this instance and its results survive, and the main window's own search box and button come
    ''' back. Other close reasons go ahead and reach FormClosed.
    ''' </summary>
    Private Sub frmSearch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            frmMain.tbBusqueda.Text = ""
            frmMain.tbBusqueda.Visible = True
            frmMain.tsbBuscar.Visible = True
            e.Cancel = True
            Me.Hide()
            Call ColocarGrids()
        End If
    End Sub

    ''' <summary>
    ''' Runs only for closes that were not cancelled above, so ColocarGrids is called on both the
    ''' hide path and the real-close path.
    ''' </summary>
    Private Sub frmSearch_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call ColocarGrids()
    End Sub

    ''' <summary>
    ''' Lists the concepts in whose decomposition a given concept appears; the search box text is
    ''' used as that concept's code. It reads that concept's idx, fetches every parent row from
    ''' Descomposiciones, stores each parent's code in tvConceptos and draws the first page through
    ''' AñadirConcepto. The options are fixed here, not read from the user's settings.
    ''' </summary>
    Public Sub BuscarAparicionesConcepto()
        Dim txt_buscar, txt_codigo As String
        Dim concepto_encontrado As clsConcepto
        Dim dvDescomposiciones As DataView
        Dim id_aparicion, id_padre As Long
        Dim x As Integer
        Dim nodo As TreeNode
        Dim consulta As String
        Dim myDa As OleDbDataAdapter
        Dim myDs As DataSet
        Try

            Call pmt.UpdateDataSet("PMT")

            capitulos = ""
            rutas_nodos = ""
            tsbSiguiente.Visible = False
            tslPagina.Visible = False
            tsbAnterior.Visible = False
            ' Fixed display: chapters and partidas are shown, and routes through non-chapter
            ' parents are hidden. The case and whole-word flags have no effect in this method,
            ' because no text filter runs.
            mostrar_capitulos = True
            mostrar_partidas = True
            mostrar_descompuestos = False
            ocultar_rutas_repetidas = True
            coincidir_mayusculas_minusculas = True
            solo_palabras_completas = True

            ' Cleared so that AñadirConcepto keeps the appearance count set below instead of
            ' writing its own.
            buscando_codigo = False

            Me.tvBusqueda.Nodes.Clear()
            ' Root that every group node hangs under. Its tag of 0 makes GoTo_Nodo ignore clicks
            ' on it.
            nodo = New TreeNode
            nodo.Text = pmt.nombrePMT.PadRight(100)
            nodo.NodeFont = node_font1
            nodo.Tag = 0
            tvBusqueda.Nodes.Add(nodo)
            ' The tree stays disabled while it is built, so clicks that arrive during the DoEvents
            ' calls do nothing; it is enabled again at the end.
            tvBusqueda.Enabled = False

            txt_buscar = tbBusqueda.Text

            id_aparicion = pmt.Concepto(txt_buscar).GetDataLong("idx")
            consulta = "SELECT padre FROM Descomposiciones WHERE hijo=" & id_aparicion
            myDa = New OleDbDataAdapter(consulta, pmt.cnn)
            myDs = New DataSet
            myDa.Fill(myDs, "ResultadosBusqueda")
            dvDescomposiciones = New DataView(myDs.Tables("ResultadosBusqueda"))

            total_conceptos = 0

            tvConceptos.Nodes.Clear()

            ' Each parent row becomes one entry, keyed by the searched concept's id and labelled
            ' with the parent's code. Later pages look the concept up again by that label. A
            ' parent that appears in several rows is added once per row.
            For x = 0 To dvDescomposiciones.Count - 1
                id_padre = dvDescomposiciones(x)("padre")
                concepto_encontrado = pmt.Concepto(id_padre)
                txt_codigo = concepto_encontrado.GetDataCodigo
                tvConceptos.Nodes.Add(id_aparicion.ToString, txt_codigo)
                total_conceptos = total_conceptos + 1
                Call pmt.ClearDataSet("Conceptos")
                My.Application.DoEvents()
            Next

            ' TreeView.Sort orders the hidden list by node text, so the pages follow code order.
            tvConceptos.Sort()

            ' The title uses the singular form only for exactly one result.
            If total_conceptos = 0 Then
                Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (0 apariciones)"
            ElseIf total_conceptos = 1 Then
                Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (1 aparición)"
            Else
                Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (" & total_conceptos & " apariciones)"
            End If

            ' Ten entries per page; Over receives the count divided by ten, e.g. 2.3 for 23
            ' results. The previous and next buttons appear only when the page count exceeds one.
            numero_paginas = Over(CDec(tvConceptos.Nodes.Count) / 10)

            pagina_actual = 1

            If numero_paginas > 1 Then
                tsbAnterior.Visible = True
                tsbAnterior.Enabled = False

                tslPagina.Visible = True
                tslPagina.Text = "Página 1 de " & numero_paginas

                tsbSiguiente.Visible = True
                tsbSiguiente.Enabled = True
            Else
                tsbAnterior.Visible = False
                tslPagina.Visible = False
                tsbSiguiente.Visible = False
            End If

            capitulos = ""
            rutas_nodos = ""

            ' Only indices 0 to 9 are drawn here. Later pages are drawn by tsbSiguiente_Click from
            ' the same list.
            For x = 0 To tvConceptos.Nodes.Count - 1

                If x >= 10 Then Exit For

                txt_codigo = tvConceptos.Nodes(x).Text
                concepto_encontrado = pmt.Concepto(txt_codigo)
                AñadirConcepto(concepto_encontrado)
            Next

            tvBusqueda.ExpandAll()
            tvBusqueda.Sort()
            Me.tvBusqueda.Enabled = True


            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
            If Me.tvBusqueda.Nodes.Count = 0 Then Exit Sub


            Me.tvBusqueda.SelectedNode = tvBusqueda.Nodes(0)

            ' The main window's menu entry for this pane is enabled only when something was found.
            frmMain.mnuViewSearch.Enabled = total_conceptos > 0


            If tvBusqueda.VisibleCount < tvBusqueda.GetNodeCount(True) Then
                flpBotones.Left = Me.Width - 58
            Else
                flpBotones.Left = Me.Width - 42
            End If
        Catch ex As Exception
            ' Any exception, from a query or while building nodes, is logged and reported in one
            ' generic message, and the partial tree is removed.
            AddLog("frmSearch.BuscarTextoPresupuesto: " & ex.Message)
            MessageBox.Show("Se produjo un error realizando la búsqueda")
            Me.tvBusqueda.Nodes.Clear()
        End Try
    End Sub


    ''' <summary>
    ''' Runs when the search button is pressed. It loads the six options from the user's stored
    ''' settings, resets the result tree to a bare root node and runs the matcher for the open
    ''' document: a price base goes to BuscarTextoBase, anything else to BuscarTextoPresupuesto.
    ''' </summary>
    Public Sub BuscarTexto()

        Call pmt.UpdateDataSet("PMT")

        capitulos = ""
        rutas_nodos = ""
        tsbSiguiente.Visible = False
        tslPagina.Visible = False
        tsbAnterior.Visible = False
        ' GetSetting reads per-user values from the NORNEDOR/CfgUser section, and an option is on
        ' only when its stored value is "SI". The display options default to SI and the case and
        ' whole-word options to NO, so a user with no saved settings gets case-insensitive
        ' substring matching.
        mostrar_capitulos = GetSetting("NORNEDOR", "CfgUser", "confABC", "SI") = "SI"
        mostrar_partidas = GetSetting("NORNEDOR", "CfgUser", "confABP", "SI") = "SI"
        mostrar_descompuestos = GetSetting("NORNEDOR", "CfgUser", "confABD", "SI") = "SI"
        ocultar_rutas_repetidas = GetSetting("NORNEDOR", "CfgUser", "confORR", "SI") = "SI"
        coincidir_mayusculas_minusculas = GetSetting("NORNEDOR", "CfgUser", "confCMM", "NO") = "SI"
        solo_palabras_completas = GetSetting("NORNEDOR", "CfgUser", "confSPC", "NO") = "SI"

        Me.tvBusqueda.Nodes.Clear()
        Dim nodo = New TreeNode
        nodo.Text = pmt.nombrePMT.PadRight(100)
        nodo.NodeFont = node_font1
        nodo.Tag = 0
        tvBusqueda.Nodes.Add(nodo)
        tvBusqueda.Enabled = False

        If pmt.esCatalogo Then
            BuscarTextoPresupuesto()
        ElseIf pmt.esBasePrecios Then
            BuscarTextoBase()
        Else
            BuscarTextoPresupuesto()

        End If

        ' Read after the matcher returns, so it reflects the count the matcher just set, including
        ' the zero set by SinResultados.
        frmMain.mnuViewSearch.Enabled = total_conceptos > 0

        If tvBusqueda.VisibleCount < tvBusqueda.GetNodeCount(True) Then
            flpBotones.Left = Me.Width - 58
        Else
            flpBotones.Left = Me.Width - 42
        End If

    End Sub

    ''' <summary>
    ''' Filters concepts in memory. It normalizes the search text and splits it into words unless it
    ''' is quoted. It then fetches either the one concept whose code equals the text or every
    ''' concept id, and keeps each concept for which every word outside the stop list is found in
    ''' its code, short text or long text. Matches go into tvConceptos, and the first page is drawn
    ''' as in BuscarAparicionesConcepto.
    ''' </summary>
    Public Sub BuscarTextoPresupuesto()
        Dim txt_buscar, txt_codigo As String
        Dim concepto_encontrado As clsConcepto
        Dim dvBusquedas As DataView
        Dim concepto_ok As Boolean
        Dim resultado_ok As Boolean
        Dim id_concepto As Long
        Dim x As Integer
        Dim palabras_vacias As Integer

        Dim frase() As String
        Dim consulta As String
        Dim myDa As OleDbDataAdapter
        Dim myDs As DataSet
        Dim p, txt_desc_1, txt_desc_2 As String
        Try
            txt_buscar = tbBusqueda.Text

            ' * and ? become % and _, the wildcards ContienePatron understands. DeltaCase strips
            ' the accents, so "Hormigón" and "hormigon" compare alike once case is folded too.
            txt_desc_2 = DeltaCase(txt_buscar.Replace("*", "%").Replace("?", "_").Trim)

            If txt_desc_2 = "" Then
                SinResultados(txt_buscar)
                Exit Sub
            End If

            ' Text wrapped in double quotes is searched as one phrase. Typed with quotes, "muro de
            ' carga" stays one pattern; without them it splits into three words, and "de" is
            ' skipped as a stop word.
            If txt_desc_2.StartsWith("""") And txt_desc_2.EndsWith("""") Then
                txt_desc_2 = txt_desc_2.Replace("""", "")
                ReDim frase(0)
                frase(0) = txt_desc_2
            Else
                If txt_desc_2.Contains(" ") Then
                    ' Split with no arguments breaks the text at whitespace.
                    frase = txt_desc_2.Split()

                    For x = 0 To frase.Length - 1
                        p = frase(x)
                        ' The stop list is one string of "<word>" tokens, and only words not in it
                        ' are counted. The test is exact and case-sensitive, so "De" is not a stop
                        ' word. If every word is a stop word, nothing is left to test and the
                        ' search ends with no results.
                        If Not "<un><uno><una><unos><unas><de><del><con><al><no><si><y><o><en><este><el><la><los><las><mi><tu><su><mis><tus><sus><desde><hasta><que><como>".Contains("<" & p & ">") Then
                            palabras_vacias = palabras_vacias + 1
                        End If
                    Next

                    If palabras_vacias = 0 Then
                        SinResultados(txt_buscar)
                        Exit Sub
                    End If
                Else
                    ReDim frase(0)
                    frase(0) = txt_desc_2
                End If
            End If

            ' The title says the search is running until the result count replaces it.
            Text = " Buscando ..."

            frmMain.Cursor = Cursors.WaitCursor



            ' A single word that pmt.ExisteConcepto accepts as a code is fetched directly by code
            ' and sets buscando_codigo. Anything else reads every concept id and filters them in
            ' the loop below, which is what the progress bar tracks.
            If frase.Length = 1 And pmt.ExisteConcepto(frase(0)) Then
                consulta = "SELECT idx FROM Conceptos WHERE codigo = ?"
                buscando_codigo = True
            Else
                consulta = "SELECT idx FROM Conceptos"
                buscando_codigo = False
            End If
            myDa = New OleDbDataAdapter(consulta, pmt.cnn)
            ' OleDb binds ? markers by position, so this one value fills the single marker of the
            ' code query.
            If buscando_codigo Then myDa.SelectCommand.Parameters.AddWithValue("?", frase(0))
            myDs = New DataSet
            myDa.Fill(myDs, "ResultadosBusqueda")
            dvBusquedas = New DataView(myDs.Tables("ResultadosBusqueda"))

            capitulos = ""
            rutas_nodos = ""
            total_conceptos = 0

            tvConceptos.Nodes.Clear()
            frmMain.IniciarBarraProgreso(dvBusquedas.Count)

            For y As Integer = 0 To dvBusquedas.Count - 1
                frmMain.AsignarPorcentajeProgreso(y)
                id_concepto = dvBusquedas(y)("idx")
                concepto_encontrado = pmt.Concepto(id_concepto)
                txt_codigo = concepto_encontrado.GetDataCodigo
                txt_desc_1 = DeltaCase(concepto_encontrado.GetDataTextoCorto)
                txt_desc_2 = DeltaCase(concepto_encontrado.GetDataTextoLargo)

                ' Words are combined with AND. Each word outside the stop list overwrites
                ' concepto_ok with its own result, and the loop leaves at the first failure. Stop
                ' words leave the previous result as it was.
                concepto_ok = True

                For x = 0 To frase.Length - 1
                    p = frase(x)
                    If Not "<un><uno><una><unos><unas><de><del><con><al><no><si><y><o><en><este><el><la><los><las><mi><tu><su><mis><tus><sus><desde><hasta><que><como>".Contains("<" & p & ">") Then

                        ' The code test drops % and uppercases the word, so it is a plain
                        ' substring test. For example, the word "e%05" checks whether the code
                        ' contains "E05"; an _ is kept as a literal character.
                        resultado_ok = txt_codigo.Contains(p.Replace("%", "").ToUpper)

                        If Not resultado_ok Then
                            ' With coincidir_mayusculas_minusculas set, the texts are matched as
                            ' they are; otherwise both sides are uppercased first. Both the texts
                            ' and the words have already been through DeltaCase.
                            If coincidir_mayusculas_minusculas Then
                                resultado_ok = ContienePatron(txt_desc_1, p) Or ContienePatron(txt_desc_2, p)
                            Else
                                resultado_ok = ContienePatron(txt_desc_1.ToUpper, p.ToUpper) Or ContienePatron(txt_desc_2.ToUpper, p.ToUpper)
                            End If
                        End If

                        ' Super users get one more check through concepto_encontrado.contieneAA,
                        ' called with False here and with True in the whole-word pass below.
                        If Not resultado_ok And version_super_usuario Then
                            resultado_ok = concepto_encontrado.contieneAA(p, False)
                        End If

                        ' Whole-word mode re-checks a word that already matched. The result is
                        ' reset to exact code equality and then tried with ContienePalabraCompleta
                        ' on each text, so a hit found only inside a longer word can be dropped.
                        ' Words containing % skip this pass and keep their substring result.
                        If resultado_ok And solo_palabras_completas And Not p.Contains("%") Then
                            resultado_ok = txt_codigo = p.ToUpper
                            If coincidir_mayusculas_minusculas Then
                                If Not resultado_ok Then resultado_ok = ContienePalabraCompleta(txt_desc_1, p)
                                If Not resultado_ok Then resultado_ok = ContienePalabraCompleta(txt_desc_2, p)
                            Else
                                If Not resultado_ok Then resultado_ok = ContienePalabraCompleta(txt_desc_1.ToLower, p.ToLower)
                                If Not resultado_ok Then resultado_ok = ContienePalabraCompleta(txt_desc_2.ToLower, p.ToLower)
                            End If
                            If Not resultado_ok And version_super_usuario Then
                                resultado_ok = concepto_encontrado.contieneAA(p, True)
                            End If
                        End If

                        concepto_ok = resultado_ok
                    End If
                    Call pmt.ClearDataSet("Conceptos")
                    If Not concepto_ok Then Exit For
                Next

                If concepto_ok Then
                    ' The key is the concept id as text and the label is its code; page drawing
                    ' later looks the concept up again by this code.
                    tvConceptos.Nodes.Add(id_concepto.ToString, txt_codigo)
                    total_conceptos = total_conceptos + 1
                End If

                ' DoEvents keeps the window repainting during long scans. The result tree is
                ' disabled meanwhile, so clicks on it do nothing.
                My.Application.DoEvents()
            Next

            tvConceptos.Sort()

            If total_conceptos = 0 Then
                Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (0 apariciones)"
            ElseIf total_conceptos = 1 Then
                Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (1 aparición)"
            Else
                Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (" & total_conceptos & " apariciones)"
            End If


            ' Paging is set up the same way as in BuscarAparicionesConcepto, and again only the
            ' first ten entries are drawn.
            numero_paginas = Over(CDec(tvConceptos.Nodes.Count) / 10)

            pagina_actual = 1

            If numero_paginas > 1 Then
                tsbAnterior.Visible = True
                tsbAnterior.Enabled = False

                tslPagina.Visible = True
                tslPagina.Text = "Página 1 de " & numero_paginas

                tsbSiguiente.Visible = True
                tsbSiguiente.Enabled = True
            Else
                tsbAnterior.Visible = False
                tslPagina.Visible = False
                tsbSiguiente.Visible = False
            End If

            capitulos = ""
            rutas_nodos = ""

            For x = 0 To tvConceptos.Nodes.Count - 1

                If x >= 10 Then Exit For

                txt_codigo = tvConceptos.Nodes(x).Text
                concepto_encontrado = pmt.Concepto(txt_codigo)
                AñadirConcepto(concepto_encontrado)
            Next

            tvBusqueda.ExpandAll()
            tvBusqueda.Sort()
            tvBusqueda.Enabled = True


            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
            If tvBusqueda.Nodes.Count = 0 Then Exit Sub
            tvBusqueda.SelectedNode = tvBusqueda.Nodes(0)

        Catch ex As Exception
            AddLog("frmSearch.BuscarTextoPresupuesto: " & ex.Message)
            MessageBox.Show("Se produjo un error realizando la búsqueda")
            Me.tvBusqueda.Nodes.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Price-base version of the search. Most of the filtering is pushed into an SQL query that
    ''' uses LIKE on the code, short text and long text. Each returned row is then checked again in
    ''' memory for the case and whole-word options, and for super users the attachment file names
    ''' are searched as well. Results share tvConceptos and the paging scheme with the other
    ''' searches.
    ''' </summary>
    Public Sub BuscarTextoBase()

        Dim txt_buscar, txt_codigo As String
        Dim concepto_encontrado As clsConcepto
        Dim dvBusquedas As DataView
        Dim concepto_ok As Boolean
        Dim id_concepto As Long
        Dim x As Integer
        Dim palabras_vacias As Integer
        Dim consulta_nombre, txt_nombre, txt_patron, txt_desc_1, txt_desc_2, p As String
        Dim parametros As New List(Of String)

        Dim frase() As String
        Dim consulta As String
        Dim myDa As OleDbDataAdapter
        Dim myDs As DataSet
        Try

            Text = "Buscando..."
            txt_buscar = tbBusqueda.Text
            ' Unlike BuscarTextoPresupuesto, the text is not passed through DeltaCase here, so the
            ' SQL receives it with its accents. DeltaCase is applied only in the in-memory checks.
            txt_patron = txt_buscar.Replace("*", "%").Replace("?", "_").Trim

            If txt_patron = "" Then
                SinResultados(txt_buscar)
                Exit Sub
            End If

            ' Unquoted text with several words builds one parenthesized clause for each non-stop
            ' word, joined with AND, plus three parameters per clause in marker order. For
            ' example, "muro hormigon" gives two clauses and six values: "muro", "%muro%",
            ' "%muro%", "hormigon", "%hormigon%", "%hormigon%". The code value gets no added %, so
            ' it must match the whole code unless the user typed a wildcard.
            If txt_patron.Contains(" ") And Not txt_patron.StartsWith("""") Then
                frase = txt_patron.Split
                palabras_vacias = 0
                consulta_nombre = ""
                For x = 0 To frase.Length - 1
                    p = frase(x)
                    If Not "<un><uno><una><unos><unas><de><del><con><al><no><si><y><o><en><este><el><la><los><las><mi><tu><su><mis><tus><sus><desde><hasta><que><como>".Contains("<" & p & ">") Then

                        palabras_vacias = palabras_vacias + 1

                        If palabras_vacias = 1 Then
                            consulta_nombre = "([codigo] LIKE ? OR [textocorto] LIKE ? OR [textolargo] LIKE ?)"
                        Else
                            consulta_nombre = consulta_nombre & " AND ([codigo] LIKE ? OR [textocorto] LIKE ? OR [textolargo] LIKE ?)"
                        End If
                        parametros.Add(p)
                        parametros.Add("%" & p & "%")
                        parametros.Add("%" & p & "%")
                    End If
                Next

                If palabras_vacias = 0 Then
                    SinResultados(txt_buscar)
                    Exit Sub
                End If
                consulta = "SELECT idx FROM Conceptos WHERE " & consulta_nombre


            Else
                ' Quoted or single-word text. The quotes are removed only when the text both
                ' starts and ends with one. A pattern containing a wildcard compares the code with
                ' LIKE; otherwise the code must be equal. The texts are matched as contained in
                ' either case.
                If txt_patron.StartsWith("""") And txt_patron.EndsWith("""") Then txt_patron = txt_patron.Replace("""", "")

                If txt_patron.Contains("%") Or txt_patron.Contains("_") Then
                    consulta = "SELECT idx FROM Conceptos WHERE [codigo] LIKE ? OR [textocorto] LIKE ? OR [textolargo] LIKE ?"
                Else
                    consulta = "SELECT idx FROM Conceptos WHERE [codigo]=? OR [textocorto] LIKE ? OR [textolargo] LIKE ?"
                End If
                parametros.Add(txt_patron)
                parametros.Add("%" & txt_patron & "%")
                parametros.Add("%" & txt_patron & "%")
            End If

            frmMain.ActivarBarraProgreso()

            frmMain.Cursor = Cursors.WaitCursor


            ' OleDb binds ? markers by position, so the list order above must follow the clause
            ' order exactly.
            myDa = New OleDbDataAdapter(consulta, pmt.cnn)
            For Each valor As String In parametros
                myDa.SelectCommand.Parameters.AddWithValue("?", valor)
            Next
            myDs = New DataSet
            myDa.Fill(myDs, "ResultadosBusqueda")
            dvBusquedas = New DataView(myDs.Tables("ResultadosBusqueda"))

            total_conceptos = 0

            tvConceptos.Nodes.Clear()

            For y As Integer = 0 To dvBusquedas.Count - 1
                id_concepto = dvBusquedas(y)("idx")
                concepto_encontrado = pmt.Concepto(id_concepto)
                txt_codigo = concepto_encontrado.GetDataCodigo
                txt_desc_1 = DeltaCase(concepto_encontrado.GetDataTextoCorto)
                txt_desc_2 = DeltaCase(concepto_encontrado.GetDataTextoLargo)

                concepto_ok = True

                ' This in-memory pass refines the SQL result. In case-sensitive mode, frase being
                ' Nothing marks the single-pattern case, which is tested as a whole. Otherwise
                ' each word outside palabras_comunes must match the code, compared in upper case,
                ' or either text, compared after DeltaCase.
                If coincidir_mayusculas_minusculas Then
                    If frase Is Nothing Then
                        concepto_ok = ContienePatron(txt_codigo, txt_patron.ToUpper) Or ContienePatron(txt_desc_1, DeltaCase(txt_patron)) Or ContienePatron(txt_desc_2, DeltaCase(txt_patron))
                    Else
                        For Each p In frase
                            If concepto_ok And Not palabras_comunes.Contains("<" & p & ">") Then
                                concepto_ok = ContienePatron(txt_codigo, p.ToUpper) Or ContienePatron(txt_desc_1, DeltaCase(p)) Or ContienePatron(txt_desc_2, DeltaCase(p))
                            End If
                        Next
                    End If

                    ' Whole-word mode here tests the complete search text, not the separate words.
                    ' It passes on exact code equality or on a whole-word hit in either text, and
                    ' a pattern with % skips the test.
                    If concepto_ok And solo_palabras_completas And Not txt_patron.Contains("%") Then
                        concepto_ok = txt_codigo = txt_patron.ToUpper

                        If Not concepto_ok Then
                            concepto_ok = ContienePalabraCompleta(txt_desc_1, DeltaCase(txt_patron))
                        End If

                        If Not concepto_ok Then
                            concepto_ok = ContienePalabraCompleta(txt_desc_2, DeltaCase(txt_patron))
                        End If

                    End If
                Else
                    ' In case-insensitive mode the SQL result stands unless whole-word mode is on.
                    ' In that case the same whole-text test runs on lowercased strings.
                    If solo_palabras_completas And Not txt_patron.Contains("%") Then
                        concepto_ok = txt_codigo = txt_patron.ToUpper

                        If Not concepto_ok Then
                            concepto_ok = ContienePalabraCompleta(txt_desc_1.ToLower, DeltaCase(txt_patron).ToLower)
                        End If

                        If Not concepto_ok Then
                            concepto_ok = ContienePalabraCompleta(txt_desc_2.ToLower, DeltaCase(txt_patron).ToLower)
                        End If

                    End If
                End If

                If concepto_ok Then
                    tvConceptos.Nodes.Add(id_concepto.ToString, txt_codigo)
                    total_conceptos = total_conceptos + 1
                End If

                Call pmt.ClearDataSet("Conceptos")
                My.Application.DoEvents()
            Next

            ' Super users also get concepts whose attachment file name contains the pattern. Rows
            ' with an id_concepto of 0 or less are skipped. A concept already in the list is not
            ' added again; this is checked through its id key.
            If version_super_usuario Then
                consulta = "SELECT id_concepto, nombre_archivo FROM Adjuntos WHERE [nombre_archivo] LIKE ?"
                myDa = New OleDbDataAdapter(consulta, pmt.cnn)
                myDa.SelectCommand.Parameters.AddWithValue("?", "%" & txt_patron & "%")
                myDs = New DataSet
                myDa.Fill(myDs, "ResultadosBusqueda")
                dvBusquedas = New DataView(myDs.Tables("ResultadosBusqueda"))

                For y As Integer = 0 To dvBusquedas.Count - 1
                    id_concepto = dvBusquedas(y)("id_concepto")

                    If id_concepto > 0 Then
                        concepto_encontrado = pmt.Concepto(id_concepto)
                        txt_codigo = concepto_encontrado.GetDataCodigo
                        txt_nombre = dvBusquedas(y)("nombre_archivo").ToString

                        concepto_ok = True
                        ' When matching case, the file name is checked again with a case-sensitive
                        ' regex. Without case matching, the LIKE result stands unless whole-word
                        ' mode is on.
                        If coincidir_mayusculas_minusculas Then
                            concepto_ok = ContienePatron(txt_nombre, txt_patron)
                            If concepto_ok And solo_palabras_completas And Not txt_patron.Contains("%") Then
                                concepto_ok = ContienePalabraCompleta(txt_nombre, txt_patron)
                            End If
                        Else
                            If solo_palabras_completas And Not txt_patron.Contains("%") Then
                                concepto_ok = ContienePalabraCompleta(txt_nombre.ToLower, txt_patron.ToLower)
                            End If
                        End If

                        If concepto_ok Then
                            If tvConceptos.Nodes.IndexOfKey(id_concepto.ToString) < 0 Then
                                tvConceptos.Nodes.Add(id_concepto.ToString, txt_codigo)
                                total_conceptos = total_conceptos + 1
                            End If
                        End If

                        Call pmt.ClearDataSet("Conceptos")

                    End If

                    My.Application.DoEvents()
                Next
            End If

            tvConceptos.Sort()

            If total_conceptos = 0 Then
                Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (0 apariciones)"
            ElseIf total_conceptos = 1 Then
                Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (1 aparición)"
            Else
                Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (" & total_conceptos & " apariciones)"
            End If


            numero_paginas = Over(CDec(tvConceptos.Nodes.Count) / 10)

            pagina_actual = 1

            If numero_paginas > 1 Then
                tsbAnterior.Visible = True
                tsbAnterior.Enabled = False

                tslPagina.Visible = True
                tslPagina.Text = "Página 1 de " & numero_paginas

                tsbSiguiente.Visible = True
                tsbSiguiente.Enabled = True
            Else
                tsbAnterior.Visible = False
                tslPagina.Visible = False
                tsbSiguiente.Visible = False
            End If

            capitulos = ""
            rutas_nodos = ""

            For x = 0 To tvConceptos.Nodes.Count - 1

                If x >= 10 Then Exit For

                txt_codigo = tvConceptos.Nodes(x).Text
                concepto_encontrado = pmt.Concepto(txt_codigo)
                AñadirConcepto(concepto_encontrado)
            Next

            tvBusqueda.ExpandAll()
            tvBusqueda.Sort()
            tvBusqueda.Enabled = True
            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
            If tvBusqueda.Nodes.Count = 0 Then Exit Sub
            tvBusqueda.SelectedNode = tvBusqueda.Nodes(0)

        Catch ex As Exception
            AddLog("frmSearch.BuscarTextoBase: " & ex.Message)
            MessageBox.Show("Se produjo un error realizando la búsqueda")
            Me.tvBusqueda.Nodes.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Places one concept in the result tree, under group nodes that sit directly below the root. A
    ''' chapter goes under its parent chapter, or stands alone at the top when padreVerdadero
    ''' returns 0. Any other concept goes under each chapter that contains it and, when it also
    ''' appears in non-chapter parents, under route groups for those parents. Group nodes are
    ''' created once per drawn page, recorded in capitulos or rutas_nodos, and found again by
    ''' comparing tags.
    ''' </summary>
    Public Sub AñadirConcepto(ByRef concepto As clsConcepto)
        Dim id_concepto, id_padre As Long
        Dim txt_codigo As String
        Dim concepto_padre As clsConcepto
        Dim nodo1 As TreeNode
        Dim nodo2 As TreeNode
        Dim txt_ruta As String
        Dim txt_desc_1, txt_desc_2, txt_desc_padre As String
        Dim consulta As String
        Dim myCmd As OleDbCommand
        Dim myDa As OleDbDataAdapter
        Dim myDs As DataSet
        Dim dvDescomposiciones As DataView
        Dim nodo_encontrado As Boolean
        Dim x, y As Integer
        Dim hay_aparicion As Boolean
        Dim id_aparicion As Long
        Dim numero_apariciones As Long

        id_concepto = concepto.GetDataLong("idx")
        txt_codigo = concepto.GetDataCodigo
        txt_desc_1 = concepto.GetDataTextoCorto
        If concepto.esCapitulo Then
            ' With mostrar_capitulos off, chapters are left out entirely.
            If Not mostrar_capitulos Then Exit Sub
            id_padre = pmt.Concepto(id_concepto).padreVerdadero

            If id_padre = 0 Then
                ' A top-level chapter becomes its own bold group, tagged with its id, so GoTo_Nodo
                ' reaches it through GetPrimeraRuta.
                If Not capitulos.Contains("<" & id_concepto & ">") Then
                    nodo2 = New TreeNode
                    nodo2.Text = txt_codigo & String.Concat(Space(4), txt_desc_1.PadRight(100))
                    nodo2.NodeFont = node_font1
                    nodo2.Tag = id_concepto
                    tvBusqueda.Nodes(0).Nodes.Add(nodo2)
                    capitulos = capitulos & "<" & id_concepto & ">"
                End If
            Else

                ' The parent chapter's group is labelled with the codes along its first route, as
                ' formatted by pmt.ShowCodesRoute.
                If Not capitulos.Contains("<" & id_padre & ">") Then
                    concepto_padre = pmt.Concepto(id_padre)
                    txt_ruta = pmt.GetPrimeraRuta(id_padre)
                    txt_desc_padre = concepto_padre.GetDataTextoCorto
                    nodo2 = New TreeNode
                    nodo2.Text = pmt.ShowCodesRoute(txt_ruta) & String.Concat(Space(4), txt_desc_padre.PadRight(100))
                    nodo2.NodeFont = node_font1
                    nodo2.Tag = id_padre
                    tvBusqueda.Nodes(0).Nodes.Add(nodo2)
                    capitulos = capitulos & "<" & id_padre & ">"
                End If

                nodo_encontrado = False
                y = 0

                ' The group exists under the root: it was either just created or is listed in
                ' capitulos for the current tree. Tags hold Long ids and are compared as strings.
                While Not nodo_encontrado

                    If CStr(tvBusqueda.Nodes(0).Nodes(y).Tag) = CStr(id_padre) Then
                        nodo_encontrado = True
                    Else
                        y = y + 1
                    End If
                End While

                nodo1 = tvBusqueda.Nodes(0).Nodes(y)
                nodo2 = New TreeNode
                ' The chapter itself is a dark-green leaf under its parent's group.
                nodo2.Text = txt_codigo.PadRight(6) & String.Concat(Space(4), txt_desc_1.PadRight(100))
                nodo2.ForeColor = Color.DarkGreen
                nodo2.NodeFont = node_font2
                nodo2.Tag = id_concepto
                nodo1.Nodes.Add(nodo2)
            End If

        Else

            txt_desc_2 = concepto.GetDataTextoLargo

            consulta = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & id_concepto
            myCmd = New OleDbCommand(consulta, pmt.cnn)
            myDa = New OleDbDataAdapter(myCmd)
            myDs = New DataSet
            myDa.Fill(myDs, "Descomposiciones")
            dvDescomposiciones = New DataView(myDs.Tables("Descomposiciones"))

            hay_aparicion = False

            ' In a code search the window title switches to the number of decomposition rows
            ' containing the concept, replacing the count of one that the search set.
            If buscando_codigo Then
                numero_apariciones = dvDescomposiciones.Count
                If numero_apariciones = 0 Then
                    Text = " Resultados de la búsqueda de '" & tbBusqueda.Text & "'  (0 apariciones)"
                ElseIf numero_apariciones = 1 Then
                    Text = " Resultados de la búsqueda de '" & tbBusqueda.Text & "'  (1 aparición)"
                Else
                    Text = " Resultados de la búsqueda de '" & tbBusqueda.Text & "'  (" & numero_apariciones & " apariciones)"
                End If
            End If

            For x = 0 To dvDescomposiciones.Count - 1
                id_padre = dvDescomposiciones(x)("padre")
                concepto_padre = pmt.Concepto(id_padre)
                ' Each parent row is handled by its kind. A chapter parent adds the concept as a
                ' dark-blue leaf under that chapter's group, but only when mostrar_partidas is on.
                ' Any other parent only records that an appearance exists, and id_aparicion keeps
                ' the last such parent seen.
                If concepto_padre.esCapitulo Then

                    If mostrar_partidas Then

                        If Not capitulos.Contains("<" & id_padre & ">") Then
                            concepto_padre = pmt.Concepto(id_padre)
                            txt_ruta = pmt.GetPrimeraRuta(id_padre)
                            txt_desc_padre = concepto_padre.GetDataTextoCorto
                            nodo1 = New TreeNode
                            nodo1.Text = pmt.ShowCodesRoute(txt_ruta) & String.Concat(Space(4), txt_desc_padre.PadRight(100))
                            nodo1.NodeFont = node_font1
                            nodo1.Tag = id_padre
                            y = 0
                            nodo2 = tvBusqueda.Nodes(0)
                            nodo2.Nodes.Add(nodo1)
                            capitulos = capitulos & "<" & id_padre & ">"
                        End If
                        nodo_encontrado = False
                        y = 0
                        While Not nodo_encontrado

                            If CStr(tvBusqueda.Nodes(0).Nodes(y).Tag) = CStr(id_padre) Then
                                nodo_encontrado = True
                            Else
                                y = y + 1
                            End If
                        End While
                        nodo1 = tvBusqueda.Nodes(0).Nodes(y)
                        nodo2 = New TreeNode
                        nodo2.Text = txt_codigo & String.Concat(Space(4), txt_desc_1.PadRight(100))
                        nodo2.ForeColor = Color.DarkBlue
                        nodo2.NodeFont = node_font2
                        nodo2.Tag = id_concepto
                        ' The tooltip shows the long text, which the label leaves out.
                        nodo2.ToolTipText = txt_desc_2
                        nodo1.Nodes.Add(nodo2)
                    End If
                Else
                    hay_aparicion = True
                    id_aparicion = id_padre
                End If
            Next

            ' Non-chapter parents are shown only when mostrar_descompuestos is on. With
            ' ocultar_rutas_repetidas on, and outside a code search, a single group is drawn for
            ' the first route of the last recorded parent. It is tagged with the route string, so
            ' GoTo_Nodo appends the concept id to it. Otherwise AñadirRutasConceptoDescompuesto
            ' draws every route to the concept.
            If hay_aparicion And mostrar_descompuestos Then
                If ocultar_rutas_repetidas And Not buscando_codigo Then

                    id_padre = id_aparicion
                    txt_ruta = pmt.GetPrimeraRuta(id_padre)
                    If Not rutas_nodos.Contains("<" & txt_ruta & ">") Then
                        concepto_padre = pmt.Concepto(id_padre)
                        txt_desc_padre = concepto_padre.GetDataTextoCorto
                        nodo1 = New TreeNode
                        nodo1.Text = pmt.ShowCodesRoute(txt_ruta) & String.Concat(Space(4), txt_desc_padre.PadRight(100))
                        nodo1.NodeFont = node_font1
                        nodo1.Tag = txt_ruta
                        tvBusqueda.Nodes(0).Nodes.Add(nodo1)
                        rutas_nodos = rutas_nodos & "<" & txt_ruta & ">"
                    End If

                    nodo_encontrado = False
                    y = 0
                    ' The same lookup as for chapter groups, but matched against the route string;
                    ' the group exists because it was just created or is listed in rutas_nodos.
                    While Not nodo_encontrado
                        If CStr(tvBusqueda.Nodes(0).Nodes(y).Tag) = txt_ruta Then
                            nodo_encontrado = True
                        Else
                            y = y + 1
                        End If
                    End While
                    nodo1 = tvBusqueda.Nodes(0).Nodes(y)
                    nodo2 = New TreeNode
                    nodo2.Text = txt_codigo & String.Concat(Space(4), txt_desc_1.PadRight(50))
                    nodo2.ForeColor = Color.DarkRed
                    nodo2.NodeFont = node_font2
                    nodo2.Tag = id_concepto
                    nodo2.ToolTipText = txt_desc_2
                    nodo1.Nodes.Add(nodo2)
                Else
                    AñadirRutasConceptoDescompuesto(concepto)
                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Draws a concept once under each route that leads to it. It seeds rutas with the single route
    ''' "/id/" and lets ObtenerRutas grow it into every route up through the decomposition. For each
    ''' route it takes GetLeftRoute as the group key, creates a bold group node the first time that
    ''' key is seen on this page, and adds a dark-red leaf for the concept under it.
    ''' </summary>
    Public Sub AñadirRutasConceptoDescompuesto(ByRef concepto As clsConcepto)
        Dim id_concepto, id_padre As Long
        Dim txt_codigo As String
        Dim concepto_padre As clsConcepto
        Dim nodo1 As TreeNode
        Dim nodo2 As TreeNode
        Dim ruta As String
        Dim txt_desc_1, txt_desc_2, txt_desc_padre As String
        Dim x As Integer
        Dim nodo_encontrado As Boolean


        id_concepto = concepto.GetDataLong("idx")
        txt_codigo = concepto.GetDataCodigo
        txt_desc_1 = concepto.GetDataTextoCorto
        txt_desc_2 = concepto.GetDataTextoLargo
        ' ReDim drops the previous concept's routes. ObtenerRutas needs one entry that starts with
        ' id_concepto to begin from.
        ReDim rutas(0)
        rutas(0) = "/" & id_concepto & "/"
        numero_rutas = 1

        Call ObtenerRutas(id_concepto)

        For y As Integer = 0 To numero_rutas - 1
            ruta = GetLeftRoute(rutas(y))
            If Not rutas_nodos.Contains("<" & ruta & ">") Then
                ' The group is labelled with its route codes and the short text of the concept at
                ' the route's last node.
                id_padre = CLng(GetLastNode(ruta))
                concepto_padre = pmt.Concepto(id_padre)
                txt_desc_padre = concepto_padre.GetDataTextoCorto
                nodo1 = New TreeNode
                nodo1.Text = pmt.ShowCodesRoute(ruta) & String.Concat(Space(4), txt_desc_padre.PadRight(100))
                nodo1.NodeFont = node_font1
                nodo1.Tag = ruta
                tvBusqueda.Nodes(0).Nodes.Add(nodo1)
                rutas_nodos = rutas_nodos & "<" & ruta & ">"
            End If

            nodo_encontrado = False

            x = 0

            While Not nodo_encontrado
                If CStr(tvBusqueda.Nodes(0).Nodes(x).Tag) = ruta Then
                    nodo_encontrado = True
                Else
                    x = x + 1
                End If
            End While

            nodo1 = tvBusqueda.Nodes(0).Nodes(x)
            nodo2 = New TreeNode
            nodo2.Text = txt_codigo & String.Concat(Space(4), txt_desc_1.PadRight(50))
            nodo2.ForeColor = Color.DarkRed
            nodo2.NodeFont = node_font2
            nodo2.Tag = id_concepto
            nodo2.ToolTipText = txt_desc_2
            nodo1.Nodes.Add(nodo2)

            ' DoEvents runs once per route, since a concept can have many routes.
            My.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Extends the routes in rutas upward from id_concepto through every parent in
    ''' Descomposiciones, recursing until it reaches a parent of 0 or a concept with no parent rows.
    ''' The first parent is prepended to the existing route that starts at id_concepto; each further
    ''' parent gets a new route, built from that route's earlier value and stored at numero_rutas.
    ''' For example, starting from "/7/" with parents 3 and 5, the route becomes "/3/7/", then
    ''' "/5/7/" is added, and the climb continues from 3 and from 5.
    ''' </summary>
    Private Sub ObtenerRutas(ByVal id_concepto As Long)
        Dim consulta As String
        Dim myCmd As OleDbCommand
        Dim myDa As OleDbDataAdapter
        Dim myDs As DataSet
        Dim dvPadres As DataView
        Dim nuevo_padre As Long
        Dim ruta_descendente As String
        Dim x As Integer

        consulta = "SELECT DISTINCT padre FROM Descomposiciones WHERE [hijo]=" & id_concepto
        myCmd = New OleDbCommand(consulta, pmt.cnn)
        myDa = New OleDbDataAdapter(myCmd)
        myDs = New DataSet
        myDa.Fill(myDs, "Descomposiciones")
        dvPadres = New DataView(myDs.Tables("Descomposiciones"))

        ' A concept with no parent rows ends the climb for this route and leaves it as it is.
        If dvPadres.Count = 0 Then Exit Sub '*** Es un error ***

        nuevo_padre = dvPadres(0)("padre")

        ' A first parent of 0 marks the top and stops the climb; further rows are then not
        ' examined.
        If nuevo_padre = 0 Then Exit Sub

        x = 0
        ' Finds the first route for which GetFirstNode gives id_concepto. One exists, because the
        ' caller just created or extended a route starting with it.
        Do While CLng(GetFirstNode(rutas(x))) <> id_concepto
            x = x + 1
        Loop

        ' ruta_descendente keeps the route as it was before the first parent was prepended, so
        ' each extra parent below branches from the same point.
        ruta_descendente = rutas(x)
        rutas(x) = "/" & nuevo_padre & ruta_descendente
        ObtenerRutas(nuevo_padre)
        For y As Integer = 1 To dvPadres.Count - 1
            nuevo_padre = dvPadres(y)("padre")
            ' The array grows by one slot for each extra parent, and numero_rutas follows it.
            ReDim Preserve rutas(0 To numero_rutas)
            rutas(numero_rutas) = "/" & nuevo_padre & ruta_descendente
            numero_rutas = numero_rutas + 1
            ObtenerRutas(nuevo_padre)
            My.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Folds accented Spanish vowels and ü to plain letters of the same case and turns apostrophes
    ''' into dots. Letter case is otherwise unchanged and ñ is kept. For example, "Cañería Ángulo
    ''' l'eau" becomes "Cañeria Angulo l.eau".
    ''' </summary>
    Private Function DeltaCase(ByVal texto As String) As String
        DeltaCase = texto.Replace("'", ".")
        DeltaCase = DeltaCase.Replace("Á", "A")
        DeltaCase = DeltaCase.Replace("É", "E")
        DeltaCase = DeltaCase.Replace("Í", "I")
        DeltaCase = DeltaCase.Replace("Ó", "O")
        DeltaCase = DeltaCase.Replace("Ú", "U")
        DeltaCase = DeltaCase.Replace("Ü", "U")
        DeltaCase = DeltaCase.Replace("á", "a")
        DeltaCase = DeltaCase.Replace("é", "e")
        DeltaCase = DeltaCase.Replace("í", "i")
        DeltaCase = DeltaCase.Replace("ó", "o")
        DeltaCase = DeltaCase.Replace("ú", "u")
        DeltaCase = DeltaCase.Replace("ü", "u")

    End Function

    ''' <summary>
    ''' Case-sensitive substring test where % stands for any run of characters and _ for one.
    ''' </summary>
    Private Function ContienePatron(ByVal texto As String, ByVal patron As String) As Boolean
        ' Regex.Escape leaves % and _ untouched, so they can then become .* and . in the pattern.
        ' The match is unanchored, so "hor%gon" matches anywhere in "Muro de hormigon". Singleline
        ' lets .* cross the line breaks in long texts.
        Return Regex.IsMatch(texto, Regex.Escape(patron).Replace("%", ".*").Replace("_", "."), RegexOptions.Singleline)
    End Function

    ''' <summary>
    ''' Leaves the form showing an empty result for a search with nothing to look for.
    ''' </summary>
    Private Sub SinResultados(ByVal txt_buscar As String)
        total_conceptos = 0
        tvConceptos.Nodes.Clear()
        Me.Text = " Resultados de la búsqueda de '" & txt_buscar & "'  (0 apariciones)"
        ' Enables the tree again, which the callers disabled before deciding to stop; the root
        ' node they added stays in place.
        tvBusqueda.Enabled = True
    End Sub

    ''' <summary>
    ''' Turns a result node into a budget route and hands it to GoTo_RutaPresupuesto. A tag
    ''' containing "/" is already a route. A numeric tag is a concept id; 0 is the root and is
    ''' ignored, as are ids that no longer exist.
    ''' </summary>
    Private Sub GoTo_Nodo(ByRef nodo As TreeNode)
        Dim id_concepto, id_padre As Long
        Dim concepto As clsConcepto
        Dim ruta As String

        Try

            UpdateDataSetPMT()

            If nodo.Tag.ToString.Contains("/") Then
                ruta = nodo.Tag.ToString
            Else
                id_concepto = nodo.Tag
                If id_concepto = 0 Then Exit Sub
                If Not pmt.ExisteConcepto(id_concepto) Then Exit Sub

                concepto = pmt.Concepto(id_concepto)

                ' A chapter opens at its first route. Any other concept is reached through its
                ' group node. A route-tagged group gives that route plus the id, e.g. "/1/4/" and
                ' 9 give "/1/4/9/". A chapter-tagged group gives the chapter's first route plus
                ' the id.
                If concepto.esCapitulo Then
                    ruta = pmt.GetPrimeraRuta(id_concepto)
                Else
                    If nodo.Parent.Tag.ToString.Contains("/") Then
                        ruta = nodo.Parent.Tag.ToString & id_concepto & "/"
                    Else
                        id_padre = nodo.Parent.Tag
                        ruta = pmt.GetPrimeraRuta(id_padre) & id_concepto & "/"
                    End If
                End If
            End If

            GoTo_RutaPresupuesto(ruta)

        Catch ex As Exception
            MessageBox.Show("No se pudo acceder al elemento")
            AddLog("frmSearch.Goto_Nodo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Releasing any key navigates to the selected node, so moving with the arrow keys follows the
    ''' selection through the budget. Focus then returns to this form and its tree after the
    ''' navigation call.
    ''' </summary>
    Private Sub tvBusqueda_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvBusqueda.KeyUp
        If tvBusqueda.Nodes.Count = 0 Then Exit Sub
        Call GoTo_Nodo(tvBusqueda.SelectedNode)
        Me.Focus()
        tvBusqueda.Focus()
    End Sub

    Private Sub tvBusqueda_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvBusqueda.NodeMouseClick
        ' The node is selected before navigating, so keyboard movement continues from the clicked
        ' node.
        tvBusqueda.SelectedNode = e.Node
        Call GoTo_Nodo(e.Node)
        Me.Focus()
        tvBusqueda.Focus()
    End Sub

    Private Sub btBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBuscar.Click
        BuscarTexto()

    End Sub

    Private Sub tbBusqueda_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbBusqueda.GotFocus
        ' Activates this child window whenever its search box receives focus.
        Me.Focus()
    End Sub


    Private Sub tbBusqueda_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBusqueda.KeyUp
        ' Enter does nothing when the box is empty; otherwise it goes through the button, so both
        ' paths run the same BuscarTexto.
        If e.KeyCode = Keys.Enter And tbBusqueda.Text <> "" Then
            Me.btBuscar.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree for the next page from tvConceptos, reusing the sorted list of the last
    ''' search. The registries are cleared together with the tree, so group nodes are created again
    ''' for the new page.
    ''' </summary>
    Private Sub tsbSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSiguiente.Click
        Dim txt_codigo As String
        Dim concepto_encontrado As clsConcepto
        Dim nodo As TreeNode
        Dim x As Integer

        Try
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()

            tsbAnterior.Enabled = True

            capitulos = ""
            rutas_nodos = ""

            tvBusqueda.Nodes.Clear()
            nodo = New TreeNode
            nodo.Text = pmt.nombrePMT.PadRight(100)
            nodo.NodeFont = node_font1
            nodo.Tag = 0
            tvBusqueda.Nodes.Add(nodo)
            tvBusqueda.Enabled = False

            pagina_actual = pagina_actual + 1

            ' Next is disabled on reaching the last page, and Previous was enabled above because
            ' an earlier page now exists.
            If pagina_actual = numero_paginas Then
                tsbSiguiente.Enabled = False
            End If

            tslPagina.Text = "Página " & pagina_actual & " de " & numero_paginas

            x = (pagina_actual - 1) * 10

            ' Indices run from (page - 1) * 10 up to page * 10 or total_conceptos, whichever is
            ' lower. For example, with 23 results page 3 shows indices 20 to 22.
            While x < total_conceptos And x < pagina_actual * 10

                txt_codigo = tvConceptos.Nodes(x).Text
                concepto_encontrado = pmt.Concepto(txt_codigo)

                AñadirConcepto(concepto_encontrado)

                x = x + 1
            End While

            tvBusqueda.ExpandAll()
            tvBusqueda.Sort()
            tvBusqueda.Enabled = True

            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()

            If tvBusqueda.VisibleCount < tvBusqueda.GetNodeCount(True) Then
                flpBotones.Left = Me.Width - 58
            Else
                flpBotones.Left = Me.Width - 42
            End If
        Catch ex As Exception
            AddLog("frmSearch.tsbSiguiente_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same rebuild, for the previous page. Going back makes Next available again, and reaching
    ''' page 1 disables this button.
    ''' </summary>
    Private Sub tsbAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAnterior.Click
        Dim txt_codigo As String
        Dim concepto_encontrado As clsConcepto
        Dim nodo As TreeNode
        Dim x As Integer

        Try
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()

            tsbSiguiente.Enabled = True

            capitulos = ""
            rutas_nodos = ""
            tvBusqueda.Nodes.Clear()
            nodo = New TreeNode
            nodo.Text = pmt.nombrePMT.PadRight(100)
            nodo.NodeFont = node_font1
            nodo.Tag = 0
            tvBusqueda.Nodes.Add(nodo)
            tvBusqueda.Enabled = False

            pagina_actual = pagina_actual - 1

            If pagina_actual = 1 Then
                tsbAnterior.Enabled = False
            End If

            tslPagina.Text = "Página " & pagina_actual & " de " & numero_paginas

            x = (pagina_actual - 1) * 10

            ' Reads the ten entries of the earlier page without comparing against total_conceptos.
            While x < pagina_actual * 10

                txt_codigo = tvConceptos.Nodes(x).Text
                concepto_encontrado = pmt.Concepto(txt_codigo)

                AñadirConcepto(concepto_encontrado)

                x = x + 1
            End While

            tvBusqueda.ExpandAll()
            tvBusqueda.Sort()
            tvBusqueda.Enabled = True


            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()

            If tvBusqueda.VisibleCount < tvBusqueda.GetNodeCount(True) Then
                flpBotones.Left = Me.Width - 58
            Else
                flpBotones.Left = Me.Width - 42
            End If
        Catch ex As Exception
            AddLog("frmSearch.tsbAnterior_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub tsbCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCerrar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The edit commands from the main window act only when the search box is the active control;
    ''' with any other control active they do nothing.
    ''' </summary>
    Public Sub Cortar()
        Select Case Me.ActiveControl.Name
            Case "tbBusqueda"
                tbBusqueda.Cut()
        End Select
    End Sub

    Public Sub Copiar()
        Select Case Me.ActiveControl.Name
            Case "tbBusqueda"
                tbBusqueda.Copy()
        End Select
    End Sub

    Public Sub Pegar()
        Select Case Me.ActiveControl.Name
            Case "tbBusqueda"
                tbBusqueda.Paste()
        End Select
    End Sub

End Class
