' Shows a price database as a tree and lets the user send the selected concept into the budget
' grids. Load fills only the first level (the children of concept 0). Children are added on the
' first left-click or key press on a node. Each node's Tag holds its concept id. AfterSelect
' stores that id in id_concepto_seleccionado, which the double-click, GotFocus and btInsertar1
' handlers read back. The send buttons and menus are enabled by comparing the selected concept
' with the last node of ruta_grid1 in frmGrid1. A user close only hides the form, so the loaded
' tree is kept for reuse.
Partial Public Class frmViewBase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Double-clicking the form's own surface runs the maximise toolbar button's click, so both
    ''' actions share one behaviour.
    ''' </summary>
    Private Sub frmViewBase_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        tsbMaximizar.PerformClick()
    End Sub

    ''' <summary>
    ''' The order matters. The MDI parent is set first, then the tree is filled, and the insert
    ''' buttons stay disabled until a node is selected. arbol_precios_cargado is set only if
    ''' CargarBasePrecios returned without throwing.
    ''' </summary>
    Private Sub frmViewBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.MdiParent = frmMain

            ColocarGrids()
            CargarBasePrecios()
            btInsertar1.Enabled = False
            btInsertar2.Enabled = False
            arbol_precios_cargado = True
            flpBotones.Top = 2

            wbImagenes.Navigate("")

            ColocarIconos()

            ' The form is shown explicitly at the end of Load, after the tree and icons are in
            ' place.
            Me.Show()
        Catch ex As Exception
            ' Any failure during loading closes the form and logs the message.
            Me.Close()
            AddLog("frmViewBase.Load: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Every size change re-runs ColocarCapas, so the layout follows the new size.
    ''' </summary>
    Private Sub frmViewBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ColocarCapas()
    End Sub

    ''' <summary>
    ''' Only user-initiated closes are cancelled and turned into Hide. The instance and its filled
    ''' tree survive for the next time it is shown. Other close reasons go through to FormClosed.
    ''' </summary>
    Private Sub frmViewBase_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
            ColocarGrids()
        End If
    End Sub

    Private Sub frmViewBase_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ColocarGrids()
    End Sub

    ''' <summary>
    ''' Builds only the first level of the tree, from the decomposition of concept 0. Child ids with
    ''' no existing concept are skipped silently.
    ''' </summary>
    Sub CargarBasePrecios()
        Dim codigo_corto As String
        Dim ofDatos As clsConcepto
        Dim dbOF As clsDescomposicion
        Dim id_concepto As Long
        Dim codigo_largo As String
        Dim i As Integer
        Dim nodo1 As TreeNode
        Dim fuente_1 As New Drawing.Font("Arial", 10, FontStyle.Bold)

        ' Try/Finally without Catch. The progress bar and cursor are always restored, and any
        ' exception still reaches the caller (Load's Catch).
        Try
        frmMain.Cursor = Cursors.WaitCursor
        frmMain.ActivarBarraProgreso()

        frmMain.txtInfo.Text = "Cargando base..."

        ' Drops the last four characters of nombrePMT. For example, "Precios.abc" (11 characters)
        ' becomes Substring(0, 7) = "Precios". A name shorter than four characters makes Substring
        ' throw.
        Me.Text = " Base de precios " + db_pmt.nombrePMT.Substring(0, db_pmt.nombrePMT.Length - 4)
        ' Clearing first keeps a second load from duplicating the top-level nodes.
        tvPrecios.Nodes.Clear()
        gbAdjuntos.Visible = False
        gbImagen.Visible = False

        dbOF = db_pmt.Concepto(0).Descomposicion
        For i = 0 To dbOF.numeroHijos - 1
            ' The "hijo" column of each decomposition row holds the child concept id.
            id_concepto = dbOF.data_view(i).Item("hijo")
            If db_pmt.ExisteConcepto(id_concepto) Then
                ofDatos = db_pmt.Concepto(id_concepto)
                codigo_corto = ofDatos.GetDataCodigo
                codigo_largo = ofDatos.GetDataTextoCorto

                ' Text is the code, two spaces, then the short text padded to 50. For example,
                ' "C01" and "Demoliciones" (12 characters) give "C01  Demoliciones" followed by 38
                ' spaces.
                nodo1 = New TreeNode(codigo_corto & "  " & codigo_largo.PadRight(50))
                ' The Tag is the concept id as Long. Every handler below casts it back to look up
                ' the concept in db_pmt.
                nodo1.Tag = id_concepto
                nodo1.ForeColor = Color.DarkGreen
                nodo1.NodeFont = fuente_1
                tvPrecios.Nodes.Add(nodo1)

                ' Lets the UI repaint between nodes. Other queued events can also run while the
                ' tree is only partly filled.
                My.Application.DoEvents()
            End If
        Next

        Finally
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Adds the direct children of nodo_padre from its decomposition. Each node gets its own text
    ''' layout, chosen by three cases: a child chapter, an item under a chapter, or a component
    ''' under a non-chapter parent.
    ''' </summary>
    Private Sub InsertarHijos(ByVal nodo_padre As TreeNode)
        Dim texto_cod As String
        Dim texto_longitud As String
        Dim texto_precio As String
        Dim texto_importe As String
        Dim ofConcepto As clsConcepto
        Dim ofConcepto_Padre As clsConcepto
        Dim dbOF As clsDescomposicion
        Dim id_concepto_padre As Long
        Dim id_concepto_hijo As Long
        Dim id_relacion As Long
        Dim i As Integer
        Dim cadena As String
        Dim cadena_codigo As String
        Dim unidades As String

        Dim cadena_importancia As String

        Dim nodo As TreeNode
        Dim fuente_1 As New Drawing.Font("Arial", 9, FontStyle.Bold)
        Dim fuente_2 As New Drawing.Font("Courier New", 10, FontStyle.Regular)
        Dim fuente_3 As New Drawing.Font("Courier New", 9, FontStyle.Regular)

        ' Must come first, because children are added to tvPrecios.SelectedNode at the end of the
        ' loop. Setting it also raises AfterSelect for the parent.
        tvPrecios.SelectedNode = nodo_padre
        id_concepto_padre = nodo_padre.Tag
        ofConcepto_Padre = db_pmt.Concepto(id_concepto_padre)
        texto_cod = ofConcepto_Padre.GetDataCodigo

        ' A parent whose code contains "$" gets no children at all.
        If texto_cod.Contains("$") Then
            Exit Sub
        Else
            dbOF = ofConcepto_Padre.Descomposicion
            ofConcepto_Padre = db_pmt.Concepto(id_concepto_padre)
            dbOF = ofConcepto_Padre.Descomposicion

            For i = 0 To dbOF.numeroHijos - 1
                ' The "idx" column is the relation id. It gives the clsPartida holding this
                ' parent-child link's quantity and amount, which only the component layout below
                ' uses.
                id_relacion = dbOF.data_view(i).Item("idx")
                Dim ofPartida As clsPartida = db_pmt.Partida(id_relacion)
                id_concepto_hijo = dbOF.data_view(i).Item("hijo")
                ofConcepto = db_pmt.Concepto(id_concepto_hijo)

                nodo = New TreeNode
                nodo.Tag = id_concepto_hijo
                texto_cod = ofConcepto.GetDataCodigo
                unidades = ofConcepto.GetDataUnidades
                cadena_codigo = ofConcepto.GetDataTextoCorto

                ' Child chapters show the code padded to 6 and the text padded to 50, with no
                ' price.
                If ofConcepto.esCapitulo Then
                    nodo.ForeColor = Color.DarkBlue
                    nodo.NodeFont = fuente_1

                    cadena = texto_cod.PadRight(6) & " " & cadena_codigo.PadRight(50)
                Else
                    ' Items directly under a chapter show the code (10), units (3), text (40) and
                    ' the price with two decimals right-aligned to 8. For example, price 12.5
                    ' becomes "12.50" with three leading spaces.
                    If ofConcepto_Padre.esCapitulo Then
                        nodo.ForeColor = Color.Black

                        texto_precio = Format(ofConcepto.GetDataPrecio, "0.00")
                        nodo.NodeFont = fuente_2

                        ' Codes containing "$" drop the price column.
                        If texto_cod.Contains("$") Then
                            cadena = texto_cod.PadRight(10) & " " & unidades.PadRight(3) & " " & cadena_codigo.PadRight(40)
                        Else
                            cadena = texto_cod.PadRight(10) & " " & unidades.PadRight(3) & " " & cadena_codigo.PadRight(40) & " " & texto_precio.PadLeft(8)
                        End If

                        ' The attachment colour takes precedence. Importance highlighting is
                        ' applied only when the concept has no attachments, and only the values
                        ' "Alta" and "Media" change the colours.
                        If ofConcepto.tieneAdjuntos Then
                            nodo.ForeColor = Color.DarkGreen
                        Else
                            cadena_importancia = ofConcepto.GetDataImportancia
                            If cadena_importancia = "Alta" Then
                                nodo.BackColor = Color.LightBlue
                                nodo.ForeColor = Color.Black
                            ElseIf cadena_importancia = "Media" Then
                                nodo.BackColor = Color.AliceBlue
                                nodo.ForeColor = Color.Black
                            End If
                        End If

                        ' A concept with empty units, "@" in its code and no children is shown as
                        ' three spaces plus its text. The code, units and price columns are
                        ' dropped.
                        If unidades = "" And texto_cod.Contains("@") Then
                            If ofConcepto.Descomposicion.numeroHijos = 0 Then
                                nodo.ForeColor = Color.DarkBlue
                                cadena = "   " & cadena_codigo
                            End If
                        End If
                    Else
                        ' Components under a non-chapter parent show the quantity (three
                        ' decimals), unit price and amount. Quantity and amount come from the
                        ' relation's partida fields "cant_real" and "imp_real", not from the
                        ' concept.
                        nodo.ForeColor = Color.Sienna

                        texto_longitud = Format(ofPartida.GetDataDecimal("cant_real"), "0.000")
                        texto_precio = Format(ofConcepto.GetDataPrecio, "0.00")
                        texto_importe = Format(ofPartida.GetDataDecimal("imp_real"), "0.00")
                        nodo.NodeFont = fuente_3

                        cadena = texto_cod.PadRight(10) & " " & unidades.PadRight(3) & " " & cadena_codigo.PadRight(50) & " " & texto_longitud.PadLeft(8) & " " & texto_precio.PadLeft(8) & " " & texto_importe.PadLeft(8)
                    End If
                End If

                nodo.Text = cadena

                ' Adds to the node selected at the start, which is nodo_padre.
                tvPrecios.SelectedNode.Nodes.Add(nodo)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Records the selection in id_concepto_seleccionado. It then decides what can be sent to
    ''' frmGrid1 and where, and refreshes attachments, the status bar and the parametric-price
    ''' tools.
    ''' </summary>
    Private Sub tvPrecios_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvPrecios.AfterSelect
        Dim ofDatos As clsConcepto
        Dim ofDatos_h As clsConcepto
        Dim id_concepto As Long
        Dim texto As String
        Dim cod As String
        Dim unidades As String

        Try
            id_concepto_seleccionado = e.Node.Tag
            ofDatos = db_pmt.Concepto(id_concepto_seleccionado)

            ' Sending is offered only while frmGrid1 is open. Otherwise both insert buttons and
            ' the attachments menu are disabled.
            If isOpen("frmGrid1") Then
                If ofDatos.esCapitulo Then
                    mnuOpcionesBaseEnviar.Text = "Enviar capítulo al presupuesto"

                    ' A chapter can always go to the root path "/". Elsewhere it is allowed only
                    ' if the budget concept at the end of ruta_grid1 already has subchapters. That
                    ' concept is looked up in pmt, not db_pmt.
                    If ruta_grid1 = "/" Then
                        btInsertar1.Enabled = True
                    Else
                        id_concepto = GetLastNode(ruta_grid1)
                        ofDatos_h = pmt.Concepto(id_concepto)

                        btInsertar1.Enabled = ofDatos_h.contieneSubcapitulos()
                    End If

                    mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición actual"
                    btInsertar2.Enabled = False
                Else
                    ' Unlike GotFocus, an item with the grid at "/" enables btInsertar1 here.
                    ' btInsertar1_Click then shows the root-level warning instead of inserting.
                    If ruta_grid1 = "/" Then
                        mnuOpcionesBaseEnviar.Text = "Enviar partida al presupuesto"
                        mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición actual"
                        btInsertar1.Enabled = True
                        btInsertar2.Enabled = False
                    Else
                        id_concepto = GetLastNode(ruta_grid1)
                        ofDatos_h = pmt.Concepto(id_concepto)
                        cod = ofDatos_h.GetDataCodigo

                        mnuOpcionesBaseEnviar.Text = "Enviar partida al capítulo " + cod

                        ' An item may go into a budget chapter that has no subchapters. It may go
                        ' into any chapter when permitir_mezclar is set.
                        If Not ofDatos_h.contieneSubcapitulos Or permitir_mezclar Then
                            btInsertar1.Enabled = True
                            mnuOpcionesBaseEnviarAdjuntos.Enabled = ofDatos.tieneAdjuntos

                            ' The "codigo" column of frmGrid1's current row names the
                            ' decomposition target. For example, "E01" gives "Enviar a la
                            ' descomposición de E01", while an empty code disables btInsertar2.
                            unidades = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "codigo")

                            If unidades = "" Then
                                mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición actual"
                                btInsertar2.Enabled = False
                            Else
                                mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición de " + unidades
                                btInsertar2.Enabled = True
                            End If

                            ' Leaves btInsertar2 equal to unidades <> "", the same result as the
                            ' If above.
                            btInsertar2.Enabled = (unidades <> "")
                        Else
                            mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición actual"
                            btInsertar1.Enabled = False
                            mnuOpcionesBaseEnviarAdjuntos.Enabled = False
                            btInsertar2.Enabled = False
                        End If
                    End If
                End If
            Else
                btInsertar1.Enabled = False
                btInsertar2.Enabled = False
                mnuOpcionesBaseEnviarAdjuntos.Enabled = False
            End If

            ' The menus mirror the buttons. The attachments menu ends up equal to
            ' btInsertar1.Enabled, which overrides the tieneAdjuntos values set above.
            mnuOpcionesBaseEnviar.Enabled = btInsertar1.Enabled
            mnuOpcionesBaseEnviarDP.Enabled = btInsertar2.Enabled
            mnuOpcionesBaseEnviarAdjuntos.Enabled = btInsertar1.Enabled
            mnuOpcionesBaseAbrirCarpeta.Enabled = ofDatos.tieneAdjuntos

            ' id_textolargo follows the selection, so it always refers to the same concept.
            id_textolargo = id_concepto_seleccionado
            cod = ofDatos.GetDataCodigo

            MostrarArchivosAdjuntos(id_concepto_seleccionado)

            texto = ofDatos.GetDataTextoLargo

            frmMain.ActualizarBarraEstado(cod, texto)

            ' The parametric-price button and menu are visible only for parametric concepts.
            If ofDatos.esParametrico() Then
                tsbPrecioP.Visible = True
                mnuOpcionesBaseAbrirPrecioP.Visible = True
            Else
                tsbPrecioP.Visible = False
                mnuOpcionesBaseAbrirPrecioP.Visible = False
            End If

            ColocarIconos()
        Catch ex As Exception
            AddLog("frmViewBase.tvPrecios_AfterSelect: " & ex.Message)
            MessageBox.Show("No se pudo acceder al elemento. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the send-button state for the stored selection when the tree gets focus, for
    ''' example after the grid path changed. It does not touch the status bar or attachments. It
    ''' differs from AfterSelect in two cases: a chapter disables the attachments menu, and an item
    ''' at root disables btInsertar1. A failure here closes the form.
    ''' </summary>
    Private Sub tvPrecios_GotFocus(sender As Object, e As EventArgs) Handles tvPrecios.GotFocus
        Dim unidades As String
        Dim ofDatos As clsConcepto
        Dim ofDatos_h As clsConcepto
        Dim id_concepto As Long
        Dim cod As String

        Try
            Me.Focus()

            If isOpen("frmGrid1") Then
                ' Zero is the concept whose children form the first level, so no tree node carries
                ' it. It is treated here as "nothing selected yet".
                If id_concepto_seleccionado = 0 Then
                    Exit Sub
                End If

                ofDatos = db_pmt.Concepto(id_concepto_seleccionado)

                If ofDatos.esCapitulo Then
                    mnuOpcionesBaseEnviar.Text = "Enviar capítulo al presupuesto"
                    mnuOpcionesBaseEnviarAdjuntos.Enabled = False

                    If ruta_grid1 = "/" Then
                        btInsertar1.Enabled = True
                    Else
                        id_concepto = GetLastNode(ruta_grid1)
                        ofDatos_h = pmt.Concepto(id_concepto)

                        btInsertar1.Enabled = ofDatos_h.contieneSubcapitulos()
                    End If

                    mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición actual"
                    btInsertar2.Enabled = False
                Else
                    If ruta_grid1 = "/" Then
                        mnuOpcionesBaseEnviar.Text = "Enviar partida al presupuesto"
                        mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición actual"
                        btInsertar1.Enabled = False
                        mnuOpcionesBaseEnviarAdjuntos.Enabled = False
                        btInsertar2.Enabled = False
                    Else
                        id_concepto = GetLastNode(ruta_grid1)
                        ofDatos_h = pmt.Concepto(id_concepto)
                        cod = ofDatos_h.GetDataCodigo

                        mnuOpcionesBaseEnviar.Text = "Enviar partida al capítulo " + cod

                        If Not ofDatos_h.contieneSubcapitulos Or permitir_mezclar Then
                            btInsertar1.Enabled = True
                            mnuOpcionesBaseEnviarAdjuntos.Enabled = ofDatos.tieneAdjuntos

                            unidades = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "codigo")

                            If unidades = "" Then
                                mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición actual"
                                btInsertar2.Enabled = False
                            Else
                                mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición de " + unidades
                                btInsertar2.Enabled = True
                            End If

                            btInsertar2.Enabled = (unidades <> "")
                        Else
                            mnuOpcionesBaseEnviarDP.Text = "Enviar a la descomposición actual"
                            btInsertar1.Enabled = False
                            mnuOpcionesBaseEnviarAdjuntos.Enabled = False
                            btInsertar2.Enabled = False
                        End If
                    End If
                End If
            Else
                btInsertar1.Enabled = False
                btInsertar2.Enabled = False
                mnuOpcionesBaseEnviarAdjuntos.Enabled = False
            End If
        Catch ex As Exception
            Me.Close()
            AddLog("frmViewBase.tvPrecios_GotFocus: " & ex.Message)
            MessageBox.Show("No se pudo acceder a la base de precios. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Keyboard counterpart of the left-click lazy load. Children are inserted only for a collapsed
    ''' node with no descendants. A childless concept therefore re-runs InsertarHijos on each key
    ''' press, adding nothing.
    ''' </summary>
    Private Sub tvPrecios_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvPrecios.KeyUp
        Dim ofDatos As clsConcepto
        Dim id_concepto As Long
        Dim nd As TreeNode

        Try
            nd = tvPrecios.SelectedNode
            If nd Is Nothing Then Exit Sub
            id_concepto = nd.Tag

            ofDatos = db_pmt.Concepto(id_concepto)
            ' Both the key and click handlers clear btAdjuntarOpening before acting on the node.
            btAdjuntarOpening = False

            If Not nd.IsExpanded Then
                If nd.GetNodeCount(True) = 0 Then
                    frmMain.Cursor = Cursors.WaitCursor

                    InsertarHijos(nd)

                    frmMain.Cursor = Cursors.Default

                    ofDatos = db_pmt.Concepto(id_concepto)

                    ' Only chapters are expanded automatically; other nodes get children but stay
                    ' collapsed.
                    If ofDatos.esCapitulo Then nd.Expand()
                End If
            End If
        Catch ex As Exception
            ' The cursor is reset here because InsertarHijos may have thrown while WaitCursor was
            ' set.
            frmMain.Cursor = Cursors.Default
            AddLog("frmViewBase.tvPrecios_KeyUp: " & ex.Message)
            MessageBox.Show("No se pudo acceder al elemento. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub tvPrecios_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvPrecios.NodeMouseClick
        Dim ofDatos As clsConcepto
        Dim id_concepto As Long

        Try
            ' The second click of a double-click is ignored here and left to NodeMouseDoubleClick.
            If e.Clicks > 1 Then Exit Sub

            id_concepto = e.Node.Tag
            ofDatos = db_pmt.Concepto(id_concepto)
            btAdjuntarOpening = False

            If e.Button = Windows.Forms.MouseButtons.Left Then
                If Not e.Node.IsExpanded Then
                    If e.Node.GetNodeCount(True) = 0 Then
                        frmMain.Cursor = Cursors.WaitCursor

                        InsertarHijos(e.Node)

                        frmMain.Cursor = Cursors.Default

                        ofDatos = db_pmt.Concepto(id_concepto)

                        If ofDatos.esCapitulo Then e.Node.Expand()
                    End If
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                ' A right-click does not select by itself. Selecting here raises AfterSelect, so
                ' the context menu reflects the clicked node.
                tvPrecios.SelectedNode = e.Node
            End If
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmViewBase.tvPrecios_NodeMouseClick: " & ex.Message)
            MessageBox.Show("No se pudo acceder al elemento. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Uses id_concepto_seleccionado, set by AfterSelect on the first click, rather than
    ''' e.Node.Tag. A chapter expands, a parametric concept opens frmPriceP, and any other concept
    ''' is inserted through the insert buttons.
    ''' </summary>
    Private Sub tvPrecios_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvPrecios.NodeMouseDoubleClick
        Dim ofDatos As clsConcepto

        Try
            Dim dbOF As clsConcepto = Nothing

            ofDatos = db_pmt.Concepto(id_concepto_seleccionado)

            If ofDatos.esCapitulo Then
                e.Node.Expand()
            ElseIf ofDatos.esParametrico Then
                frmPriceP.Show()
                frmPriceP.CargarPrecio(id_concepto_seleccionado, db_pmt)
            Else
                frmMain.Cursor = Cursors.WaitCursor

                e.Node.Collapse()

                If isOpen("frmGrid1") Then
                    ' A left double-click sends to the budget through btInsertar1. A right
                    ' double-click sends to the decomposition through btInsertar2, but only if
                    ' frmGrid2 is also open.
                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        btInsertar1.PerformClick()
                    ElseIf e.Button = Windows.Forms.MouseButtons.Right And isOpen("frmGrid2") Then
                        btInsertar2.PerformClick()
                    End If
                End If

                e.Node.Collapse()
                ' Brings this form back to the front after the insert.
                Me.Activate()
                frmMain.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            AddLog("frmViewBase.tvPrecios_NodeMouseDoubleClick: " & ex.Message)
            MessageBox.Show("No se pudo acceder al elemento. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Parametric concepts open frmPriceP instead of being inserted. Items are refused at the root
    ''' level. The inserted id comes from the selected node's Tag.
    ''' </summary>
    Private Sub btInsertar1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btInsertar1.Click

        Dim ofDatos As clsConcepto
        Dim confirmar_adjs As String

        Try
            ofDatos = db_pmt.Concepto(id_concepto_seleccionado)

            If ofDatos.esParametrico() Then
                frmPriceP.Show()
                frmPriceP.CargarPrecio(id_concepto_seleccionado, db_pmt)
                Exit Sub
            End If

            If Not ofDatos.esCapitulo Then
                If ruta_grid1 = "/" Then
                    MessageBox.Show("No puede introducir partidas en el nivel raíz." & vbNewLine & "Cree primero un capítulo (p.e. C01), baje de nivel e inserte la partida.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If

            If ofDatos.tieneAdjuntos() Then
                ' If the user setting is "NO" and the budget's confEnviarAA is "SI", the
                ' attachments dialog opens instead of inserting here. If the user setting is "SI",
                ' confCopiarAA is forced to "SI" for this one insert and then put back, by the
                ' Catch too when Insertar1 throws.
                If GetSetting("NORNEDOR", "CfgUser", "EnviarTodosAA", "NO") = "NO" And pmt.GetOtrosDatos("confEnviarAA", "SI") = "SI" Then
                    frmEnviarAA.Show()
                ElseIf GetSetting("NORNEDOR", "CfgUser", "EnviarTodosAA", "NO") = "SI" Then
                    confirmar_adjs = GetSetting("NORNEDOR", "CfgUser", "confCopiarAA", "SI")
                    SaveSetting("NORNEDOR", "CfgUser", "confCopiarAA", "SI")

                    Insertar1(tvPrecios.SelectedNode.Tag)

                    SaveSetting("NORNEDOR", "CfgUser", "confCopiarAA", confirmar_adjs)
                Else
                    Insertar1(tvPrecios.SelectedNode.Tag)
                End If
            Else
                Insertar1(tvPrecios.SelectedNode.Tag)
            End If
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            ' confirmar_adjs is Nothing on every path except the "SI" branch. This check keeps the
            ' Catch from writing the setting when it was never changed.
            If confirmar_adjs IsNot Nothing Then
                SaveSetting("NORNEDOR", "CfgUser", "confCopiarAA", confirmar_adjs)
            End If
            AddLog("frmViewBase.btInsertar1a_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Sends the selected node's concept to the current decomposition. With no selected node, the
    ''' Tag access throws and is logged like any other failure.
    ''' </summary>
    Private Sub btInsertar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btInsertar2.Click
        Try
            Insertar2(tvPrecios.SelectedNode.Tag)
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmViewBase.btInsertar2_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

End Class
