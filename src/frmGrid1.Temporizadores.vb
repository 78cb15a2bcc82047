' Implements the form's grid-editing handlers: moving selected rows to another parent, moving rows
' up one place, and timer-driven deferred work. MoveTo and tsbSubir_Click follow the same pattern:
' the idx of each grid row keys a partida in pmt, which links a parent concept to a child concept
' at a position. Each method rewrites the partidas' "padre" and "posicion" and then adjusts the
' visible rows to match. Timers run deferred actions: tmrPredict commits edits or predictive-list
' picks, tmrNewRow restores a row style, and tmrResize restores scrollbars. Each Tick handler
' disables its own timer, so it runs once per Enabled = True.
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Clears the Selected flag on every grid column, fixed columns included. Any exception is
    ''' logged rather than raised.
    ''' </summary>
    Public Sub DeseleccionarColumnas()
        Try
            For i As Integer = 0 To FlexGrid.Cols.Count - 1
                FlexGrid.Cols(i).Selected = False
            Next

        Catch ex As Exception
            Call AddLog("frmGrid1.DeseleccionarColumnas: " & ex.Message)
        End Try

    End Sub

    '**************************************************
    'Mover secuencias
    '**************************************************
    Public Sub MoveTo(ByVal codigo_padre As String)
        ' Moves every selected grid row under the concept coded codigo_padre, where "/" means the
        ' budget root. The moved rows are appended after the destination's last position. They are
        ' then removed from the current view, and the remaining rows are renumbered. Rows that
        ' would break the tree are left in place and deselected.
        Dim objConcepto1, objConcepto As clsConcepto
        Dim i, pos_destino, pos_origen2 As Integer
        Dim codigo_concepto, padre_actual, padre_destino As Long
        Dim partida As clsPartida
        Dim pos_origen As Integer
        Dim mover_forzoso As Boolean = False

        ' Fallback row passed to ActualizarVista if no row ends up removed; otherwise it becomes
        ' the lowest removed row index.
        pos_origen2 = 2
        UpdateDataSetPMT()

        If FlexGrid.Rows.Selected.Count = 0 Then
            MessageBox.Show("Seleccione primero las filas que desea mover.")
            Exit Sub
        End If

        ' The current parent is the last node of the grid's route, with 0 standing for the budget
        ' root.
        If ruta_grid1 = "/" Then
            padre_actual = 0
        Else
            padre_actual = GetLastNode(ruta_grid1)
        End If

        If codigo_padre = "/" Then
            'El presupuesto es el padre de los elementos movidos
            padre_destino = 0
            ' New children go after the destination's last position, so a parent whose last
            ' position is 4 receives the moved rows at 5, 6, and so on, in grid order.
            pos_destino = pmt.Concepto(0).Descomposicion.ultimaPosicion + 1
        Else
            objConcepto = pmt.Concepto(codigo_padre)
            pos_destino = objConcepto.Descomposicion.ultimaPosicion + 1
            padre_destino = objConcepto.GetDataLong("idx")
        End If

        ' Moving rows to the parent they already belong to would only reorder them, which is left
        ' to the up and down buttons.
        If padre_actual = padre_destino Then
            MessageBox.Show("Para cambiar la posición de un registro seleccione la fila y pulse subir o bajar")
            Exit Sub
        End If

        ' Registers the change before any partida is modified.
        NuevoCambio("frmGrid1")

        'Actualizar el padre en la partida
        'Actualizar la posición en la partida
        For i = 2 To FlexGrid.Rows.Count - 2
            ' Rows 0 and 1 and the final row are never treated as movable data rows. Row i holds
            ' position i - 1.
            If FlexGrid.Rows(i).Selected = True Then
                codigo_concepto = FlexGrid.GetData(i, "idx").ToString
                ' An idx of 0 marks a row with no partida behind it, so there is nothing to
                ' re-parent.
                If codigo_concepto > 0 Then
                    partida = pmt.Partida(codigo_concepto)
                    'Seleccionar el concepto hijo de la partida
                    codigo_concepto = partida.GetDataLong("hijo")
                    ' The descendant test uses the child concept, not the partida. Putting a
                    ' concept under itself or under one of its descendants would create a cycle.
                    objConcepto1 = pmt.Concepto(codigo_concepto)

                    ' Comprobar que no se intenta mover un elemento a sí mismo o a uno de sus descendientes
                    If pmt.esDescendiente(padre_destino, codigo_concepto) Then
                        mover_forzoso = True
                        FlexGrid.Rows(i).Selected = False
                    ElseIf padre_destino = 0 And Not objConcepto1.esCapitulo Then
                        mover_forzoso = True
                        FlexGrid.Rows(i).Selected = False
                    Else
                        partida.SetDataLong("padre", padre_destino)
                        partida.SetDataInteger("posicion", pos_destino)
                        pos_destino += 1
                    End If
                End If
            End If
        Next

        ' Refused rows were deselected above, so they survive the removal loop below and stay in
        ' the view.
        If mover_forzoso Then
            MessageBox.Show("Algunos conceptos no han podido moverse para mantener la coherencia del presupuesto.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        'Borrar filas
        For i = FlexGrid.Rows.Count - 2 To 2 Step -1
            ' The loop runs bottom-up so that removing a row does not shift the indices of
            ' selected rows still to be visited. Because it descends, pos_origen2 ends as the
            ' smallest removed index.
            If FlexGrid.Rows(i).Selected = True Then
                'Actualizar las posiciones de los conceptos del padre actual
                pmt.Concepto(padre_actual).Descomposicion.DecrementarPosiciones(i - 1)
                FlexGrid.Rows.Remove(i)
                pos_origen2 = i
            End If
        Next

        'Actualizar posición de las partidas que ocupan el lugar del concepto borrado
        For i = 2 To FlexGrid.Rows.Count - 2
            ' Renumbers the remaining rows 1, 2, 3… from grid row 2 down. For example, after rows
            ' 3 and 4 are removed from six data rows, rows 2 to 5 get positions 1 to 4.
            pos_origen = i - 1
            FlexGrid.SetData(i, "posicion", pos_origen)
        Next

        ' Both the old and new parents get a fresh "fecha". Non-chapter parents also get their
        ' price recomputed, since their children changed.
        If padre_actual > 0 Then
            objConcepto1 = pmt.Concepto(padre_actual)
            objConcepto1.data_row("fecha") = Now
            'Lo marcamos como "nuevo" para forzar a actualizar el grid
            If Not objConcepto1.esCapitulo() Then
                objConcepto1.ActualizarPrecio()
            End If
            objConcepto1.SetDataBoolean("esNuevo", True)
        End If

        If padre_destino > 0 Then
            objConcepto = pmt.Concepto(codigo_padre)
            objConcepto.data_row("fecha") = Now
            'Lo marcamos como "nuevo" para forzar a actualizar el grid
            If Not objConcepto.esCapitulo() Then
                objConcepto.ActualizarPrecio()
            End If
            objConcepto.SetDataBoolean("esNuevo", True)
        End If

        'Actualizar los precios del presupuesto
        pmt.ActualizarPresupuesto()
        ' The budget totals are recomputed before the view is redrawn from the first affected row.
        ActualizarVista(pos_origen2, 0)
    End Sub


    Private Sub tmrResize_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrResize.Tick
        ' One-shot: resizing the form arms this timer, and the tick puts both scrollbars back once
        ' the form has been quiet for the interval.
        tmrResize.Enabled = False
        FlexGrid.ScrollBars = System.Windows.Forms.ScrollBars.Both
    End Sub

    Private Sub frmGrid1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Each SizeChanged event arms the timer with a 500 ms interval.
        tmrResize.Interval = 500
        tmrResize.Enabled = True
    End Sub

    Private Sub frmGrid1_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        Me.Focus()
    End Sub

    Private Sub tmrNewRow_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrNewRow.Tick
        ' One-shot tick that restores the saved style of fila_anterior.
        tmrNewRow.Enabled = False
        RestaurarEstilo(fila_anterior)
    End Sub


    Private Sub mnuOpcionesRejillaAdjuntarArchivos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaAdjuntarArchivos.Click
        ' The attachments panel is opened through the main form's show/hide button only when
        ' hidden, because clicking that toggle while the panel is visible would hide it.
        If frmAA.Visible = False Then
            Call frmMain.btShowHideAdds.PerformClick()
        End If

        Call frmAA.btAA_AdjuntarArchivo.PerformClick()
    End Sub

    Private Sub lbPredict_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbPredict.MouseDown
        ' Tells tmrPredict_Tick that the next tick comes from a pick in the prediction list rather
        ' than from typed text.
        seleccionando_codigo = True
    End Sub

    Private Sub lbPredict_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbPredict.MouseMove
        Try
            lbPredict.BackColor = Color.Beige
            ' Assumes 16-pixel items: Y = 40 with TopIndex = 3 selects item 40 \ 16 + 3 = 5. An
            ' index past the list end makes the setter throw, and the Catch clears the selection
            ' instead.
            lbPredict.SelectedIndex = e.Y \ 16 + lbPredict.TopIndex
        Catch ex As Exception
            lbPredict.SelectedIndex = -1
        End Try
    End Sub


    ''' <summary>
    ''' One-shot tick. It either applies a code picked from lbPredict or commits the text currently
    ''' displayed in the active cell.
    ''' </summary>
    Private Sub tmrPredict_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrPredict.Tick
        Dim nombre_campo, linea, codigo_padre, valor As String

        Try
            tmrPredict.Enabled = False

            If seleccionando_codigo Then
                ' Se ha seleccionado un código de la lista desplegable
                seleccionando_codigo = False
                linea = lbPredict.SelectedItem.ToString
                ' The code is the text before the first space of the picked line. A line without a
                ' space makes Substring throw, which ends in the log entry below.
                codigo_padre = linea.Substring(0, linea.IndexOf(" "))

                ' Picking a chapter does not commit. Instead it reopens the editor with the code,
                ' moves the caret to the end and refreshes the dropdown so the user can keep
                ' typing below that chapter. Any other concept is committed at once.
                If db_pmt.Concepto(codigo_padre).esCapitulo Then
                    FlexGrid.StartEditing()
                    FlexGrid.Editor.Text = codigo_padre
                    SendKeys.Send("{End}")
                    ActualizarDesplegable()
                Else
                    Call NuevoCambio("frmGrid1")
                    ActualizarCampo(codigo_padre)
                End If
            Else

                nombre_campo = FlexGrid.Cols(col_actual).Name
                valor = FlexGrid.GetDataDisplay(row_actual, col_actual)

                ' Fields "condiciones" and "formula" are always committed. Other fields are
                ' skipped when the displayed text still equals texto_anterior.
                If nombre_campo <> "condiciones" And nombre_campo <> "formula" Then
                    If valor = texto_anterior Then
                        ' No hemos hecho ningún cambio, salimos
                        Exit Sub
                    End If
                End If

                Call NuevoCambio("frmGrid1")
                ActualizarCampo(valor)
            End If
        Catch ex As Exception
            Call AddLog("frmGrid1.tmrPredict_Tick: " & ex.Message)
        End Try
    End Sub

    '*******************************************************************************
    '* Procedimiento : tsbSubir_Click
    '* Propósito     : Sube las filas que estan seleccionadas
    '*******************************************************************************
    Private Sub tsbSubir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbSubir.Click
        ' Moves each selected row up one place by swapping it, partida position and cell contents,
        ' with the row above. When the first data row is the only selection, it is instead sent to
        ' the end of the list.
        Dim objPartida2 As clsPartida
        Dim objConcepto As clsConcepto
        Dim i, j, k, fila_final As Integer
        Dim codigo_concepto, codigo_concepto_anterior, padre_concepto As Long
        Dim objPartida As clsPartida
        ' Buffers for one row's values and styles. They are indexed by column number, so they hold
        ' columns 2 to 29.
        Dim fila_sube(29) As Object
        Dim estilo_sube(29) As C1.Win.C1FlexGrid.CellStyle
        Dim fila_selec() As Integer
        Dim pos, pos_anterior As Integer

        Try
            If FlexGrid.Rows.Selected.Count = 0 Then
                ' With no selection, the cursor row is treated as the selection.
                FlexGrid.Rows(FlexGrid.Row).Selected = True
            End If

            If FlexGrid.Rows(2).Selected Then
                'Mover partida/concepto debajo del último elemento

                fila_final = FlexGrid.Rows.Count - 2
                ' Wrap-around needs exactly one selected row and at least one other data row. With
                ' five data rows, Rows.Count is 8 and fila_final is 6.
                If FlexGrid.Rows.Selected.Count = 1 And FlexGrid.Rows.Item(fila_final).Index > 2 Then
                    codigo_concepto = FlexGrid.GetData(2, "idx")
                    NuevoCambio("frmGrid1")
                    If ruta_grid1 = "/" Then
                        padre_concepto = 0
                    Else
                        padre_concepto = GetLastNode(ruta_grid1)
                    End If

                    'Partida de origen
                    objPartida = pmt.Partida(codigo_concepto)
                    objPartida.SetDataInteger("posicion", fila_final)
                    objConcepto = pmt.Concepto(padre_concepto)
                    ' The parent's decomposition is asked to decrement positions from 0, the same
                    ' call MoveTo makes with the position a row leaves.
                    objConcepto.Descomposicion().DecrementarPosiciones(0)

                    ActualizarVista(fila_final, FlexGrid.Col)
                End If

                FlexGrid.Focus()
                Exit Sub
            End If

            NuevoCambio("frmGrid1")

            ' Selected rows are recorded before the loop because the loop clears each row's
            ' selection, and the list is needed to reselect them afterwards.
            ReDim fila_selec(FlexGrid.Rows.Selected.Count - 1)

            j = 0
            For i = 2 To FlexGrid.Rows.Count - 2
                If FlexGrid.Rows(i).Selected = True Then
                    fila_selec(j) = i
                    j += 1
                End If
            Next

            ' The scan starts at row 3 because row 2 has nothing above it and was handled above.
            ' It runs downward, so a block of adjacent selected rows moves up together, each row
            ' taking the place of the one above it.
            i = 3
            While i < FlexGrid.Rows.Count - 1
                If FlexGrid.Rows(i).Selected = True Then

                    codigo_concepto_anterior = FlexGrid.GetData(i - 1, "idx")
                    codigo_concepto = FlexGrid.GetData(i, "idx")

                    ' There are four cases. When both rows have partidas, positions and cells are
                    ' swapped. When only the upper row has one, it drops into the empty row. When
                    ' only the lower row has one, it rises into the empty row. When neither does,
                    ' only the selection is cleared.
                    If codigo_concepto_anterior > 0 Then
                        If codigo_concepto > 0 Then

                            'Mover al codigo anterior una posición más abajo
                            objPartida2 = pmt.Partida(codigo_concepto_anterior)
                            pos_anterior = objPartida2.GetDataPosicion
                            objPartida2.SetDataInteger("posicion", pos_anterior + 1)

                            'Mover el código 
                            objPartida = pmt.Partida(codigo_concepto)
                            pos = objPartida.GetDataPosicion()
                            objPartida.SetDataInteger("posicion", pos - 1)

                            'Obtener fila de la parte anterior
                            For k = 2 To FlexGrid.Cols.Count - 1
                                ' The upper row's columns 2 onward are saved before it is
                                ' overwritten. Clear wipes the row, so idx and posicion are
                                ' written back explicitly after each Clear.
                                fila_sube(k) = FlexGrid.GetData(i - 1, k)
                                estilo_sube(k) = FlexGrid.GetCellStyle(i - 1, k)
                            Next

                            FlexGrid.Rows(i - 1).Clear()
                            FlexGrid.SetData(i - 1, "idx", codigo_concepto)
                            FlexGrid.SetData(i - 1, "posicion", pos_anterior)

                            'Insertar la fila de debajo en la de arriba
                            For k = 2 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i - 1, k, FlexGrid.GetData(i, k))
                                FlexGrid.SetCellStyle(i - 1, k, FlexGrid.GetCellStyle(i, k))
                            Next
                            'Borrar los datos de abajo
                            FlexGrid.Rows(i).Clear()

                            FlexGrid.SetData(i, "idx", codigo_concepto_anterior)
                            FlexGrid.SetData(i, "posicion", pos)
                            ' Actualizar la fila inferior con los datos guardados
                            For k = 2 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i, k, fila_sube(k))
                                FlexGrid.SetCellStyle(i, k, estilo_sube(k))
                            Next
                        Else
                            'Mover al codigo anterior una posición más abajo
                            objPartida2 = pmt.Partida(codigo_concepto_anterior)
                            ' Only the upper partida changes position here; the lower row had no
                            ' partida to shift.
                            pos_anterior = objPartida2.GetDataPosicion
                            objPartida2.SetDataInteger("posicion", pos_anterior + 1)

                            'Insertar el número de la partida superior en la inferior sin quitarlo de arriba
                            FlexGrid.Rows(i).Clear()
                            FlexGrid.SetData(i, "idx", codigo_concepto_anterior)
                            FlexGrid.SetData(i, "posicion", pos_anterior + 1)

                            'Insertar la fila de arriba en la de debajo
                            For k = 2 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i, k, FlexGrid.GetData(i - 1, k))
                                FlexGrid.SetCellStyle(i, k, FlexGrid.GetCellStyle(i - 1, k))
                            Next
                            'Borrar los datos de arriba
                            FlexGrid.Rows(i - 1).Clear()
                            ' The vacated upper row becomes an empty row, idx 0, keeping the
                            ' position the moved partida left behind.
                            FlexGrid.SetData(i - 1, "idx", 0)
                            FlexGrid.SetData(i - 1, "posicion", pos_anterior)

                        End If
                    Else
                        If codigo_concepto > 0 Then
                            ' The lower partida takes the empty slot above and leaves an empty row
                            ' with its old position.
                            objPartida = pmt.Partida(codigo_concepto)
                            pos = objPartida.GetDataPosicion()
                            objPartida.SetDataInteger("posicion", pos - 1)
                            FlexGrid.Rows(i - 1).Clear()
                            FlexGrid.SetData(i - 1, "idx", codigo_concepto)
                            FlexGrid.SetData(i - 1, "posicion", pos - 1)
                            For k = 2 To FlexGrid.Cols.Count - 1
                                FlexGrid.SetData(i - 1, k, FlexGrid.GetData(i, k))
                                FlexGrid.SetCellStyle(i - 1, k, FlexGrid.GetCellStyle(i, k))
                            Next
                            FlexGrid.Rows(i).Clear()
                            FlexGrid.SetData(i, "idx", 0)
                            FlexGrid.SetData(i, "posicion", pos)
                        End If
                    End If
                    ' Deselecting here keeps the row from being handled again. The original
                    ' selection is restored after the loop, shifted up one row.
                    FlexGrid.Rows(i).Selected = False
                End If
                i += 1
            End While

            ' fila_sel becomes the row just above the first original selection, which is where
            ' that row now sits.
            fila_sel = fila_selec(0) - 1

            FlexGrid.Row = FlexGrid.Row - 1
            For i = 0 To fila_selec.Count - 1
                FlexGrid.Rows(fila_selec(i) - 1).Selected = True
            Next

        Catch ex As Exception
            Call AddLog("frmGrid1.tsbSubir_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try

    End Sub

End Class
