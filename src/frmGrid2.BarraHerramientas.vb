' Moves the selected decomposition rows of the second grid up or down from the toolbar, closes the
' form, fits the grid width and highlights prediction-list items under the mouse. Each grid row
' finds its clsPartida through its hidden 'idx' cell. A move renumbers that record's 'posicion'
' and copies the same change into the grid cells, then writes the 'Descomposiciones' data set and
' clears it. Every move that changes data first calls modUndo.NuevoCambio("frmGrid2"). When a row
' wraps from one end to the other, or a percentage concept moves, the parent concept is repriced.
' That parent is the last node of ruta_grid2. The budget, frmGrid1 and this view are then
' refreshed.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True when a mouse button goes down on lbPredict; these handlers only set it and never
    ''' reset it.
    ''' </summary>
    Private seleccionando_codigo As Boolean

    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    ''' <summary>
    ''' Moves every selected data row one place up. Data rows start at grid row 2. The last data row
    ''' is Rows.Count - 2, and the final grid row is never moved here. A row with 'idx' 0 is a blank
    ''' line with no clsPartida; it takes part in swaps as a gap.
    ''' </summary>
    Private Sub tsbSubir_Click(sender As Object, e As EventArgs) Handles tsbSubir.Click
        Dim hayPorcentaje As Boolean
        Dim col As Integer
        Dim conceptoActual, conceptoAnterior, conceptoPadre As clsConcepto
        Dim fila As Integer
        Dim seleccion As String
        Dim hijoActual, hijoAnterior, idxActual, idxAnterior, idxPadre As Long
        Dim partidaActual, partidaAnterior As clsPartida
        Dim posActual, posAnterior, filaSuperior, ultimaFila As Integer
        Try
            ' Scratch space for one row's cells from column 4 on while two rows swap. It has slots
            ' 0 to 25, so this relies on the grid having at most 26 columns.
            Dim datos(25) As Object
            hayPorcentaje = False
            Me.Focus()
            ' With nothing selected, the cursor row counts as the selection.
            If FlexGrid.Rows.Selected.Count = 0 Then FlexGrid.Rows(FlexGrid.Row).Selected = True
            ' The first data row cannot move up, so selecting it turns the command into a
            ' wrap-around or into nothing.
            If FlexGrid.Rows(2).Selected Then
                ultimaFila = FlexGrid.Rows.Count - 2
                ' The wrap happens only when row 2 is the sole selection and there are at least
                ' two data rows. With several rows selected, the method just refocuses the grid
                ' and leaves.
                If FlexGrid.Rows.Selected.Count = 1 And FlexGrid.Rows(ultimaFila).Index > 2 Then
                    idxActual = CLng(FlexGrid.GetData(2, "idx"))
                    modUndo.NuevoCambio("frmGrid2")
                    idxPadre = CLng(modTools.GetLastNode(modVarTypes.ruta_grid2))
                    partidaActual = modVarTypes.pmt.Partida(idxActual)
                    ' Example with data rows 2 to 5 (ultimaFila = 5): the first item gets posicion
                    ' 5, and DecrementarPosiciones(0) is then applied to the parent's
                    ' decomposition. The view is rebuilt on row 5, where the item ends up
                    ' selected.
                    partidaActual.SetDataInteger("posicion", ultimaFila)
                    conceptoPadre = modVarTypes.pmt.Concepto(idxPadre)
                    conceptoPadre.Descomposicion().DecrementarPosiciones(0)
                    ActualizarVista(ultimaFila, FlexGrid.Col)
                    conceptoPadre.ActualizarPrecio()
                    conceptoPadre.SetDataBoolean("esNuevo", True)
                    modVarTypes.pmt.ActualizarPresupuesto()
                    My.Forms.frmGrid1.ActualizarPartidaActiva()
                    ' The view is rebuilt a second time, after the reprice and the budget refresh,
                    ' this time at column 0.
                    ActualizarVista(ultimaFila, 0)
                    Me.Focus()
                    FlexGrid.Focus()
                    FlexGrid.Rows(ultimaFila).Selected = True
                End If
                FlexGrid.Focus()
                Exit Sub
            End If
            modUndo.NuevoCambio("frmGrid2")
            ' Scans top to bottom from row 3 and swaps each selected row with the one above.
            ' Because the row just vacated is left unselected, a block of adjacent selected rows
            ' moves up together. Example: with rows 3 and 4 selected, row 3 goes to 2, then row 4
            ' goes to the row 3 just vacated.
            fila = 3
            Do While fila < FlexGrid.Rows.Count - 1
                If FlexGrid.Rows(fila).Selected Then
                    idxAnterior = CLng(FlexGrid.GetData(fila - 1, "idx"))
                    idxActual = CLng(FlexGrid.GetData(fila, "idx"))
                    ' idx > 0 marks a row bound to a clsPartida. A blank line (0) has no record to
                    ' renumber.
                    If idxAnterior > 0 Then
                        If idxActual > 0 Then
                            ' Both rows hold items, so their positions trade by +1 and -1; for
                            ' example, posAnterior 4 and posActual 5 become 5 and 4. Each row is
                            ' cleared, then refilled with 'idx', 'posicion' and the cells from
                            ' column 4 on, which cross over through datos.
                            partidaAnterior = modVarTypes.pmt.Partida(idxAnterior)
                            hijoAnterior = partidaAnterior.GetDataLong("hijo")
                            conceptoAnterior = modVarTypes.pmt.Concepto(hijoAnterior)
                            posAnterior = partidaAnterior.GetDataPosicion()
                            partidaAnterior.SetDataInteger("posicion", posAnterior + 1)
                            partidaActual = modVarTypes.pmt.Partida(idxActual)
                            hijoActual = partidaActual.GetDataLong("hijo")
                            conceptoActual = modVarTypes.pmt.Concepto(hijoActual)
                            posActual = partidaActual.GetDataPosicion()
                            partidaActual.SetDataInteger("posicion", posActual - 1)
                            ' Any percentage concept in the swap triggers the parent reprice after
                            ' the loop.
                            If conceptoAnterior.esPorcentaje() Or conceptoActual.esPorcentaje() Then hayPorcentaje = True
                            For col = 4 To FlexGrid.Cols.Count - 1
                                datos(col) = FlexGrid.GetData(fila - 1, col)
                            Next
                            FlexGrid.Rows(fila - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila - 1, "idx", idxActual)
                            ' The upper row keeps the upper position number. This equals the moved
                            ' item's new posicion when the two items were consecutive.
                            FlexGrid.SetData(fila - 1, "posicion", posAnterior)
                            For col = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(fila - 1, col, FlexGrid.GetData(fila, col))
                            Next
                            FlexGrid.Rows(fila).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila, "idx", idxAnterior)
                            FlexGrid.SetData(fila, "posicion", posActual)
                            For col = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(fila, col, datos(col))
                            Next
                        Else
                            ' Only the upper row holds an item. It drops into the blank row, and
                            ' the blank takes its place with idx 0 and the old position number.
                            partidaAnterior = modVarTypes.pmt.Partida(idxAnterior)
                            hijoAnterior = partidaAnterior.GetDataLong("hijo")
                            conceptoAnterior = modVarTypes.pmt.Concepto(hijoAnterior)
                            posAnterior = partidaAnterior.GetDataPosicion()
                            partidaAnterior.SetDataInteger("posicion", posAnterior + 1)
                            If conceptoAnterior.esPorcentaje() Then hayPorcentaje = True
                            FlexGrid.Rows(fila).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila, "idx", idxAnterior)
                            FlexGrid.SetData(fila, "posicion", posAnterior + 1)
                            For col = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(fila, col, FlexGrid.GetData(fila - 1, col))
                            Next
                            FlexGrid.Rows(fila - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila - 1, "idx", 0)
                            FlexGrid.SetData(fila - 1, "posicion", posAnterior)
                        End If
                    Else
                        ' Only the lower row holds an item. It rises over the blank, which moves
                        ' down to fila keeping the item's old position number.
                        If idxActual > 0 Then
                            partidaActual = modVarTypes.pmt.Partida(idxActual)
                            hijoActual = partidaActual.GetDataLong("hijo")
                            conceptoActual = modVarTypes.pmt.Concepto(hijoActual)
                            posActual = partidaActual.GetDataPosicion()
                            partidaActual.SetDataInteger("posicion", posActual - 1)
                            If conceptoActual.esPorcentaje() Then hayPorcentaje = True
                            FlexGrid.Rows(fila - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila - 1, "idx", idxActual)
                            FlexGrid.SetData(fila - 1, "posicion", posActual - 1)
                            For col = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(fila - 1, col, FlexGrid.GetData(fila, col))
                            Next
                            FlexGrid.Rows(fila).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila, "idx", 0)
                            FlexGrid.SetData(fila, "posicion", posActual)
                        Else
                        End If
                    End If
                    ' The selection follows the moved row, so a second click keeps moving the same
                    ' rows.
                    FlexGrid.Rows(fila - 1).Selected = True
                    FlexGrid.Rows(fila).Selected = False
                End If
                fila += 1
            Loop
            ' New positions are written through UpdateDataSet before ClearDataSet is called on the
            ' same set.
            modVarTypes.pmt.UpdateDataSet("Descomposiciones")
            modVarTypes.pmt.ClearDataSet("Descomposiciones")
            ' The cursor follows the moved rows up one line.
            FlexGrid.Row = row_actual - 1
            ' When a percentage concept moved, the parent is repriced and the view rebuilt. Before
            ' that, the selection is captured as one '1' or '0' per row from row 2 on, along with
            ' the cursor and scroll position, and reapplied afterwards. Example: Rows.Count = 7
            ' with only row 3 selected gives "01000", and seleccion(1) reselects row 3. This
            ' relies on the rebuilt grid having no more rows than before.
            If hayPorcentaje Then
                seleccion = ""
                For fila = 2 To FlexGrid.Rows.Count - 1
                    If FlexGrid.Rows(fila).Selected Then seleccion &= "1" Else seleccion &= "0"
                Next
                fila = FlexGrid.Row
                col = FlexGrid.Col
                filaSuperior = FlexGrid.TopRow
                idxPadre = CLng(modTools.GetLastNode(modVarTypes.ruta_grid2))
                conceptoPadre = modVarTypes.pmt.Concepto(idxPadre)
                conceptoPadre.ActualizarPrecio()
                conceptoPadre.SetDataBoolean("esNuevo", True)
                modVarTypes.pmt.ActualizarPresupuesto()
                My.Forms.frmGrid1.ActualizarPartidaActiva()
                ActualizarVista(fila, col)
                FlexGrid.TopRow = filaSuperior
                For fila = 2 To FlexGrid.Rows.Count - 1
                    If seleccion(fila - 2) = "1" Then FlexGrid.Rows(fila).Selected = True
                Next
            End If
            Me.Focus()
            FlexGrid.Focus()
        Catch ex As Exception
            modTools.AddLog("frmGrid2.tsbSubir_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Moves every selected data row one place down. It mirrors tsbSubir_Click with the same swap
    ''' step: rows fila - 1 and fila trade places, and the upper item gets posicion + 1.
    ''' </summary>
    Private Sub tsbBajar_Click(sender As Object, e As EventArgs) Handles tsbBajar.Click
        Dim hayPorcentaje As Boolean
        Dim col As Integer
        Dim conceptoActual, conceptoAnterior, conceptoPadre As clsConcepto
        Dim fila As Integer
        Dim seleccion As String
        Dim hijoActual, hijoAnterior, idxActual, idxAnterior, idxPadre As Long
        Dim partidaActual, partidaAnterior As clsPartida
        Dim posActual, posAnterior, filaSuperior, ultimaFila As Integer
        Try
            Dim datos(25) As Object
            hayPorcentaje = False
            Me.Focus()
            If FlexGrid.Rows.Selected.Count = 0 Then FlexGrid.Rows(FlexGrid.Row).Selected = True
            ultimaFila = FlexGrid.Rows.Count - 2
            ' The last data row cannot move down. As the sole selection, with at least two data
            ' rows, it wraps to the top; otherwise the click does nothing.
            If FlexGrid.Rows(ultimaFila).Selected Then
                If FlexGrid.Rows.Selected.Count = 1 And FlexGrid.Rows(ultimaFila).Index > 2 Then
                    idxActual = CLng(FlexGrid.GetData(ultimaFila, "idx"))
                    idxAnterior = CLng(FlexGrid.GetData(2, "idx"))
                    modUndo.NuevoCambio("frmGrid2")
                    partidaAnterior = modVarTypes.pmt.Partida(idxAnterior)
                    hijoAnterior = partidaAnterior.GetDataLong("hijo")
                    conceptoAnterior = modVarTypes.pmt.Concepto(hijoAnterior)
                    posAnterior = partidaAnterior.GetDataPosicion()
                    partidaActual = modVarTypes.pmt.Partida(idxActual)
                    hijoActual = partidaActual.GetDataLong("hijo")
                    conceptoActual = modVarTypes.pmt.Concepto(hijoActual)
                    posActual = partidaActual.GetDataPosicion()
                    ' Example with data rows 2 to 5: the last item gets posicion 0, and
                    ' IncrementarPosiciones(0) is applied to the parent's decomposition. The view
                    ' is rebuilt on row 2, which is then selected. The first row's record is
                    ' looked up here, but only the last item's position is written.
                    partidaActual.SetDataInteger("posicion", 0)
                    idxPadre = CLng(modTools.GetLastNode(modVarTypes.ruta_grid2))
                    conceptoPadre = modVarTypes.pmt.Concepto(idxPadre)
                    conceptoPadre.Descomposicion().IncrementarPosiciones(0)
                    conceptoPadre.ActualizarPrecio()
                    conceptoPadre.SetDataBoolean("esNuevo", True)
                    modVarTypes.pmt.ActualizarPresupuesto()
                    My.Forms.frmGrid1.ActualizarPartidaActiva()
                    ActualizarVista(2, 0)
                    Me.Focus()
                    FlexGrid.Focus()
                    FlexGrid.Rows(2).Selected = True
                End If
                Exit Sub
            End If
            modUndo.NuevoCambio("frmGrid2")
            ' Scans bottom to top from the final grid row, so fila - 1 runs from the last data row
            ' up to row 2. This order lets a block of adjacent selected rows move down together.
            ' The last data row cannot be selected here, since that case returned above, so the
            ' final grid row is never written into.
            fila = FlexGrid.Rows.Count - 1
            Do While fila > 2
                If FlexGrid.Rows(fila - 1).Selected Then
                    idxAnterior = CLng(FlexGrid.GetData(fila - 1, "idx"))
                    idxActual = CLng(FlexGrid.GetData(fila, "idx"))
                    ' Same three cases as in tsbSubir_Click: item over item, item over blank, and
                    ' blank over item. Two blanks only move the selection.
                    If idxAnterior > 0 Then
                        If idxActual > 0 Then
                            partidaAnterior = modVarTypes.pmt.Partida(idxAnterior)
                            hijoAnterior = partidaAnterior.GetDataLong("hijo")
                            conceptoAnterior = modVarTypes.pmt.Concepto(hijoAnterior)
                            posAnterior = partidaAnterior.GetDataPosicion()
                            partidaAnterior.SetDataInteger("posicion", posAnterior + 1)
                            partidaActual = modVarTypes.pmt.Partida(idxActual)
                            hijoActual = partidaActual.GetDataLong("hijo")
                            conceptoActual = modVarTypes.pmt.Concepto(hijoActual)
                            posActual = partidaActual.GetDataPosicion()
                            partidaActual.SetDataInteger("posicion", posActual - 1)
                            If conceptoAnterior.esPorcentaje() Or conceptoActual.esPorcentaje() Then hayPorcentaje = True
                            For col = 4 To FlexGrid.Cols.Count - 1
                                datos(col) = FlexGrid.GetData(fila - 1, col)
                            Next
                            FlexGrid.Rows(fila - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila - 1, "idx", idxActual)
                            FlexGrid.SetData(fila - 1, "posicion", posAnterior)
                            For col = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(fila - 1, col, FlexGrid.GetData(fila, col))
                            Next
                            FlexGrid.Rows(fila).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila, "idx", idxAnterior)
                            FlexGrid.SetData(fila, "posicion", posActual)
                            For col = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(fila, col, datos(col))
                            Next
                        Else
                            partidaAnterior = modVarTypes.pmt.Partida(idxAnterior)
                            hijoAnterior = partidaAnterior.GetDataLong("hijo")
                            conceptoAnterior = modVarTypes.pmt.Concepto(hijoAnterior)
                            posAnterior = partidaAnterior.GetDataPosicion()
                            partidaAnterior.SetDataInteger("posicion", posAnterior + 1)
                            If conceptoAnterior.esPorcentaje() Then hayPorcentaje = True
                            FlexGrid.Rows(fila).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila, "idx", idxAnterior)
                            FlexGrid.SetData(fila, "posicion", posAnterior + 1)
                            For col = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(fila, col, FlexGrid.GetData(fila - 1, col))
                            Next
                            FlexGrid.Rows(fila - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila - 1, "idx", 0)
                            FlexGrid.SetData(fila - 1, "posicion", posAnterior)
                        End If
                    Else
                        If idxActual > 0 Then
                            partidaActual = modVarTypes.pmt.Partida(idxActual)
                            hijoActual = partidaActual.GetDataLong("hijo")
                            conceptoActual = modVarTypes.pmt.Concepto(hijoActual)
                            posActual = partidaActual.GetDataPosicion()
                            partidaActual.SetDataInteger("posicion", posActual - 1)
                            If conceptoActual.esPorcentaje() Then hayPorcentaje = True
                            FlexGrid.Rows(fila - 1).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila - 1, "idx", idxActual)
                            FlexGrid.SetData(fila - 1, "posicion", posActual - 1)
                            For col = 4 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(fila - 1, col, FlexGrid.GetData(fila, col))
                            Next
                            FlexGrid.Rows(fila).Clear(ClearFlags.All)
                            FlexGrid.SetData(fila, "idx", 0)
                            FlexGrid.SetData(fila, "posicion", posActual)
                        Else
                        End If
                    End If
                    ' The selection follows the item down to fila.
                    FlexGrid.Rows(fila - 1).Selected = False
                    FlexGrid.Rows(fila).Selected = True
                End If
                fila -= 1
            Loop
            ' New positions are written through UpdateDataSet before ClearDataSet is called on the
            ' same set.
            modVarTypes.pmt.UpdateDataSet("Descomposiciones")
            modVarTypes.pmt.ClearDataSet("Descomposiciones")
            ' The cursor follows the moved rows down one line.
            FlexGrid.Row = row_actual + 1
            ' Same reprice and selection restore as in tsbSubir_Click, with the same reliance on
            ' the row count staying the same.
            If hayPorcentaje Then
                seleccion = ""
                For fila = 2 To FlexGrid.Rows.Count - 1
                    If FlexGrid.Rows(fila).Selected Then seleccion &= "1" Else seleccion &= "0"
                Next
                fila = FlexGrid.Row
                col = FlexGrid.Col
                filaSuperior = FlexGrid.TopRow
                idxPadre = CLng(modTools.GetLastNode(modVarTypes.ruta_grid2))
                conceptoPadre = modVarTypes.pmt.Concepto(idxPadre)
                conceptoPadre.ActualizarPrecio()
                conceptoPadre.SetDataBoolean("esNuevo", True)
                modVarTypes.pmt.ActualizarPresupuesto()
                My.Forms.frmGrid1.ActualizarPartidaActiva()
                ActualizarVista(fila, col)
                FlexGrid.TopRow = filaSuperior
                For fila = 2 To FlexGrid.Rows.Count - 1
                    If seleccion(fila - 2) = "1" Then FlexGrid.Rows(fila).Selected = True
                Next
            End If
            Me.Focus()
            FlexGrid.Focus()
        Catch ex As Exception
            modTools.AddLog("frmGrid2.tsbBajar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub tsbCerrar_Click(sender As Object, e As EventArgs) Handles tsbCerrar.Click
        Close()
    End Sub

    ''' <summary>
    ''' Fits the grid width once each time the timer is started. When a vertical scroll bar shows,
    ''' or the grid height exactly matches the bottom of the last row, the width becomes the right
    ''' edge of the last column plus a fixed margin. Otherwise the grid spans the form, less 15
    ''' pixels when windows_vista is set and 5 otherwise.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Disabled first, so each activation produces exactly one resize.
        Timer1.Enabled = False
        If FlexGrid.ScrollBarsVisible = ScrollBars.Vertical Then
            FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
        ElseIf FlexGrid.Height = FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom + 3 Then
            FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
        ElseIf modVarTypes.windows_vista Then
            FlexGrid.Width = Me.Width - 15
        Else
            FlexGrid.Width = Me.Width - 5
        End If
    End Sub

    Private Sub frmGrid2_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        Me.Focus()
    End Sub

    Private Sub lbPredict_MouseDown(sender As Object, e As MouseEventArgs) Handles lbPredict.MouseDown
        seleccionando_codigo = True
    End Sub

    ''' <summary>
    ''' Hover tracking: the item under the pointer becomes the selected item, and the list turns
    ''' beige while the mouse moves over it.
    ''' </summary>
    Private Sub lbPredict_MouseMove(sender As Object, e As MouseEventArgs) Handles lbPredict.MouseMove
        Try
            lbPredict.BackColor = Color.Beige
            ' Items are taken as 16 pixels high, and integer division truncates. Example: at
            ' e.Y = 10, 10 \ 16 = 0, so the item under the pointer is highlighted.
            lbPredict.SelectedIndex = e.Y \ 16 + lbPredict.TopIndex
        Catch ex As Exception
            ' If the pointer is below the last item, the computed index is out of range and the
            ' ListBox setter throws. The selection is then cleared instead.
            lbPredict.SelectedIndex = -1
        End Try
    End Sub

End Class
