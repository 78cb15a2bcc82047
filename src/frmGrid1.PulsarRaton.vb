' Handles mouse presses on the main flex grid: a left press manages row selection, and a right
' press sets up the grid's context menu before it opens. The handler reads form-level state such
' as id_linea_actual, pmt, vista_partidas, permitir_mezclar and version_super_usuario, and writes
' the form fields click_out, seleccionando_filas and fila_sel. Rows above row 2 act as the header
' area, and presses there, below the last visible row or right of the last column skip the row
' work. For the right button, menu items are first reset to a default state. They are then
' switched on according to whether the press falls inside a multi-cell range, a multi-row
' selection or a single line. Any exception is logged and reported in a message box.
Imports C1.Win.C1FlexGrid

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Convert
Imports System.Drawing.Image
Imports System.Drawing.Color

Imports System
Imports System.Drawing.Printing

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    Private Sub FlexGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseDown
        Try
            ' A negative id_linea_actual makes the whole handler do nothing. Zero is still
            ' handled, and further down it is treated as having no current line of its own.
            If id_linea_actual < 0 Then Return

            Dim j As Integer
            Dim iFila As Integer
            Dim anchoCelda As Integer
            Dim c As clsConcepto
            Dim h As Integer
            Dim idx As Long
            Dim i_resto As Long
            Dim linea As String
            Dim p As clsPartida
            Dim fila As Integer
            Dim cantidad As Decimal
            Dim tipo_naturaleza As String
            Dim str_naturaleza As String

            Dim rectC As Rectangle

            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                ' Without Ctrl, a left press starts a fresh selection, so earlier row and column
                ' selections are cleared first. With Ctrl they are kept, so the press can toggle
                ' one more row.
                If Not My.Computer.Keyboard.CtrlKeyDown Then
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                End If
                ' A press above the top of row 2 lands in the header area and sets click_out. Left
                ' of the posicion column, it selects everything.
                If e.Y < FlexGrid.Rows(2).Top Then
                    click_out = True
                    If e.X < FlexGrid.Cols("posicion").Left Then SeleccionarTodo()
                    Exit Sub
                Else
                    ' A press below the bottom edge of BottomRow, the last visible row, lands in
                    ' empty grid space and is flagged the same way.
                    If e.Y > FlexGrid.Rows(FlexGrid.BottomRow).Bottom Then
                        click_out = True
                        Exit Sub
                    End If
                End If

                ' Likewise, a press right of the last column's right edge is flagged and ignored.
                If e.X > FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right Then
                    click_out = True
                    Exit Sub
                End If

                ' The strip left of the codigo column acts as a row header. fila_sel starts as the
                ' grid's current row.
                If e.X < FlexGrid.Cols("codigo").Left Then
                    seleccionando_filas = True
                    fila_sel = FlexGrid.Row
                    ' With Shift, every row in the grid's current range is marked selected, and
                    ' fila_sel moves to the end of that range opposite the current row. For
                    ' example, a range of 5..9 with the current row at 5 leaves fila_sel = 9.
                    If My.Computer.Keyboard.ShiftKeyDown Then
                        For j = FlexGrid.Selection.TopRow To FlexGrid.Selection.BottomRow
                            FlexGrid.Rows(j).Selected = True
                        Next
                        If fila_sel = FlexGrid.Selection.TopRow Then
                            fila_sel = FlexGrid.Selection.BottomRow
                        Else
                            fila_sel = FlexGrid.Selection.TopRow
                        End If
                    Else
                        ' Ctrl toggles only the current row, so separate rows can be picked one by
                        ' one.
                        If My.Computer.Keyboard.CtrlKeyDown Then
                            FlexGrid.Rows(fila_sel).Selected = Not FlexGrid.Rows(fila_sel).Selected
                        Else
                            ' A plain press on the last row calls AñadirRegistro instead of
                            ' selecting it. A failure there is logged and reported locally, so it
                            ' does not reach the outer Catch.
                            If fila_sel = FlexGrid.Rows.Count - 1 Then
                                Try
                                    AñadirRegistro()
                                Catch ex As Exception
                                    AddLog("frmGrid1.FlexGrid_MouseDown: " & ex.Message)
                                    MessageBox.Show("Error al añadir un nuevo registro. Consulte al servicio técnico.")
                                End Try
                            Else
                                FlexGrid.Rows(fila_sel).Selected = True
                            End If
                        End If
                    End If
                Else
                    ' Inside the data columns only Ctrl does row work, toggling the current row. A
                    ' plain press leaves selection to the grid.
                    If My.Computer.Keyboard.CtrlKeyDown Then
                        seleccionando_filas = True
                        fila_sel = FlexGrid.Row
                        FlexGrid.Rows(fila_sel).Selected = Not FlexGrid.Rows(fila_sel).Selected
                    End If
                End If

            Else
                If e.Button = System.Windows.Forms.MouseButtons.Right Then

                    ' A right press on the header rows disables the whole context menu and stops.
                    If e.Y < FlexGrid.Rows(2).Top Then
                        mnuOpcionesRejilla.Enabled = False
                        Exit Sub
                    End If

                    ' Every item that depends on where the press lands is reset first, so nothing
                    ' from an earlier right press carries over. The branches below then turn items
                    ' on or check them.
                    mnuNaturaleza0.CheckState = CheckState.Unchecked
                    mnuNaturaleza1.CheckState = CheckState.Unchecked
                    mnuNaturaleza2.CheckState = CheckState.Unchecked
                    mnuNaturaleza3.CheckState = CheckState.Unchecked
                    mnuOpcionesRejillaSeparator3.Visible = False
                    mnuOpcionesRejillaContieneSubcapitulos.Visible = False
                    mnuOpcionesRejillaContienePartidas.Visible = False
                    mnuOpcionesRejillaCapitulo.Visible = False
                    mnuOpcionesRejillaPartida.Visible = False
                    mnuOpcionesRejillaTransformar.Visible = False

                    mnuOpcionesRejillaAplicarPorcentaje.Text = "Aplicar %"
                    mnuOpcionesRejillaAplicarPorcentaje.Visible = False
                    mnuOpcionesRejillaColor.Visible = False
                    mnuOpcionesRejillaImprimirDetalles.Enabled = False
                    mnuOpcionesRejillaEliminar.Enabled = True
                    mnuOpcionesRejillaSuma.Enabled = True
                    mnuOpcionesRejillaBuscarAps.Visible = False
                    mnuOpcionesRejilla.Enabled = True

                    ' anchoCelda takes the current cell's height, not a width, because the row
                    ' estimate below divides a vertical distance.
                    rectC = FlexGrid.GetCellRect(FlexGrid.Row, FlexGrid.Col)

                    anchoCelda = rectC.Height
                    ' The row under the cursor is worked out from the height of the current cell,
                    ' so every row is assumed to share that height. For example, 45 px below the
                    ' top of row 2 with 20 px rows gives Floor(2.25) = 2, so TopRow + 2.
                    iFila = CInt(Floor((e.Y - FlexGrid.Rows(2).Top) / anchoCelda)) + FlexGrid.TopRow

                    ' h is found by walking right from the codigo column until the press falls
                    ' inside a column, but only for presses between codigo and uso. Outside that
                    ' span h keeps the Integer default of 0.
                    If e.X > FlexGrid.Cols("codigo").Left And e.X < FlexGrid.Cols("uso").Right Then
                        h = FlexGrid.Cols("codigo").Index
                        Do While e.X > FlexGrid.Cols(h).Right
                            h += 1
                        Loop
                    End If
                    ' When the grid holds a range larger than one cell and the press falls inside
                    ' it, the menu is cut down to range actions. The handler then returns before
                    ' the current row or column is moved.
                    If FlexGrid.Selection.c1 <> FlexGrid.Selection.c2 Or FlexGrid.Selection.r1 <> FlexGrid.Selection.r2 Then
                        If iFila >= FlexGrid.Selection.r1 And iFila <= FlexGrid.Selection.r2 Then
                            If h >= FlexGrid.Selection.c1 And h <= FlexGrid.Selection.c2 Then
                                mnuOpcionesRejillaInsertar.Enabled = False
                                mnuOpcionesRejillaEnviar.Enabled = False
                                mnuOpcionesRejillaSuma.Enabled = False
                                mnuOpcionesRejillaNaturaleza.Enabled = False
                                mnuOpcionesRejillaAdjuntarArchivos.Enabled = False
                                mnuOpcionesRejillaObservaciones.CheckState = CheckState.Unchecked
                                mnuOpcionesRejillaObservaciones.Enabled = False
                                mnuOpcionesRejillaModificarPrecioP.Visible = False
                                mnuOpcionesRejillaActaPC.Visible = False

                                ' For a single-column range, the sum adds each cell whose
                                ' displayed text is numeric and skips the others. For example,
                                ' displays of 10, blank and 2.5 give a sum of 12.5 in the menu
                                ' text.
                                If FlexGrid.Selection.c1 = FlexGrid.Selection.c2 Then
                                    cantidad = 0
                                    For fila = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                                        If IsNumeric(FlexGrid.GetDataDisplay(fila, FlexGrid.Selection.c1)) Then
                                            cantidad += CDbl(FlexGrid.GetDataDisplay(fila, FlexGrid.Selection.c1))
                                        End If
                                    Next
                                    ' The colour item appears only when the range's column is one
                                    ' of cc1 to cc4.
                                    If FlexGrid.Selection.c1 = FlexGrid.Cols("cc1").Index Then mnuOpcionesRejillaColor.Visible = True
                                    If FlexGrid.Selection.c1 = FlexGrid.Cols("cc2").Index Then mnuOpcionesRejillaColor.Visible = True
                                    If FlexGrid.Selection.c1 = FlexGrid.Cols("cc3").Index Then mnuOpcionesRejillaColor.Visible = True
                                    If FlexGrid.Selection.c1 = FlexGrid.Cols("cc4").Index Then mnuOpcionesRejillaColor.Visible = True

                                    mnuOpcionesRejillaSuma.Text = "Suma: " & cantidad
                                End If

                                Exit Sub
                            End If
                        End If
                    End If

                    ' Outside a range, the items the range branch may have disabled are enabled
                    ' again, and the sum item returns to its prompt text.
                    mnuOpcionesRejillaInsertar.Enabled = True
                    mnuOpcionesRejillaMover.Enabled = True
                    mnuOpcionesRejillaEnviar.Enabled = True
                    mnuOpcionesRejillaSuma.Enabled = True
                    mnuOpcionesRejillaSuma.Text = "Calcular suma"
                    mnuOpcionesRejillaNaturaleza.Enabled = True
                    mnuOpcionesRejillaAdjuntarArchivos.Enabled = True
                    mnuOpcionesRejilla.Enabled = True

                    ' iFila is computed the same way as above and only serves to check that the
                    ' press is over an existing row before the current row moves to MouseRow.
                    rectC = FlexGrid.GetCellRect(FlexGrid.Row, FlexGrid.Col)
                    anchoCelda = rectC.Height
                    iFila = CInt(Floor((e.Y - FlexGrid.Rows(2).Top) / anchoCelda)) + FlexGrid.TopRow

                    If iFila < FlexGrid.Rows.Count Then
                        FlexGrid.Row = FlexGrid.MouseRow
                    End If

                    ' This repeats the column walk above, but now the found column becomes the
                    ' grid's current column.
                    If e.X > FlexGrid.Cols("codigo").Left And e.X < FlexGrid.Cols("uso").Right Then
                        h = FlexGrid.Cols("codigo").Index
                        Do While e.X > FlexGrid.Cols(h).Right
                            h += 1
                        Loop
                        FlexGrid.Col = h

                    End If

                    ' Pressing an unselected row drops the previous row selection. Pressing inside
                    ' the selection keeps it but clears the last row's selected flag, so that row
                    ' is left out.
                    If Not FlexGrid.Rows(FlexGrid.Row).Selected Then
                        DeseleccionarFilas()
                    Else
                        FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
                    End If

                    ' A right press in the row-header strip selects the current row.
                    If e.X < FlexGrid.Cols("codigo").Left Then FlexGrid.Rows(FlexGrid.Row).Selected = True

                    ' If no row ended up selected, the current row is selected so the menu has a
                    ' target, unless it is the last row.
                    If FlexGrid.Rows.Selected.Count = 0 Then
                        If FlexGrid.Row <> FlexGrid.Rows.Count - 1 Then
                            FlexGrid.Rows(FlexGrid.Row).Selected = True
                        End If
                    End If
                    ' The transform item is offered on cant_real and cant_cert, with text naming
                    ' the other measurement. The uso column gets the search item instead.
                    If FlexGrid.Col = FlexGrid.Cols("cant_real").Index Then
                        mnuOpcionesRejillaTransformar.Text = "Igual medición tipo"
                        mnuOpcionesRejillaTransformar.Visible = True
                    Else
                        If FlexGrid.Col = FlexGrid.Cols("cant_cert").Index Then
                            mnuOpcionesRejillaTransformar.Text = "Igual medición real"
                            mnuOpcionesRejillaTransformar.Visible = True
                        Else
                            If FlexGrid.Col = FlexGrid.Cols("uso").Index Then
                                mnuOpcionesRejillaBuscarAps.Visible = True
                            End If
                        End If
                    End If

                    ' With several rows selected, per-line items are hidden, and the naturaleza
                    ' submenu shows a check only when all selected lines agree.
                    If FlexGrid.Rows.Selected.Count > 1 Then
                        mnuOpcionesRejillaObservaciones.CheckState = CheckState.Unchecked
                        mnuOpcionesRejillaObservaciones.Enabled = False
                        mnuOpcionesRejillaModificarPrecioP.Visible = False
                        mnuOpcionesRejillaActaPC.Visible = False
                        mnuOpcionesRejillaNaturaleza.Enabled = True

                        ' tipo_naturaleza is seeded from the line in id_linea_actual, or "0" when
                        ' that is 0. A concept's type string is reduced to one digit by testing
                        ' for 1, then 2, then 3, so a string containing both 1 and 3 counts as 1
                        ' and one with none counts as 0.
                        If id_linea_actual = 0 Then
                            tipo_naturaleza = "0"
                        Else
                            p = pmt.Partida(id_linea_actual)
                            idx = p.GetDataLong("hijo")
                            c = pmt.Concepto(idx)
                            str_naturaleza = c.GetDataTipo

                            If str_naturaleza.Contains("1") Then
                                tipo_naturaleza = "1"
                            Else
                                If str_naturaleza.Contains("2") Then
                                    tipo_naturaleza = "2"
                                Else
                                    If str_naturaleza.Contains("3") Then
                                        tipo_naturaleza = "3"
                                    Else
                                        tipo_naturaleza = "0"
                                    End If
                                End If
                            End If

                        End If

                        str_naturaleza = ""
                        ' Each selected row with a positive idx is reduced the same way through
                        ' the concept in its hijo column, and rows with idx of 0 or less are
                        ' skipped. Any mismatch clears tipo_naturaleza to an empty string, which
                        ' checks no item below. For example, types 2, 2, 1 leave it empty.
                        For fila = 0 To FlexGrid.Rows.Count - 1
                            If FlexGrid.Rows(fila).Selected Then

                                idx = FlexGrid.GetData(fila, "idx")
                                If idx > 0 Then
                                    i_resto = FlexGrid.GetData(fila, "hijo")
                                    c = pmt.Concepto(i_resto)


                                    str_naturaleza = c.GetDataTipo
                                    If str_naturaleza.Contains("1") Then
                                        str_naturaleza = "1"
                                    Else
                                        If str_naturaleza.Contains("2") Then
                                            str_naturaleza = "2"
                                        Else
                                            If str_naturaleza.Contains("3") Then
                                                str_naturaleza = "3"
                                            Else
                                                str_naturaleza = "0"
                                            End If
                                        End If
                                    End If
                                    If tipo_naturaleza <> str_naturaleza Then tipo_naturaleza = ""
                                End If
                            End If
                        Next

                        ' Only the agreed value, if there is one, gets a check, since the reset
                        ' above already unchecked all four.
                        If tipo_naturaleza = "0" Then
                            mnuNaturaleza0.CheckState = CheckState.Checked
                        Else
                            If tipo_naturaleza = "1" Then
                                mnuNaturaleza1.CheckState = CheckState.Checked
                            Else
                                If tipo_naturaleza = "2" Then
                                    mnuNaturaleza2.CheckState = CheckState.Checked
                                Else
                                    If tipo_naturaleza = "3" Then
                                        mnuNaturaleza3.CheckState = CheckState.Checked
                                    End If
                                End If
                            End If
                        End If

                        ' On the porcentaje column in the partidas view, the percentage item
                        ' targets the selected lines.
                        If FlexGrid.Col = FlexGrid.Cols("porcentaje").Index And vista_partidas Then
                            str_naturaleza = "Aplicar % certificado a las partidas seleccionadas"
                            mnuOpcionesRejillaAplicarPorcentaje.Text = str_naturaleza
                            mnuOpcionesRejillaAplicarPorcentaje.Visible = True
                        End If

                        ' The importance submenu is disabled for multiple rows and enabled only in
                        ' the single-line branch.
                        If version_super_usuario Then mnuOpcionesRejillaImportancia.Enabled = False

                    Else
                        ' For a single line, details come from the partida at id_linea_actual and
                        ' the concept its hijo field points to. When there is no positive line id,
                        ' the Else branch hides the per-line items.
                        If id_linea_actual > 0 Then
                            p = pmt.Partida(id_linea_actual)
                            idx = p.GetDataLong("hijo")
                            c = pmt.Concepto(idx)
                            linea = c.GetDataCodigo
                            tipo_naturaleza = p.GetDataString("notas")

                            mnuOpcionesRejillaObservaciones.Enabled = True
                            ' Observaciones is checked when the line has non-empty notes.
                            mnuOpcionesRejillaObservaciones.Checked = tipo_naturaleza <> ""
                            mnuOpcionesRejillaActaPC.Visible = True

                            ' The parametric-price item shows for parametric concepts only when
                            ' pmt is a price base or codificacion_dll is not "1".
                            If pmt.esBasePrecios Or codificacion_dll <> "1" Then
                                mnuOpcionesRejillaModificarPrecioP.Visible = c.esParametrico
                            Else
                                mnuOpcionesRejillaModificarPrecioP.Visible = False
                            End If

                            ' Acta PC is always made visible in this branch, but drawn in black
                            ' only for codes starting with PC and in grey otherwise.
                            If linea.StartsWith("PC") Then
                                mnuOpcionesRejillaActaPC.ForeColor = Black
                            Else
                                mnuOpcionesRejillaActaPC.ForeColor = Gray
                            End If

                            If Not c.esCapitulo Then mnuOpcionesRejillaImprimirDetalles.Enabled = True
                            mnuOpcionesRejillaNaturaleza.Enabled = True
                            ' tipo_naturaleza is reused here for the concept's full type string,
                            ' which the importance block below reads again for letters.
                            tipo_naturaleza = c.GetDataTipo
                            If tipo_naturaleza.Contains("1") Then
                                mnuNaturaleza1.CheckState = CheckState.Checked
                            Else
                                If tipo_naturaleza.Contains("2") Then
                                    mnuNaturaleza2.CheckState = CheckState.Checked
                                Else
                                    If tipo_naturaleza.Contains("3") Then
                                        mnuNaturaleza3.CheckState = CheckState.Checked
                                    Else
                                        mnuNaturaleza0.CheckState = CheckState.Checked
                                    End If
                                End If
                            End If

                            If FlexGrid.Col = FlexGrid.Cols("porcentaje").Index And vista_partidas Then
                                str_naturaleza = "Aplicar % certificado a todo el capítulo"
                                mnuOpcionesRejillaAplicarPorcentaje.Text = str_naturaleza
                                mnuOpcionesRejillaAplicarPorcentaje.Visible = True
                            End If

                            ' This is the loop form of the cc1 to cc4 check done for ranges above.
                            For j = 1 To 4
                                If FlexGrid.Col = FlexGrid.Cols("cc" & j).Index Then mnuOpcionesRejillaColor.Visible = True
                            Next

                            ' With permitir_mezclar and away from the "/" path, the line can be
                            ' switched between chapter and partida, with its current kind checked.
                            ' Without permitir_mezclar, only a chapter is offered the choice
                            ' between containing subchapters or partidas.
                            If permitir_mezclar Then
                                If ruta_grid1 <> "/" Then
                                    mnuOpcionesRejillaSeparator3.Visible = True
                                    mnuOpcionesRejillaCapitulo.Visible = True
                                    mnuOpcionesRejillaPartida.Visible = True
                                    mnuOpcionesRejillaContieneSubcapitulos.Visible = False
                                    mnuOpcionesRejillaContienePartidas.Visible = False
                                    If pmt.Concepto(idx).esCapitulo Then
                                        mnuOpcionesRejillaCapitulo.CheckState = CheckState.Checked
                                        mnuOpcionesRejillaPartida.CheckState = CheckState.Unchecked
                                    Else
                                        mnuOpcionesRejillaCapitulo.CheckState = CheckState.Unchecked
                                        mnuOpcionesRejillaPartida.CheckState = CheckState.Checked
                                    End If
                                End If
                            Else
                                If c.esCapitulo Then
                                    mnuOpcionesRejillaSeparator3.Visible = True
                                    mnuOpcionesRejillaCapitulo.Visible = False
                                    mnuOpcionesRejillaPartida.Visible = False
                                    mnuOpcionesRejillaContieneSubcapitulos.Visible = True
                                    mnuOpcionesRejillaContienePartidas.Visible = True
                                    If c.contieneSubcapitulos Then
                                        mnuOpcionesRejillaContieneSubcapitulos.CheckState = CheckState.Checked
                                        mnuOpcionesRejillaContienePartidas.CheckState = CheckState.Unchecked
                                    Else
                                        mnuOpcionesRejillaContieneSubcapitulos.CheckState = CheckState.Unchecked
                                        mnuOpcionesRejillaContienePartidas.CheckState = CheckState.Checked
                                    End If
                                End If
                            End If

                            ' Importance comes from letters in the type string: A checks high,
                            ' otherwise B checks medium, otherwise low. F also checks the
                            ' manufacturer item, whatever the other three show.
                            If version_super_usuario Then
                                mnuOpcionesRejillaImportancia.Enabled = True
                                mnuImportanciaAlta.CheckState = CheckState.Unchecked
                                mnuImportanciaMedia.CheckState = CheckState.Unchecked
                                mnuImportanciaBaja.CheckState = CheckState.Unchecked
                                mnuImportanciaFabricante.CheckState = CheckState.Unchecked
                                If tipo_naturaleza.Contains("A") Then
                                    mnuImportanciaAlta.CheckState = CheckState.Checked
                                Else
                                    If tipo_naturaleza.Contains("B") Then
                                        mnuImportanciaMedia.CheckState = CheckState.Checked
                                    Else
                                        mnuImportanciaBaja.CheckState = CheckState.Checked
                                    End If
                                End If
                                If tipo_naturaleza.Contains("F") Then mnuImportanciaFabricante.CheckState = CheckState.Checked
                            End If
                        Else
                            ' With no current line, every per-line item is turned off or hidden.
                            mnuOpcionesRejillaNaturaleza.Enabled = False
                            mnuOpcionesRejillaObservaciones.Enabled = False
                            mnuOpcionesRejillaModificarPrecioP.Visible = False
                            mnuOpcionesRejillaActaPC.Visible = False
                            mnuOpcionesRejillaSeparator3.Visible = False
                            mnuOpcionesRejillaCapitulo.Visible = False
                            mnuOpcionesRejillaPartida.Visible = False
                            mnuOpcionesRejillaContieneSubcapitulos.Visible = False
                            mnuOpcionesRejillaContienePartidas.Visible = False
                            If version_super_usuario Then mnuOpcionesRejillaImportancia.Enabled = False
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            ' Errors from any step above are logged with the handler name and shown as a generic
            ' message. Menu items changed before the error keep their new state.
            AddLog("frmGrid1.FlexGrid_MouseDown: " & ex.Message)
            MessageBox.Show("Error en la rejilla principal. Consulte al servicio técnico.")
        End Try

    End Sub

End Class
