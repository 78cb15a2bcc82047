' Shows the budget's concepts in a FlexGrid that CargarListado rebuilds from the Conceptos and
' Descomposiciones tables, filtered by kind, nature, text masks, price, date and parent chapter,
' and sorted by orden. The toolbar actions work on the rows FilasMarcadas returns, which is the
' selection or else the current row. Each of those rows is resolved through its idx cell to a pmt
' concept for price arithmetic, text replacement, copying codes for pasting, printing and locating
' in frmGrid1. CargarListado also reloads the relaciones table that PartidasCapitulo walks, so
' chapter expansion sees the relations as of the last load. The KeyDown handler gives
' spreadsheet-like movement between the codigo and precio columns, and grows or shrinks a block of
' selected rows around row_actual.
Partial Public Class frmSpecialView

    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub


#Region "Variables"

    ''' <summary>
    ''' Anchor row for the Shift and Ctrl selection keys, which treat rows above and below it
    ''' separately; CargarListado sets it to -1 while refilling the grid and to 0 when done.
    ''' </summary>
    Dim row_actual As Integer
    Dim editando_celda As Boolean
    ''' <summary>
    ''' Compared in AfterEdit with the cell's text after editing; equal text means no update is
    ''' made.
    ''' </summary>
    Dim texto_anterior As String
    Friend WithEvents FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid

#End Region


#Region "Eventos de la grilla"

    Private Sub FlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.AfterEdit

        ' Uses the formatted display text rather than the raw value, so a change is judged by what
        ' the user sees; unchanged text skips ActualizarCampo.
        Dim texto As String = FlexGrid.GetDataDisplay(FlexGrid.Row, FlexGrid.Col)
        If texto = texto_anterior Then Exit Sub

        ActualizarCampo(texto)

    End Sub

    Private Sub FlexGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.BeforeEdit
        ' Row 0 is the fixed header row, so only data rows from 1 on can be edited.
        If FlexGrid.Row < 1 Then e.Cancel = True
    End Sub

    Private Sub FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyDown
        ' Modifiers are checked in order: Shift first, then Ctrl, then none; a key pressed with
        ' both takes the Shift branch.
        If My.Computer.Keyboard.ShiftKeyDown Then

            If e.KeyCode = Keys.Tab Then

                ' Shift+Tab in codigo wraps back to precio on the previous row; on row 1 the key
                ' is swallowed and the cursor stays put.
                If FlexGrid.Col = FlexGrid.Cols("codigo").Index Then
                    e.Handled = True
                    If FlexGrid.Row > 1 Then
                        FlexGrid.Col = FlexGrid.Cols("precio").Index
                        FlexGrid.Row = (FlexGrid.Row - 1)
                    End If
                End If

            Else

                ' SHIFT + FLECHAS (SELECCION DE FILAS)
                '-------------------------------------
                If FlexGrid.Rows.Selected.Count > 0 Then
                    ' Shift+Up grows the selected block upward by one row when it ends at the
                    ' anchor, and otherwise shrinks it from the bottom; these keys do nothing
                    ' until some row is selected.
                    If e.KeyCode = Keys.Up Then

                        e.Handled = True

                        Dim i As Integer
                        i = row_actual

                        ' Finds the last contiguous selected row at or below the anchor: with
                        ' row_actual 5 and rows 5 to 7 selected, the scan stops at 8 and i becomes
                        ' 7.
                        While (i < FlexGrid.Rows.Count AndAlso FlexGrid.Rows(i).Selected)
                            i = i + 1
                        End While

                        i = i - 1

                        ' Nothing below the anchor is selected, so extend upward: with rows 3 to 5
                        ' selected and anchor 5, the upward scan stops at row 2, which gets
                        ' selected, and rows 6 onward are cleared.
                        If i = row_actual Then
                            i = row_actual
                            While (i > 1 And FlexGrid.Rows(i).Selected)
                                i = i - 1
                            End While

                            If i > 1 Then
                                FlexGrid.Rows(i).Selected = True
                                i = i - 1

                                ' The loop stops above 1, so row 1 is not cleared here.
                                While (i > 1)
                                    FlexGrid.Rows(i).Selected = False
                                    i = i - 1
                                End While

                                i = row_actual + 1
                                While (i < FlexGrid.Rows.Count)
                                    FlexGrid.Rows(i).Selected = False
                                    i = i + 1
                                End While
                            End If

                        Else

                            ' Clearing from i removes the block's bottom row and all below it:
                            ' rows 5 to 7 with anchor 5 leave rows 5 and 6; rows above the anchor
                            ' are then cleared too.
                            While (i < FlexGrid.Rows.Count)
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            End While

                            For i = 1 To row_actual - 1
                                FlexGrid.Rows(i).Selected = False
                            Next

                        End If

                    ElseIf e.KeyCode = Keys.Down Then

                        e.Handled = True

                        Dim i As Integer
                        ' Mirror of Shift+Up: scanning upward from the row above the anchor finds
                        ' the block's top row.
                        i = row_actual - 1
                        While (i > 0 And FlexGrid.Rows(i).Selected)
                            i = i - 1
                        End While

                        i = i + 1

                        ' No selected row directly above the anchor, so the block is extended
                        ' downward by selecting the first unselected row below it.
                        If i = row_actual Then
                            i = row_actual
                            While (i < FlexGrid.Rows.Count AndAlso FlexGrid.Rows(i).Selected)
                                i = i + 1
                            End While

                            ' At the end of the grid there is no row to add, and the block keeps
                            ' its size.
                            If i < FlexGrid.Rows.Count Then FlexGrid.Rows(i).Selected = True
                            i = i + 1

                            While (i < FlexGrid.Rows.Count)
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            End While

                            For i = 1 To row_actual - 1
                                FlexGrid.Rows(i).Selected = False
                            Next

                        Else

                            ' The For bound is evaluated once before looping, so this clears rows
                            ' 1 through the block's top: rows 3 to 5 with anchor 5 give i = 3 and
                            ' leave rows 4 and 5.
                            For i = 1 To i
                                FlexGrid.Rows(i).Selected = False
                            Next

                            i = row_actual + 1
                            While (i < FlexGrid.Rows.Count)
                                FlexGrid.Rows(i).Selected = False
                                i = i + 1
                            End While
                        End If

                    ElseIf e.KeyCode = Keys.PageUp Then

                        ' Shift+PageUp selects from the first data row through the anchor and
                        ' clears everything below.
                        For i As Integer = 1 To row_actual
                            FlexGrid.Rows(i).Selected = True
                        Next
                        For i As Integer = (row_actual + 1) To (FlexGrid.Rows.Count - 1)
                            FlexGrid.Rows(i).Selected = False
                        Next

                    ElseIf e.KeyCode = Keys.PageDown Then

                        ' Shift+PageDown selects from the anchor to the last row and clears
                        ' everything above.
                        For i As Integer = 1 To (row_actual - 1)
                            FlexGrid.Rows(i).Selected = False
                        Next
                        For i As Integer = row_actual To (FlexGrid.Rows.Count - 1)
                            FlexGrid.Rows(i).Selected = True
                        Next
                    End If
                End If

            End If

        ElseIf My.Computer.Keyboard.CtrlKeyDown Then

            If e.KeyCode = Keys.Delete Then

                ' Ctrl+Delete is swallowed, so the grid never sees it.
                e.Handled = True

                ' CTRL + FLECHAS (SELECCION DE FILAS)
                '-------------------------------------

            ElseIf e.KeyCode = Keys.Up Then

                e.Handled = True
                ' Selecting the anchor first means the scans below always find a block: with
                ' nothing selected and anchor 5, Ctrl+Up ends with rows 4 and 5 selected.
                FlexGrid.Rows(row_actual).Selected = True

                Dim i As Integer
                i = row_actual
                While (i < FlexGrid.Rows.Count AndAlso FlexGrid.Rows(i).Selected)
                    i = i + 1
                End While

                i = i - 1
                ' From here the same grow and shrink rules as Shift+Up apply.
                If i = row_actual Then
                    i = row_actual
                    While (i > 1 And FlexGrid.Rows(i).Selected)
                        i = i - 1
                    End While

                    If i > 1 Then
                        FlexGrid.Rows(i).Selected = True
                        i = i - 1
                        While (i > 1)
                            FlexGrid.Rows(i).Selected = False
                            i = i - 1
                        End While

                        i = row_actual + 1
                        While (i < FlexGrid.Rows.Count)
                            FlexGrid.Rows(i).Selected = False
                            i = i + 1
                        End While
                    End If

                Else

                    While (i < FlexGrid.Rows.Count)
                        FlexGrid.Rows(i).Selected = False
                        i = i + 1
                    End While

                    For i = 1 To row_actual - 1
                        FlexGrid.Rows(i).Selected = False
                    Next

                End If

            ElseIf e.KeyCode = Keys.Down Then

                e.Handled = True
                ' Same idea as Ctrl+Up: with nothing selected and anchor 5, Ctrl+Down ends with
                ' rows 5 and 6 selected.
                FlexGrid.Rows(row_actual).Selected = True

                Dim i As Integer
                i = row_actual - 1
                While (i > 0 And FlexGrid.Rows(i).Selected)
                    i = i - 1
                End While

                i = i + 1
                If i = row_actual Then
                    i = row_actual
                    While (i < FlexGrid.Rows.Count AndAlso FlexGrid.Rows(i).Selected)
                        i = i + 1
                    End While

                    If i < FlexGrid.Rows.Count Then FlexGrid.Rows(i).Selected = True
                    i = i + 1
                    While (i < FlexGrid.Rows.Count)
                        FlexGrid.Rows(i).Selected = False
                        i = i + 1
                    End While

                    For i = 1 To row_actual - 1
                        FlexGrid.Rows(i).Selected = False
                    Next

                Else

                    ' As with Shift+Down, the bound is fixed before the loop, so rows 1 through
                    ' the block's top are cleared.
                    For i = 1 To i
                        FlexGrid.Rows(i).Selected = False
                    Next
                    i = row_actual + 1
                    While (i < FlexGrid.Rows.Count)
                        FlexGrid.Rows(i).Selected = False
                        i = i + 1
                    End While

                End If

            ElseIf e.KeyCode = Keys.PageUp Then

                ' Same ranges as Shift+PageUp and Shift+PageDown, but here the key is marked
                ' handled.
                e.Handled = True

                For i As Integer = 1 To row_actual
                    FlexGrid.Rows(i).Selected = True
                Next
                For i As Integer = (row_actual + 1) To (FlexGrid.Rows.Count - 1)
                    FlexGrid.Rows(i).Selected = False
                Next

            ElseIf e.KeyCode = Keys.PageDown Then

                e.Handled = True

                For i As Integer = 1 To (row_actual - 1)
                    FlexGrid.Rows(i).Selected = False
                Next
                For i As Integer = row_actual To (FlexGrid.Rows.Count - 1)
                    FlexGrid.Rows(i).Selected = True
                Next

            End If

        Else

            If e.KeyCode = Keys.Tab Then

                ' Plain Tab and arrow keys drop any marked rows and columns before moving.
                DeseleccionarFilas() : DeseleccionarColumnas()
                ' Tab in precio wraps to codigo of the next row; on the last row the key is left
                ' unhandled and the grid's own Tab runs.
                If FlexGrid.Col = FlexGrid.Cols("precio").Index Then
                    If FlexGrid.Row < FlexGrid.Rows.Count - 1 Then
                        e.Handled = True
                        FlexGrid.Row = (FlexGrid.Row + 1)
                        FlexGrid.Col = FlexGrid.Cols("codigo").Index
                    End If
                End If

            ElseIf e.KeyCode = Keys.Enter Then

                ' ENTER
                ' -------------------------------------

                e.Handled = True
                ' Enter becomes a queued Tab keystroke, so it follows the Tab wrap rules above;
                ' SendKeys posts it to whichever control has focus.
                SendKeys.Send("{Tab}")

            ElseIf e.KeyCode = Keys.Home Then

                'HOME
                '-------------------------------------

                e.Handled = True
                ' Home jumps to the codigo column of the same row.
                FlexGrid.Col = FlexGrid.Cols("codigo").Index

            ElseIf e.KeyCode = Keys.Left Then
                DeseleccionarFilas() : DeseleccionarColumnas()
                If FlexGrid.Col = FlexGrid.Cols("codigo").Index Then
                    e.Handled = True
                    ' Left in codigo is swallowed on row 1; on later rows it moves up one row and
                    ' queues an End keystroke for the grid.
                    If FlexGrid.Row > 1 Then
                        FlexGrid.Row = (FlexGrid.Row - 1)
                        SendKeys.Send("{End}")
                    End If
                End If

            ElseIf e.KeyCode = Keys.Right Then

                DeseleccionarFilas() : DeseleccionarColumnas()
                ' Right in precio wraps to the next row's codigo, as Tab does; on the last row the
                ' grid handles it.
                If FlexGrid.Col = FlexGrid.Cols("precio").Index Then
                    If FlexGrid.Row < FlexGrid.Rows.Count - 1 Then
                        e.Handled = True
                        FlexGrid.Row = (FlexGrid.Row + 1)
                        FlexGrid.Col = FlexGrid.Cols("codigo").Index
                    End If
                End If

            ElseIf e.KeyCode = Keys.Down Then

                DeseleccionarFilas() : DeseleccionarColumnas()
                ' When the current row is two above the last visible row, the view scrolls one row
                ' so the cursor keeps a margin from the bottom edge; this is skipped while
                ' resolucion_inferior is set.
                If FlexGrid.Row = FlexGrid.BottomRow - 2 Then
                    If Not resolucion_inferior Then
                        FlexGrid.TopRow = FlexGrid.TopRow + 1
                    End If
                End If

            ElseIf e.KeyCode = Keys.Up Then

                DeseleccionarFilas() : DeseleccionarColumnas()
                ' Mirror of Down: on the row just below the top visible one, and not on row 1, the
                ' view scrolls up one row.
                If FlexGrid.Row = (FlexGrid.TopRow + 1) Then
                    If FlexGrid.Row > 1 Then
                        If Not resolucion_inferior Then
                            FlexGrid.TopRow = FlexGrid.TopRow - 1
                        End If
                    End If
                End If

            ElseIf e.KeyCode = Keys.F2 Or e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Back Then

                ' F2, F4 and Backspace open the editor only in editable columns; elsewhere they
                ' are ignored.
                If FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
                    FlexGrid.StartEditing()
                End If
            End If
        End If

    End Sub

    Private Sub FlexGrid_LeaveEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.LeaveEdit

        If FlexGrid.Col = FlexGrid.Cols("precio").Index Then

            If Not IsNothing(FlexGrid.Editor) Then
                If FlexGrid.Editor.Text <> "" Then
                    ' Rewrites the price through CDec, which parses with the current culture, so
                    ' the editor holds a plain decimal string; empty text is left alone.
                    FlexGrid.Editor.Text = CDec(FlexGrid.Editor.Text).ToString
                End If
            End If
        End If

        ' The editing flag is cleared and the main menu's Cut, Copy and Paste are re-enabled for
        ' any column.
        editando_celda = False

        frmMain.mnuEditCut.Enabled = True
        frmMain.mnuEditCopy.Enabled = True
        frmMain.mnuEditPaste.Enabled = True

    End Sub

#End Region

#Region "Ventana y herramientas"

    ''' <summary>Relaciones padre/hijo de las descomposiciones, leídas por CargarListado.</summary>
    Private relaciones As DataTable

    Private Sub frmSpecialView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' isOpening stays true while the combos are filled and is reset after the Try, so a
            ' load error that gets logged does not leave it set.
            isOpening = True
            Me.MdiParent = frmMain
            ' CargarListado relies on this order: 0 no filter, 1 unclassified, and 2 to 4 mapping
            ' to the digits 1 to 3 in tipo.
            cbNaturaleza.Items.AddRange(New Object() {"Todas", "Sin clasificar", "Mano de obra", "Maquinaria", "Materiales"})
            cbNaturaleza.SelectedIndex = 0
            ' These texts must match the Select Case cases in CargarListado exactly.
            cbOperadorPrecio.Items.AddRange(New Object() {">=", "<=", "=", ">", "<", "<>"})
            cbOperadorPrecio.SelectedIndex = 0
            ' btReemplazar reads the index: 0 short text only, 1 long text only, 2 both.
            cbbAmbito.Items.AddRange(New Object() {"Resumen", "Texto descriptivo", "Resumen y texto descriptivo"})
            cbbAmbito.SelectedIndex = 0
            ' The leading empty entry means no parent filter; the chapter codes come after it,
            ' leaving out idx 0.
            cbPadre.Items.Add("")
            For Each fila As DataRow In LeerTabla("SELECT codigo FROM Conceptos WHERE [esCap]=True AND [idx]<>0 ORDER BY codigo").Rows
                cbPadre.Items.Add(fila("codigo").ToString)
            Next
            cbPadre.SelectedIndex = 0

            ' The use count is shown only for a price base.
            FlexGrid.Cols("uso").Visible = pmt.esBasePrecios
            ' The grid fills the width up to gbOrden and nearly the full height; the totals label
            ' sits just below it.
            FlexGrid.Size = New Size(gbOrden.Left - 7, Me.ClientSize.Height - 20)
            lblTotalConceptos.Location = New Point(4, FlexGrid.Bottom + 3)

            ' orden is assigned straight to DataView.Sort, so it must keep the "[column] ASC|DESC"
            ' form.
            orden = "[codigo] ASC"
            pbOrdenAsc.Left = 113
            pbOrdenAsc.Visible = True
            pbOrdenDesc.Visible = False
            ' The first load also fills relaciones, which PartidasCapitulo needs before any price
            ' operation.
            CargarListado()
        Catch ex As Exception
            AddLog("frmSpecialView.Load: " & ex.Message)
        End Try
        isOpening = False
    End Sub

    Private Sub tsbCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCerrar.Click
        Me.Close()
    End Sub

    Private Sub tsbMaximizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMaximizar.Click
        Me.WindowState = FormWindowState.Maximized
        tsbMaximizar.Visible = False
        tsbRestaurar.Visible = True
    End Sub

    Private Sub tsbRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRestaurar.Click
        Me.WindowState = FormWindowState.Normal
        tsbMaximizar.Visible = True
        tsbRestaurar.Visible = False
    End Sub

    Private Sub tsbMinimizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMinimizar.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>Goes to the current concept in the budget grid.</summary>
    Private Sub tsbLocalizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbLocalizar.Click
        ' Needs a data row and an open frmGrid1; the code is passed as displayed text.
        If FlexGrid.Row < 1 Or Not isOpen("frmGrid1") Then Exit Sub
        Goto_Codigo(FlexGrid.GetDataDisplay(FlexGrid.Row, "codigo"))
    End Sub

    Private Sub tsbOperar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOperar.Click
        gbReemplazar.Visible = False
        gbOperar.Visible = True
        gbOperar.BringToFront()
    End Sub

    Private Sub btCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCerrar.Click
        gbOperar.Visible = False
    End Sub

    Private Sub tsbReemplazar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbReemplazar.Click
        gbOperar.Visible = False
        gbReemplazar.Visible = True
        gbReemplazar.BringToFront()
    End Sub

    Private Sub tsbCerrarReemplazar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCerrarReemplazar.Click
        gbReemplazar.Visible = False
    End Sub

    ''' <summary>
    ''' Copies the marked concepts as loose concepts, which frmGrid1.Pegar pastes by code.
    ''' </summary>
    Private Sub tsbCopiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCopiar.Click
        ' The list starts and ends with "/", so each code is bounded on both sides: codes A1 and
        ' B2 give "/A1/B2/", and with no rows the list stays "/".
        Dim conceptos As String = "/"
        For Each f As Integer In FilasMarcadas()
            conceptos &= FlexGrid.GetDataDisplay(f, "codigo") & "/"
        Next
        ' Stored with SaveSetting under the application's CopyPaste section, together with the
        ' source budget and attachment paths; the two line lists get the empty "/" form, so only
        ' loose concepts are offered.
        SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt.rutaPresupuesto)
        SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen_adjuntos", pmt.rutaAdjuntos)
        SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")
        SaveSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", "/")
        SaveSetting("NORNEDOR", "CopyPaste", "conceptos_origen", conceptos)
    End Sub

    ''' <summary>Listing 15 prints the selected rows; with none selected, the whole list.</summary>
    Private Sub tsbImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbImprimir.Click
        ' With nothing selected, every data row is selected before the report opens and stays
        ' selected afterwards.
        If FlexGrid.Rows.Selected.Count = 0 Then
            For f As Integer = 1 To FlexGrid.Rows.Count - 1
                FlexGrid.Rows(f).Selected = True
            Next
        End If
        frmReportVC.Show()
    End Sub

    ''' <summary>
    ''' One handler serves the filter button and every kind radio button; each click reloads the
    ''' list.
    ''' </summary>
    Private Sub tsbFiltrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbFiltrar.Click, rbTodos.Click, rbCapitulos.Click, rbUnitarios.Click, rbAuxiliares.Click, rbDescompuestos.Click, rbPorcentajes.Click
        CargarListado()
    End Sub

    Private Sub rbOrden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCodigo.Click, rbDesc.Click, rbPrecio.Click
        ' Choosing a sort column always sets ascending order, and the arrow images are reset to
        ' match.
        If rbCodigo.Checked Then orden = "[codigo] ASC"
        If rbDesc.Checked Then orden = "[textocorto] ASC"
        If rbPrecio.Checked Then orden = "[precio] ASC"
        pbOrdenAsc.Visible = True
        pbOrdenDesc.Visible = False
        CargarListado()
    End Sub

    Private Sub tsbDesmarcar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDesmarcar.Click
        DeseleccionarFilas()
        DeseleccionarColumnas()
    End Sub

    Private Sub btAsignarFechaFiltro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAsignarFechaFiltro.Click
        ' tipo_fecha is set before frmDate opens.
        tipo_fecha = "FILTRO"
        frmDate.Show()
    End Sub

    ''' <summary>
    ''' Applies x, /, + and - (in that order; empty boxes are skipped) to the price of the marked
    ''' concepts, removing their decomposition. A marked chapter stands for its items when cbActuar
    ''' is ticked.
    ''' </summary>
    Private Sub btAplicar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAplicar.Click
        Try
            Dim ids As New List(Of Long)
            For Each f As Integer In FilasMarcadas()
                Dim id As Long = FlexGrid.GetData(f, "idx")
                ' Chapter rows add their items only when cbActuar is ticked and are otherwise
                ' skipped; the Contains checks make an item reached twice change only once.
                If pmt.Concepto(id).esCapitulo Then
                    If cbActuar.Checked Then PartidasCapitulo(id, ids)
                ElseIf Not ids.Contains(id) Then
                    ids.Add(id)
                End If
            Next
            frmMain.Cursor = Cursors.WaitCursor
            For Each id As Long In ids
                Dim concepto As clsConcepto = pmt.Concepto(id)
                ' Percentage concepts keep their price.
                If concepto.esPorcentaje Then Continue For
                Dim precio As Decimal = concepto.GetDataPrecio
                ' Worked example: price 10 with x 1.1, / 2, + 3 and - 0.5 gives 11, 5.5, 8.5 and
                ' then 8.00 after rounding.
                If tbMultiplicar.Text <> "" Then precio = precio * TDec(tbMultiplicar.Text)
                ' A zero divisor is skipped rather than applied.
                If tbDividir.Text <> "" AndAlso TDec(tbDividir.Text) <> 0 Then precio = precio / TDec(tbDividir.Text)
                If tbSumar.Text <> "" Then precio = precio + TDec(tbSumar.Text)
                If tbRestar.Text <> "" Then precio = precio - TDec(tbRestar.Text)
                precio = RoundDec(precio, 2)
                ' Overflow ends the loop: concepts already processed keep their new prices, later
                ' ones are untouched, and the refresh below still runs.
                If isOverFlow(precio) Then Exit For
                ' The decomposition is removed before the price is set, so the concept ends up
                ' with a fixed price.
                If concepto.Descomposicion.numeroHijos > 0 Then concepto.Descomposicion.Eliminar()
                concepto.SetPrecio(precio)
                ' Incidences are updated with the new price after it is set.
                pmt.ActualizarIncidenciasConceptoPC(id, precio)
            Next
            frmMain.Cursor = Cursors.Default
            gbOperar.Visible = False
            CargarListado()
            ' The main grid is refreshed at its current cell so it shows the new prices.
            If isOpen("frmGrid1") Then frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Catch ex As Exception
            ' The cursor is restored on failure as well.
            frmMain.Cursor = Cursors.Default
            AddLog("frmSpecialView.btAplicar_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces tbBuscar by tbReemplazar in the fields the scope names, in the marked concepts.
    ''' </summary>
    Private Sub btReemplazar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReemplazar.Click
        Try
            ' An empty search text does nothing.
            If tbBuscar.Text = "" Then Exit Sub
            Dim campos() As String = {"textocorto", "textolargo"}
            ' Both fields are the default, for scope 2; scopes 0 and 1 narrow it to one field.
            If cbbAmbito.SelectedIndex = 0 Then campos = New String() {"textocorto"}
            If cbbAmbito.SelectedIndex = 1 Then campos = New String() {"textolargo"}
            Dim total As Integer = 0
            For Each f As Integer In FilasMarcadas()
                Dim concepto As clsConcepto = pmt.Concepto(CLng(FlexGrid.GetData(f, "idx")))
                For Each campo As String In campos
                    Dim texto As String = concepto.GetDataString(campo)
                    ' Contains and Replace are case-sensitive; the whole-word test only decides
                    ' whether the field is changed, and once it is, every occurrence in it is
                    ' replaced; total counts fields, so "ab ab" becoming "cd cd" counts 1.
                    If texto.Contains(tbBuscar.Text) And (Not cbPalabrasCompletas.Checked OrElse ContienePalabraCompleta(texto, tbBuscar.Text)) Then
                        concepto.SetDataString(campo, texto.Replace(tbBuscar.Text, tbReemplazar.Text))
                        total += 1
                    End If
                Next
            Next
            CargarListado()
            ' After the reload, this refreshes the status bar and the text windows for the current
            ' row.
            ActualizarConceptoActivo()
            MessageBox.Show("Se han realizado " & total & " reemplazos.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            AddLog("frmSpecialView.btReemplazar_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>The selected rows, or the current row when none is selected.</summary>
    Private Function FilasMarcadas() As List(Of Integer)
        Dim filas As New List(Of Integer)
        ' Row 0 is the header; rows are returned in ascending order.
        For f As Integer = 1 To FlexGrid.Rows.Count - 1
            If FlexGrid.Rows(f).Selected Then filas.Add(f)
        Next
        ' Falls back to the current row; a grid with no data rows gives an empty list.
        If filas.Count = 0 And FlexGrid.Row > 0 Then filas.Add(FlexGrid.Row)
        Return filas
    End Function

    ''' <summary>Adds the items (non-chapter children) of a chapter and of its subchapters.</summary>
    Private Sub PartidasCapitulo(ByVal id_capitulo As Long, ByVal ids As List(Of Long))
        ' Reads relaciones from the last CargarListado, recursing into subchapters and adding only
        ' non-chapter children.
        For Each fila As DataRow In relaciones.Select("[padre]=" & id_capitulo)
            Dim hijo As Long = fila("hijo")
            If pmt.Concepto(hijo).esCapitulo Then
                PartidasCapitulo(hijo, ids)
            ElseIf Not ids.Contains(hijo) Then
                ids.Add(hijo)
            End If
        Next
    End Sub

    Private Function LeerTabla(ByVal sql As String) As DataTable
        Dim tabla As New DataTable
        ' Fill opens the connection if it is closed and closes it again afterwards.
        Dim da As New OleDb.OleDbDataAdapter(sql, pmt.cnn)
        da.Fill(tabla)
        Return tabla
    End Function

    ''' <summary>A mask with no * or ? matches anywhere in the value; case is ignored.</summary>
    Private Function CumpleMascara(ByVal valor As String, ByVal mascara As String) As Boolean
        ' An empty mask matches every value.
        If mascara = "" Then Return True
        ' Example: mask "hor" becomes "*HOR*" and matches "hormigón"; a mask with a wildcard, such
        ' as "H*", is anchored to the start.
        If Not mascara.Contains("*") And Not mascara.Contains("?") Then mascara = "*" & mascara & "*"
        ' Like also treats # and [ ] as pattern characters, so they act as patterns even in a mask
        ' without * or ?.
        Return valor.ToUpper Like mascara.ToUpper
    End Function

    ''' <summary>
    ''' Fills the grid with the concepts that pass the kind and nature options and the filter
    ''' masks, sorted by orden ("[column] ASC|DESC").
    ''' </summary>
    Public Sub CargarListado()
        Try
            ' UpdateDataSetPMT runs before the tables are read.
            UpdateDataSetPMT()
            ' relaciones is re-read on every load, and PartidasCapitulo walks this copy.
            relaciones = LeerTabla("SELECT padre, hijo FROM Descomposiciones")
            Dim conceptos As DataTable = LeerTabla("SELECT idx, codigo, ud, textocorto, textolargo, precio, uso, esCap, tipo, fecha FROM Conceptos WHERE [idx]<>0")
            Dim capitulos As New List(Of Long)
            ' idx 0 counts as a chapter, so relations whose parent is 0 put the child among
            ' chapter children.
            capitulos.Add(0)
            For Each c As DataRow In conceptos.Rows
                If Not IsDBNull(c("esCap")) AndAlso CBool(c("esCap")) Then capitulos.Add(c("idx"))
            Next
            Dim con_hijos As New List(Of Long)
            Dim de_capitulo As New List(Of Long)
            Dim de_concepto As New List(Of Long)
            ' con_hijos holds every concept with a child; each child goes to de_capitulo when its
            ' parent is a chapter or 0, and to de_concepto otherwise.
            For Each r As DataRow In relaciones.Rows
                con_hijos.Add(r("padre"))
                If capitulos.Contains(r("padre")) Then de_capitulo.Add(r("hijo")) Else de_concepto.Add(r("hijo"))
            Next
            ' Descendants of the chosen parent chapter.
            Dim bajo_padre As List(Of Long) = Nothing
            ' The parent filter applies only when cbPadre holds an existing code; any other text
            ' leaves bajo_padre as Nothing and filters nothing.
            If cbPadre.Text <> "" AndAlso pmt.ExisteConcepto(cbPadre.Text) Then
                bajo_padre = New List(Of Long)
                Dim pendientes As New List(Of Long)
                pendientes.Add(pmt.Concepto(cbPadre.Text).GetDataLong("idx"))
                ' Breadth-first walk through a queue; the Contains check stops a concept from
                ' being queued twice, and the parent chapter itself is not included.
                Do While pendientes.Count > 0
                    For Each r As DataRow In relaciones.Select("[padre]=" & pendientes(0))
                        If Not bajo_padre.Contains(r("hijo")) Then bajo_padre.Add(r("hijo")) : pendientes.Add(r("hijo"))
                    Next
                    pendientes.RemoveAt(0)
                Loop
            End If

            Dim vista As New DataView(conceptos)
            ' Sorting happens before filtering, so the grid keeps the order of orden.
            vista.Sort = orden
            Dim filas As New List(Of DataRowView)
            For Each c As DataRowView In vista
                Dim id As Long = c("idx")
                Dim codigo As String = c("codigo").ToString
                Dim es_cap As Boolean = capitulos.Contains(id)
                ' A concept counts as a percentage when its code contains % or &.
                Dim es_porcentaje As Boolean = codigo.Contains("%") Or codigo.Contains("&")
                If rbCapitulos.Checked And Not es_cap Then Continue For
                If rbPorcentajes.Checked And Not es_porcentaje Then Continue For
                ' rbTodos passes everything; a unit concept is neither a chapter nor a percentage
                ' and has no children.
                If rbUnitarios.Checked And (es_cap Or es_porcentaje Or con_hijos.Contains(id)) Then Continue For
                ' Decomposed concepts have children and hang from a chapter, and auxiliary ones
                ' have children and hang from a concept; a concept in both places passes either
                ' filter.
                If rbDescompuestos.Checked And (es_cap Or Not con_hijos.Contains(id) Or Not de_capitulo.Contains(id)) Then Continue For
                If rbAuxiliares.Checked And (es_cap Or Not con_hijos.Contains(id) Or Not de_concepto.Contains(id)) Then Continue For

                ' Nature digits in tipo: 1 labour, 2 machinery, 3 materials, none = unclassified.
                Dim tipo As String = c("tipo").ToString
                Select Case cbNaturaleza.SelectedIndex
                    ' Example: tipo "13" passes labour (index 2, digit 1) and materials (index 4,
                    ' digit 3) but fails unclassified.
                    Case 1 : If tipo.Contains("1") Or tipo.Contains("2") Or tipo.Contains("3") Then Continue For
                    Case 2, 3, 4 : If Not tipo.Contains(CStr(cbNaturaleza.SelectedIndex - 1)) Then Continue For
                End Select

                If Not CumpleMascara(codigo, tbCodigo.Text) Then Continue For
                If Not CumpleMascara(c("ud").ToString, tbUnidades.Text) Then Continue For
                If Not CumpleMascara(c("textocorto").ToString, tbDescripcion.Text) Then Continue For
                If Not CumpleMascara(c("textolargo").ToString, tbTexto.Text) Then Continue For
                If tbPrecio.Text <> "" Then
                    ' A null price compares as 0.
                    Dim precio As Decimal = If(IsDBNull(c("precio")), 0D, CDec(c("precio")))
                    Dim valor As Decimal = TDec(tbPrecio.Text)
                    Select Case cbOperadorPrecio.Text
                        Case ">=" : If Not precio >= valor Then Continue For
                        Case "<=" : If Not precio <= valor Then Continue For
                        Case "=" : If Not precio = valor Then Continue For
                        Case ">" : If Not precio > valor Then Continue For
                        Case "<" : If Not precio < valor Then Continue For
                        Case "<>" : If Not precio <> valor Then Continue For
                    End Select
                End If
                If tbFecha.Text <> "" Then
                    ' The filter is enabled by tbFecha being non-empty, but it compares against
                    ' dtpFechaFiltro; only dates on or after that day pass, times are ignored and
                    ' null dates fail.
                    If IsDBNull(c("fecha")) OrElse CDate(c("fecha")).Date < dtpFechaFiltro.Value.Date Then Continue For
                End If
                If bajo_padre IsNot Nothing AndAlso Not bajo_padre.Contains(id) Then Continue For
                filas.Add(c)
            Next

            ' row_actual is -1 while the grid is refilled and 0 once it is full.
            row_actual = -1
            ' The extra row is the header row 0.
            FlexGrid.Rows.Count = filas.Count + 1
            For f As Integer = 1 To filas.Count
                Dim c As DataRowView = filas(f - 1)
                FlexGrid.SetData(f, "idx", c("idx"))
                FlexGrid.SetData(f, "codigo", c("codigo").ToString)
                FlexGrid.SetData(f, "ud", c("ud").ToString)
                FlexGrid.SetData(f, "textocorto", c("textocorto").ToString)
                ' uso is copied raw, so a null stays null in the cell.
                FlexGrid.SetData(f, "uso", c("uso"))
                FlexGrid.SetData(f, "precio", If(IsDBNull(c("precio")), 0D, CDec(c("precio"))))
            Next
            lblTotalConceptos.Text = "Total conceptos: " & filas.Count
            row_actual = 0
        Catch ex As Exception
            AddLog("frmSpecialView.CargarListado: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current row's concept again after a change: its cells, the status bar and the
    ''' text windows.
    ''' </summary>
    Public Sub ActualizarConceptoActivo()
        Try
            ' On the header row there is no concept, so nothing is refreshed.
            If FlexGrid.Row < 1 Then Exit Sub
            Dim concepto As clsConcepto = pmt.Concepto(CLng(FlexGrid.GetData(FlexGrid.Row, "idx")))
            FlexGrid.SetData(FlexGrid.Row, "codigo", concepto.GetDataCodigo)
            FlexGrid.SetData(FlexGrid.Row, "ud", concepto.GetDataString("ud"))
            FlexGrid.SetData(FlexGrid.Row, "textocorto", concepto.GetDataString("textocorto"))
            FlexGrid.SetData(FlexGrid.Row, "precio", concepto.GetDataPrecio)
            ' id_textolargo is set before the open text windows reload.
            id_textolargo = concepto.GetDataLong("idx")
            frmMain.ActualizarBarraEstado(concepto.GetDataCodigo, concepto.GetDataTextoLargo)
            If isOpen("frmLongText") Then frmLongText.CargarTexto()
            If isOpen("frmNotes") Then frmNotes.CargarTexto()
        Catch ex As Exception
            AddLog("frmSpecialView.ActualizarConceptoActivo: " & ex.Message)
        End Try
    End Sub

#End Region


End Class
