' Handles the budget grid's toolbar and context-menu actions: moving selected partida rows down
' one place, a timed backup, close, maximise and restore, searching for where the current code
' appears, and setting a code and style on the cc1 to cc4 cells. The move and cell-code handlers
' write both to the partida objects reached through pmt and to FlexGrid, so the model and the grid
' are edited together without a reload. The one exception is the bottom-row move, which rebuilds
' the view through ActualizarVista. Several handlers read or write shared form state such as
' col_actual, row_actual, id_linea_actual, fila_sel and ruta_grid1. Only the move handler logs and
' reports errors; the others ignore them.
Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

#Region "TOOLBAR"
    ''' <summary>
    ''' Moves each selected row down one place by swapping it with the row below, in both the
    ''' partida positions and the grid cells. Data rows start at index 2. NuevoCambio is called
    ''' before anything changes.
    ''' </summary>
    Private Sub tsbBajar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBajar.Click
        Try
            Dim i, t(), j, pos_partida_abajo, pos_partida_arriba As Integer
            Dim id_partida_subir, id_partida_bajar, id_concepto As Long
            ' These buffers hold one row's values and styles, indexed by column. Indices run to
            ' 29, so the copy loops below assume the grid has at most 30 columns.
            Dim ctmp(29) As Object
            Dim stmp(29) As C1.Win.C1FlexGrid.CellStyle
            Dim pm As clsPartida

            ' With nothing selected, the cursor row is treated as the selection, so the rest of
            ' the method always has a row to move.
            If FlexGrid.Rows.Selected.Count = 0 Then
                FlexGrid.Rows(FlexGrid.Row).Selected() = True
            End If

            ' Row Rows.Count-2 has its own branch. When it is the only selected row and is not the
            ' first data row (index above 2), its partida gets position 0 and the concept's
            ' decomposition goes through IncrementarPosiciones(0). If it is selected together with
            ' other rows, nothing moves and the method just exits.
            If FlexGrid.Rows(FlexGrid.Rows.Count - 2).Selected() Then
                If (FlexGrid.Rows.Selected.Count = 1) And (FlexGrid.Rows(FlexGrid.Rows.Count - 2).Index > 2) Then

                    id_partida_subir = FlexGrid.GetData(FlexGrid.Rows.Count - 2, "idx")

                    NuevoCambio("frmGrid1")
                    ' The root path "/" maps to concept 0; any other path uses its last node as
                    ' the concept.
                    If ruta_grid1 = "/" Then
                        id_concepto = 0
                    Else
                        id_concepto = GetLastNode(ruta_grid1)
                    End If

                    pm = pmt.Partida(id_partida_subir)
                    pm.SetDataInteger("posicion", 0)

                    With pmt.Concepto(id_concepto)
                        .Descomposicion().IncrementarPosiciones(0)
                    End With

                    ' Unlike the swap path below, this branch refreshes the grid through
                    ' ActualizarVista instead of editing cells one by one.
                    ActualizarVista(2, FlexGrid.Col)
                End If
                FlexGrid.Focus()
                Exit Sub
            End If

            NuevoCambio("frmGrid1")

            ' t records the selected row indices in ascending order, so the selection can be
            ' restored one row lower after the loop.
            ReDim t(FlexGrid.Rows.Selected.Count - 1)
            j = 0
            For i = 2 To FlexGrid.Rows.Count - 2
                If FlexGrid.Rows(i).Selected() Then
                    t(j) = i
                    j += 1
                End If
            Next

            ' The loop runs bottom-up so that adjacent selected rows move as a block. With rows 4
            ' and 5 selected, i=6 swaps rows 5 and 6 first, then i=5 swaps rows 4 and 5, leaving
            ' the content in rows 5 and 6. Going top-down would carry row 4's content two places,
            ' because the Selected flag stays with the row index and not the content.
            For i = FlexGrid.Rows.Count - 1 To 3 Step -1
                If FlexGrid.Rows(i - 1).Selected Then
                    id_partida_subir = FlexGrid.GetData(i - 1, "idx")
                    id_partida_bajar = FlexGrid.GetData(i, "idx")

                    ' An idx of 0 marks an empty row. The branches below swap two partidas, move a
                    ' partida into an empty row, or move an empty row up. When both rows are
                    ' empty, nothing changes.
                    If id_partida_subir > 0 Then
                        If id_partida_bajar > 0 Then
                            ' pos_partida_abajo takes the upper row's old position and
                            ' pos_partida_arriba the lower row's. The upper partida gains one and
                            ' the lower loses one. For example, positions 7 and 8 become 8 and 7.
                            With pmt.Partida(id_partida_subir)
                                pos_partida_abajo = .GetDataPosicion
                                .SetDataInteger("posicion", pos_partida_abajo + 1)
                            End With

                            With pmt.Partida(id_partida_bajar)
                                pos_partida_arriba = .GetDataPosicion
                                .SetDataInteger("posicion", pos_partida_arriba - 1)
                            End With

                            ' The upper row's cells from column 2 onward are saved before the row
                            ' is cleared. The upper row is then rewritten from the lower row, and
                            ' the lower row from the saved copy. Each cleared row gets idx and
                            ' posicion set again, so the grid shows position 7 for the partida
                            ' that moved up and 8 for the one that moved down.
                            For j = 2 To FlexGrid.Cols.Count - 1
                                ctmp(j) = FlexGrid.GetData(i - 1, j)
                                stmp(j) = FlexGrid.GetCellStyle(i - 1, j)
                            Next
                            FlexGrid.Rows(i - 1).Clear(C1.Win.C1FlexGrid.ClearFlags.All)
                            FlexGrid.SetData(i - 1, "idx", id_partida_bajar)
                            FlexGrid.SetData(i - 1, "posicion", pos_partida_abajo)
                            For j = 2 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i - 1, j, FlexGrid.GetData(i, j))
                                FlexGrid.SetCellStyle(i - 1, j, FlexGrid.GetCellStyle(i, j))
                            Next
                            FlexGrid.Rows(i).Clear(C1.Win.C1FlexGrid.ClearFlags.All)
                            FlexGrid.SetData(i, "idx", id_partida_subir)
                            FlexGrid.SetData(i, "posicion", pos_partida_arriba)
                            For j = 2 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i, j, ctmp(j))
                                FlexGrid.SetCellStyle(i, j, stmp(j))
                            Next
                        Else
                            ' When the upper row moves into an empty row, only the upper partida's
                            ' position changes, by +1. The vacated row keeps idx 0 and the old
                            ' position, so the two grid rows show old and old+1.
                            With pmt.Partida(id_partida_subir)
                                pos_partida_abajo = .GetDataPosicion
                                .SetDataInteger("posicion", pos_partida_abajo + 1)
                            End With
                            FlexGrid.Rows(i).Clear(C1.Win.C1FlexGrid.ClearFlags.All)
                            FlexGrid.SetData(i, "idx", id_partida_subir)
                            FlexGrid.SetData(i, "posicion", pos_partida_abajo + 1)
                            For j = 2 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i, j, FlexGrid.GetData(i - 1, j))
                                FlexGrid.SetCellStyle(i, j, FlexGrid.GetCellStyle(i - 1, j))
                            Next
                            FlexGrid.Rows(i - 1).Clear(C1.Win.C1FlexGrid.ClearFlags.All)
                            FlexGrid.SetData(i - 1, "idx", 0)
                            FlexGrid.SetData(i - 1, "posicion", pos_partida_abajo)
                        End If
                    Else
                        ' Mirror case: the partida below moves up one position into the empty row.
                        ' Row i becomes empty with idx 0 and that partida's old position.
                        If id_partida_bajar > 0 Then
                            With pmt.Partida(id_partida_bajar)
                                pos_partida_arriba = .GetDataPosicion
                                .SetDataInteger("posicion", pos_partida_arriba - 1)
                            End With
                            FlexGrid.Rows(i - 1).Clear(C1.Win.C1FlexGrid.ClearFlags.All)
                            FlexGrid.SetData(i - 1, "idx", id_partida_bajar)
                            FlexGrid.SetData(i - 1, "posicion", pos_partida_arriba - 1)
                            For j = 2 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i - 1, j, FlexGrid.GetData(i, j))
                                FlexGrid.SetCellStyle(i - 1, j, FlexGrid.GetCellStyle(i, j))
                            Next

                            FlexGrid.Rows(i).Clear(C1.Win.C1FlexGrid.ClearFlags.All)
                            FlexGrid.SetData(i, "idx", 0)
                            FlexGrid.SetData(i, "posicion", pos_partida_arriba)
                        Else
                        End If
                    End If
                    ' Every row that moves is deselected here and then reselected at its new index
                    ' after the loop.
                    FlexGrid.Rows(i - 1).Selected = False
                End If
            Next
            ' fila_sel becomes the new index of the topmost moved row; for example, selected rows
            ' 4 and 5 give 5.
            fila_sel = t(0) + 1
            FlexGrid.Row = FlexGrid.Row + 1
            For j = 0 To t.Count - 1
                FlexGrid.Rows(t(j) + 1).Selected = True
            Next
        Catch ex As Exception
            ' Any failure during the move is logged with the handler name and reported to the
            ' user. Changes made before the failure stay in place.
            AddLog("frmGrid1.tsbBajar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub tmrBackup_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrBackup.Tick
        Try
            ' The timer is stopped before the backup runs, so the tick does not repeat unless
            ' something starts the timer again. Any exception from the backup is ignored.
            tmrBackup.Stop()
            BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, True)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tsbCerrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCerrar.Click
        ' Closing goes through the main form's File Close item, so it follows the same path as
        ' choosing that menu command.
        frmMain.mnuFileClose.PerformClick()
    End Sub

    Private Sub tsbMaximizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMaximizar.Click
        Dim h As Integer

        ' The form fills the working area of the screen that holds frmMain, less 4 pixels in
        ' width. It is also shorter by 110 pixels when windows_vista is set and by 114 otherwise.
        ' For example, a 1920x1040 working area gives 1916x930 or 1916x926, placed at 0,0.
        Dim w As Integer = Screen.GetWorkingArea(frmMain).Width - 4
        If windows_vista Then
            h = Screen.GetWorkingArea(frmMain).Height - 110
        Else
            h = Screen.GetWorkingArea(frmMain).Height - 114
        End If

        BringToFront()

        Me.Top = 0

        Me.Left = 0

        Me.Width = w

        Me.Height = h

        ' Swapping the two buttons' visibility lets tsbRestaurar undo the enlargement.
        Me.tsbMaximizar.Visible = False
        Me.tsbRestaurar.Visible = True
        ' DoEvents processes pending messages so the new size is painted before the handler
        ' returns.
        My.Application.DoEvents()
    End Sub

    Private Sub tsbRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRestaurar.Click
        tsbMaximizar.Visible = True
        tsbRestaurar.Visible = False
        ' The previous bounds are not stored anywhere; ColocarGrids sets the placement again after
        ' the buttons are swapped back.
        ColocarGrids()
        My.Application.DoEvents()
    End Sub

    Private Sub mnuOpcionesRejillaBuscarAps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaBuscarAps.Click
        ' busqueda_activada is set, and frmViewBase, frmGridM and frmGridC are closed if open,
        ' before frmSearch is shown. ColocarGrids then runs with the search form already showing.
        busqueda_activada = True
        If isOpen("frmViewBase") Then
            frmViewBase.Close()
        End If
        If isOpen("frmGridM") Then
            frmGridM.Close()
        End If
        If isOpen("frmGridC") Then
            frmGridC.Close()
        End If

        frmSearch.Show()

        ColocarGrids()

        ' The displayed codigo of the cursor row is put into the search box before
        ' BuscarAparicionesConcepto runs. The result tree is then expanded and focused.
        frmSearch.tbBusqueda.Text = FlexGrid.GetDataDisplay(FlexGrid.Row, "codigo")
        frmSearch.BuscarAparicionesConcepto()
        frmSearch.tvBusqueda.ExpandAll()

        frmSearch.Focus()
        frmSearch.tvBusqueda.Focus()
    End Sub
#End Region

#Region "CONTEXTUAL MENU"
    ''' <summary>
    ''' For each row in the selection range, writes code 0 into the partida's cg field matching the
    ''' current column and gives that cell CustomStyle13. The handlers below follow the same steps
    ''' and differ only in the code (1 to 4) and the style (CustomStyle14 to 17).
    ''' </summary>
    Private Sub tsmBlanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmBlanco.Click
        Try
            Dim c, cg As String
            Dim col As Integer
            Dim fila As Integer
            Dim p As clsPartida

            cg = ""

            For fila = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                ' id_linea_actual is a shared field and keeps the last row's idx after the loop.
                ' Rows whose idx is 0 are skipped.
                id_linea_actual = FlexGrid.GetData(fila, "idx")
                ' The column comes from col_actual, not from the selection. Columns cc1 to cc4 map
                ' to cg1 to cg4; with any other column the row is skipped.
                c = FlexGrid.Cols(col_actual).Name

                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case c
                        Case "cc1"
                            cg = "cg1"
                            col = FlexGrid.Cols.Item("cc1").Index
                        Case "cc2"
                            cg = "cg2"
                            col = FlexGrid.Cols.Item("cc2").Index
                        Case "cc3"
                            cg = "cg3"
                            col = FlexGrid.Cols.Item("cc3").Index
                        Case "cc4"
                            cg = "cg4"
                            col = FlexGrid.Cols.Item("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    ' For example, with col_actual on cc2 and selection rows 4 to 6 where row 5 is
                    ' empty, rows 4 and 6 get cg2 = 0 and CustomStyle13 in their cc2 cell.
                    p.SetDataInteger(cg, 0)
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle13")
                End If
            Next
            ' After the loop, the Home key is sent to the focused control, row_actual is
            ' deselected and the grid is repainted. Exceptions are ignored, so a failure partway
            ' leaves the earlier rows already changed.
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False

            FlexGrid.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same steps as tsmBlanco_Click, but writes code 1 and CustomStyle14 to the cc column under
    ''' col_actual.
    ''' </summary>
    Private Sub tsmAmarillo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmAmarillo.Click
        Try
            Dim c, cg As String
            Dim col As Integer
            Dim fila As Integer
            Dim p As clsPartida

            cg = ""

            For fila = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                id_linea_actual = FlexGrid.GetData(fila, "idx")
                c = FlexGrid.Cols(col_actual).Name

                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case c
                        Case "cc1"
                            cg = "cg1"
                            col = FlexGrid.Cols.Item("cc1").Index
                        Case "cc2"
                            cg = "cg2"
                            col = FlexGrid.Cols.Item("cc2").Index
                        Case "cc3"
                            cg = "cg3"
                            col = FlexGrid.Cols.Item("cc3").Index
                        Case "cc4"
                            cg = "cg4"
                            col = FlexGrid.Cols.Item("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    ' For example, col_actual on cc4 sets cg4 = 1 on each non-empty selected row
                    ' and styles its cc4 cell.
                    p.SetDataInteger(cg, 1)
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle14")
                End If
            Next
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False

            FlexGrid.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same steps as tsmBlanco_Click, but writes code 2 and CustomStyle15 to the cc column under
    ''' col_actual.
    ''' </summary>
    Private Sub tsmNaranja_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmNaranja.Click
        Try
            Dim c, cg As String
            Dim col As Integer
            Dim fila As Integer
            Dim p As clsPartida

            cg = ""

            For fila = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                id_linea_actual = FlexGrid.GetData(fila, "idx")
                c = FlexGrid.Cols(col_actual).Name

                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case c
                        Case "cc1"
                            cg = "cg1"
                            col = FlexGrid.Cols.Item("cc1").Index
                        Case "cc2"
                            cg = "cg2"
                            col = FlexGrid.Cols.Item("cc2").Index
                        Case "cc3"
                            cg = "cg3"
                            col = FlexGrid.Cols.Item("cc3").Index
                        Case "cc4"
                            cg = "cg4"
                            col = FlexGrid.Cols.Item("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    p.SetDataInteger(cg, 2)
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle15")
                End If
            Next
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False

            FlexGrid.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same steps as tsmBlanco_Click, but writes code 3 and CustomStyle16 to the cc column under
    ''' col_actual.
    ''' </summary>
    Private Sub tsmRosa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmRosa.Click
        Try
            Dim c, cg As String
            Dim col As Integer
            Dim fila As Integer
            Dim p As clsPartida

            cg = ""

            For fila = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                id_linea_actual = FlexGrid.GetData(fila, "idx")
                c = FlexGrid.Cols(col_actual).Name

                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case c
                        Case "cc1"
                            cg = "cg1"
                            col = FlexGrid.Cols.Item("cc1").Index
                        Case "cc2"
                            cg = "cg2"
                            col = FlexGrid.Cols.Item("cc2").Index
                        Case "cc3"
                            cg = "cg3"
                            col = FlexGrid.Cols.Item("cc3").Index
                        Case "cc4"
                            cg = "cg4"
                            col = FlexGrid.Cols.Item("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    p.SetDataInteger(cg, 3)
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle16")
                End If
            Next
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False

            FlexGrid.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same steps as tsmBlanco_Click, but writes code 4 and CustomStyle17 to the cc column under
    ''' col_actual.
    ''' </summary>
    Private Sub tsmRojo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmRojo.Click
        Try
            Dim c, cg As String
            Dim col As Integer
            Dim fila As Integer
            Dim p As clsPartida

            cg = ""

            For fila = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                id_linea_actual = FlexGrid.GetData(fila, "idx")
                ' When col_actual is not one of cc1 to cc4, every row is skipped, yet Home is
                ' still sent, row_actual deselected and the grid refreshed.
                c = FlexGrid.Cols(col_actual).Name

                If id_linea_actual > 0 Then
                    p = pmt.Partida(id_linea_actual)

                    Select Case c
                        Case "cc1"
                            cg = "cg1"
                            col = FlexGrid.Cols.Item("cc1").Index
                        Case "cc2"
                            cg = "cg2"
                            col = FlexGrid.Cols.Item("cc2").Index
                        Case "cc3"
                            cg = "cg3"
                            col = FlexGrid.Cols.Item("cc3").Index
                        Case "cc4"
                            cg = "cg4"
                            col = FlexGrid.Cols.Item("cc4").Index
                        Case Else
                            Continue For
                    End Select
                    p.SetDataInteger(cg, 4)
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle17")
                End If
            Next
            SendKeys.Send("{Home}")
            FlexGrid.Rows(row_actual).Selected = False

            FlexGrid.Refresh()
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
