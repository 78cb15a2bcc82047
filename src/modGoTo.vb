''' <summary>
''' Moves the budget grids to a chosen concept and keeps a history of those jumps. Routes are
''' slash-delimited strings of concept idx values. GoTo_RutaPresupuesto walks one, putting the
''' leading chapters and their positions into ruta_grid1 and ruta_pos1 and what lies below them into
''' ruta_grid2 and ruta_pos2, then refreshes frmGrid1 and, when needed, frmGrid2. Goto_Codigo turns
''' a code into such a route and adds the jump to the history menu. GuardarHistoricoGoto and
''' RecuperarHistoricoGoto store that menu in the budget's extra data and rebuild it in the same
''' order.
''' </summary>
Module modGoTo

    Public Sub GoTo_Inicio()

        ' Already at the root route, so there is nothing to reload.
        If ruta_grid1 = "/" Then Exit Sub

        ' UpdateDataSetPMT runs before the routes are reset, while the current view is still in
        ' place.
        UpdateDataSetPMT()

        ruta_grid1 = "/"
        ruta_pos1 = "/"

        frmGridM.Close()
        frmGridC.Close()
        frmGrid2.Close()

        frmGrid1.ActualizarVista(2, 0)

    End Sub

    Public Sub Goto_Codigo(ByVal codigo As String)

        Dim concepto As clsConcepto
        Dim id_concepto As Long
        Dim ruta_elegida As String

        ' An empty code returns silently; an unknown one shows a warning and returns before any
        ' data is touched.
        If codigo = "" Then Exit Sub

        If pmt.ExisteConcepto(codigo) = False Then
            MessageBox.Show("No existe ningún concepto con el código " & _
                            codigo, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        UpdateDataSetPMT()
        ClearDataSetPMT()

        concepto = pmt.Concepto(codigo)
        id_concepto = concepto.GetDataLong("idx")

        ' Price databases pick the route through GetRutaConceptoBase, which also takes the code;
        ' other budgets take the first route found for the concept.
        If pmt.esBasePrecios = True Then
            ruta_elegida = pmt.GetRutaConceptoBase(id_concepto, codigo)
        Else
            ruta_elegida = pmt.GetPrimeraRuta(id_concepto)
        End If

        GoTo_RutaPresupuesto(ruta_elegida)

        AñadirNodoGoto(id_concepto)

        ' After navigation the concept is fetched again by idx; for a chapter the grid goes down
        ' one level so its contents are shown.
        concepto = pmt.Concepto(id_concepto)
        If concepto.esCapitulo = True Then
            frmGrid1.BajarNivel()
        End If

    End Sub

    Public Sub GoTo_RutaPresupuesto(ByVal ruta_concepto As String)

        Dim pos1, pos2 As Integer
        Dim idx, padre_partida_ext As Long
        Dim cmd As OleDb.OleDbCommand
        Dim concepto_actual As clsConcepto
        Dim ruta_hoja As String
        Dim sql As String
        Dim ruta_grid2_izq As String
        Dim ruta_pos2_izq As String

        ' Si hay FRMGRIDM o FRMGRIDC o FRMGRID2 activo cerrarlo
        If isOpen("frmGridM") = True Then frmGridM.Close()
        If isOpen("frmGridC") = True Then frmGridC.Close()
        If isOpen("frmGrid2") = True Then frmGrid2.Close()

        ruta_hoja = ruta_concepto
        padre_partida_ext = 0

        ruta_grid1 = "/"
        ruta_pos1 = "/"
        ruta_grid2 = ruta_concepto

        ' Consumes the route from the left while the leading node is a chapter, looking up each
        ' chapter's position under the previous one, starting from parent 0. For "/3/7/20/" with
        ' chapters 3 and 7, ruta_grid1 ends as "/3/7/" and ruta_grid2 as "/20/".
        Do Until ruta_hoja = "/"

            ' Obtener el Primer nodo de la ruta_hoja, que será el concepto actual
            idx = GetFirstNode(ruta_hoja)
            concepto_actual = pmt.Concepto(idx)

            If pmt.Concepto(idx).esCapitulo = True Then

                ' Obtenemos su posición en el padre correspondiente
                sql = "SELECT posicion FROM Descomposiciones WHERE [padre]=" & _
                            padre_partida_ext & " AND [hijo]=" & idx

                cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
                ' CInt of a missing row (Nothing) is 0, so a node not linked under the expected
                ' parent aborts here just like a stored position of 0.
                pos1 = CInt(cmd.ExecuteScalar())

                If pos1 = 0 Then
                    MessageBox.Show("Error: no se pudo encontrar la ruta del concepto a mostrar.", _
                                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ruta_grid1 = ruta_grid1 & idx & "/"
                ruta_pos1 = ruta_pos1 & pos1 & "/"

                ruta_grid2 = GetRightRoute(ruta_hoja)
                ruta_hoja = ruta_grid2
                padre_partida_ext = idx

            Else
                ' The first non-chapter ends the walk; ruta_grid2 then holds the route starting at
                ' it, or the whole route if the first node is not a chapter.
                ruta_hoja = "/"
            End If
        Loop

        If ruta_grid2 = "/" Then
            ' Si aquí llego significa que no cuelga de una partida externa
            ' es decir, que es un concepto base o un concepto principal presupuesto

            pos1 = CInt(GetLastNode(ruta_pos1)) + 1
            ruta_grid1 = GetLeftRoute(ruta_grid1)
            ruta_pos1 = GetLeftRoute(ruta_pos1)

            frmGrid1.ActualizarVista(pos1)
            frmGrid1.FlexGrid.Focus()

        Else
            ' When GetProfRoute reports 2 for the remainder, only frmGrid1 is used: the
            ' remainder's first node is selected there, one past its position, and the second
            ' grid's routes are cleared.
            If GetProfRoute(ruta_grid2) = 2 Then

                idx = GetFirstNode(ruta_grid2)

                ' Obtenemos su posición en el padre correspondiente
                sql = "SELECT posicion FROM Descomposiciones WHERE [padre]=" & _
                            padre_partida_ext & " AND [hijo]=" & idx

                cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
                pos1 = CInt(cmd.ExecuteScalar())

                If pos1 = 0 Then
                    MessageBox.Show("Error: no se pudo encontrar la ruta del concepto a mostrar.", _
                                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                If isOpen("frmGrid2") = True Then frmGrid2.Close()

                pos1 = pos1 + 1
                frmGrid1.ActualizarVista(pos1)
                ruta_grid2 = "/"
                ruta_pos2 = "/"
                frmGrid1.FlexGrid.Focus()

            Else

                ruta_hoja = ruta_grid2
                ruta_grid2 = "/"
                ruta_pos2 = "/"

                Do Until ruta_hoja = "/"

                    ' Obtener el Primer nodo de la ruta_hoja, que será el concepto actual
                    idx = GetFirstNode(ruta_hoja)

                    ' Obtenemos su posición en el padre correspondiente
                    sql = "SELECT posicion FROM Descomposiciones WHERE [padre]=" & _
                                padre_partida_ext & " AND [hijo]=" & idx

                    cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
                    pos1 = CInt(cmd.ExecuteScalar())

                    If pos1 = 0 Then
                        MessageBox.Show("Error: no se pudo encontrar la ruta del concepto a mostrar.", _
                                        "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                    ruta_grid2 = ruta_grid2 & idx & "/"
                    ruta_pos2 = ruta_pos2 & pos1 & "/"

                    ruta_hoja = GetRightRoute(ruta_hoja)
                    padre_partida_ext = idx

                Loop

                ' The first stored position selects the frmGrid1 row and the last the frmGrid2
                ' row, each plus one; positions "/4/9/" give rows 5 and 10. The shortened routes
                ' are set before frmGrid2 is shown and refreshed.
                pos1 = CInt(GetFirstNode(ruta_pos2)) + 1
                pos2 = CInt(GetLastNode(ruta_pos2)) + 1
                ruta_grid2_izq = GetLeftRoute(ruta_grid2)
                ruta_pos2_izq = GetLeftRoute(ruta_pos2)
                frmGrid1.ActualizarVista(pos1)
                ruta_grid2 = ruta_grid2_izq
                ruta_pos2 = ruta_pos2_izq
                frmGrid2.Show()
                ColocarGrids()
                frmGrid2.ActualizarVista(pos2)
                frmGrid2.FlexGrid.Focus()

            End If
        End If

        ColocarGrids()

    End Sub

    Public Sub GuardarHistoricoGoto()

        Dim nodo_goto As String
        Dim historia_goto As String = "/"
        Dim i As Integer = 0

        ' Saves at most ten items and stops before the last drop-down item. Prepending reverses
        ' the order: items A, B give "/B/A/", which RecuperarHistoricoGoto restores to A, B by
        ' inserting each at the top.
        Do While i < 10 And i < frmMain.mnuEditGoToHistory.DropDownItems.Count - 1

            nodo_goto = frmMain.mnuEditGoToHistory.DropDownItems(i).Text
            historia_goto = "/" & nodo_goto & historia_goto

            i = i + 1
        Loop

        pmt.SetOtrosDatos("historicoGoto", historia_goto)

    End Sub

    Public Sub RecuperarHistoricoGoto()

        Dim historia_goto, ruta_goto As String
        Dim cpt As clsConcepto
        Dim id_concepto As Long
        Dim mnu As ToolStripMenuItem

        historia_goto = pmt.GetOtrosDatos("historicoGoto", "/")

        ' An empty stored value ends here and the "/" default yields no items; codes no longer in
        ' the budget are skipped.
        If historia_goto = "" Then Exit Sub

        Do Until historia_goto = "/"

            mnu = New ToolStripMenuItem
            ruta_goto = GetFirstNode(historia_goto)

            If pmt.ExisteConcepto(ruta_goto) = True Then
                cpt = pmt.Concepto(ruta_goto)
                id_concepto = cpt.GetDataLong("idx")
                mnu.Tag = id_concepto
                mnu.Text = ruta_goto
                mnu.Visible = True
                frmMain.mnuEditGoToHistory.DropDownItems.Insert(0, mnu)
            End If

            historia_goto = GetRightRoute(historia_goto)

        Loop

    End Sub

    Public Sub AñadirNodoGoto(ByVal id_concepto As Long)

        Dim flag_encontrado As Boolean = False
        Dim i As Integer
        Dim mnu_id As Long
        Dim mnu As ToolStripMenuItem

        i = 0
        ' Search by the idx in each Tag stops at the first match, so a concept already listed is
        ' not added twice.
        Do Until flag_encontrado = True Or i >= frmMain.mnuEditGoToHistory.DropDownItems.Count
            mnu_id = frmMain.mnuEditGoToHistory.DropDownItems(i).Tag
            flag_encontrado = (mnu_id = id_concepto)
            i = i + 1
        Loop

        If flag_encontrado = False Then

            mnu = New ToolStripMenuItem
            mnu.Tag = id_concepto
            mnu.Text = pmt.Concepto(id_concepto).GetDataCodigo
            mnu.Visible = True
            ' New entries go to the top, showing the concept's code while the Tag keeps its idx.
            frmMain.mnuEditGoToHistory.DropDownItems.Insert(0, mnu)

        End If

    End Sub

End Module
