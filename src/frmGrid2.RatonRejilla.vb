' Mouse and keyboard handling for the decomposition grid: it drives a code-prediction list while a
' cell is being edited, manages row selection by click, Ctrl, Shift and drag, and sets up the
' right-click menu. Grid rows 0 and 1 are treated as header rows, and the last grid row is a blank
' row used to add records. The handlers share form-level state: row_actual, col_actual and
' id_linea_actual are kept current by RowColChange and read by the mouse and edit handlers.
' editando_celda and predecir_codigo are set when editing starts and ends, and seleccionando_filas
' and fila_sel are set by MouseDown, advanced by MouseMove and cleared by MouseUp.
' CogerTextoSuperior and InsertarRegistro are public entry points that reuse the same row and
' column state.
#Region "Imports"
Imports C1.Win.C1FlexGrid
#End Region

Partial Public Class frmGrid2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Items of the grid's context menu, prepared by the right-click branch of FlexGrid_MouseDown:
    ''' the send item's text and the check marks of the four nature items.
    ''' </summary>
    Friend WithEvents mnuOpcionesRejillaEnviar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaNaturaleza As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNaturaleza1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNaturaleza2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNaturaleza3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNaturaleza0 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Panel1 holds lbPredict, the list of suggested codes; while Panel1 is visible, KeyDownEdit
    ''' takes over the navigation keys.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbPredict As System.Windows.Forms.ListBox

#Region "declaraciones"
    ''' <summary>
    ''' Anchor row for mouse row selection, set in MouseDown and moved along by MouseMove while
    ''' dragging.
    ''' </summary>
    Dim fila_sel As Integer
    ''' <summary>
    ''' Row under the pointer during a drag selection; -1 when the pointer is not over a row.
    ''' </summary>
    Dim fila_add As Integer
    ''' <summary>
    ''' While True, RowColChange returns at once, so the row and column state is not updated.
    ''' </summary>
    Dim cargando_datos As Boolean
#End Region

#Region "eventos rejilla"
    ''' <summary>
    ''' Lets the user move through lbPredict and accept a suggestion without leaving the cell
    ''' editor.
    ''' </summary>
    Private Sub FlexGrid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles FlexGrid.KeyDownEdit
        Try
            With lbPredict
                ' With the panel hidden, no key is intercepted and the editor behaves normally.
                If Panel1.Visible Then
                    If e.KeyCode = Keys.Down Then 'Down Arrow
                        lbPredict.BackColor = Color.Beige
                        ' Handled keeps the key from reaching the editor, so the arrow moves the
                        ' list selection instead of the grid cell.
                        e.Handled = True
                        If .SelectedIndex < .Items.Count - 1 Then
                            .SelectedIndex += 1
                        End If
                    ElseIf e.KeyCode = Keys.Next Then 'Page Donw
                        lbPredict.BackColor = Color.Beige
                        e.Handled = True
                        ' Page step of 16. With 40 items at index 20 it goes to 36; at index 23
                        ' the test 23 < 23 fails and it jumps to the last item, 39.
                        If .SelectedIndex < .Items.Count - 17 Then
                            .SelectedIndex += 16
                        Else
                            .SelectedIndex = .Items.Count - 1
                        End If
                    ElseIf e.KeyCode = Keys.Up Then 'Up Arrow
                        e.Handled = True
                        If .SelectedIndex > 0 Then
                            .SelectedIndex -= 1
                        End If
                    ElseIf e.KeyCode = Keys.Prior Then 'Page UP
                        e.Handled = True
                        ' Page step back of 16. Index 18 goes to 2, while index 17 or lower goes
                        ' straight to 0.
                        If .SelectedIndex > 17 Then
                            .SelectedIndex -= 16
                        Else
                            .SelectedIndex = 0
                        End If
                    ElseIf e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Right Then
                        ' Tab or Right arrow accepts the highlighted suggestion only when one is
                        ' selected, then commits the cell.
                        If .Items.Count > 0 And .SelectedIndex > -1 Then 'Tab
                            e.Handled = True
                            Dim textoitem As String = .SelectedItem.ToString()
                            ' Items are read as "code description", and the code is the text
                            ' before the first space. An item with no space makes Substring throw,
                            ' and the exception is only logged.
                            Dim codigo As String = textoitem.Substring(0, textoitem.IndexOf(" "))
                            FlexGrid.Editor.Text = codigo
                            Me.FlexGrid.FinishEditing()
                        End If
                    ElseIf e.KeyCode = Keys.Enter And .SelectedIndex > -1 Then
                        e.Handled = True
                        Dim textoitem As String = .SelectedItem.ToString()
                        Dim codigo As String = textoitem.Substring(0, textoitem.IndexOf(" "))

                        ' A chapter code keeps the editor open, puts the code in it with the caret
                        ' at the end, and refreshes the list so the user can keep typing below
                        ' that chapter; any other code is committed.
                        If db_pmt.Concepto(codigo).esCapitulo Then
                            Me.FlexGrid.StartEditing()

                            FlexGrid.Editor.Text = codigo
                            SendKeys.Send("{End}")

                            ActualizarDesplegable()
                        Else
                            FlexGrid.Editor.Text = codigo
                            Me.FlexGrid.FinishEditing()
                        End If
                    ElseIf e.KeyCode = Keys.Escape Then
                        e.Handled = True
                        ' Escape switches prediction off for the rest of this edit; LeaveEdit
                        ' reads the setting back in when the edit ends.
                        predecir_codigo = False
                        Panel1.Visible = False
                    End If
                End If
            End With
        Catch ex As Exception
            modTools.AddLog("frmGrid2.FlexGrid_KeyDownEdit: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the prediction list after each keystroke in the code column.
    ''' </summary>
    Private Sub FlexGrid_KeyUpEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles FlexGrid.KeyUpEdit
        Try
            ' In the code column, a typed comma is erased with a backspace and replaced by a
            ' period.
            If e.Col = FlexGrid.Cols("codigo").Index And e.KeyCode = Keys.Oemcomma Then
                SendKeys.Send(vbBack) : SendKeys.Send(".")
            End If
            If predecir_codigo And e.Col = FlexGrid.Cols("codigo").Index Then
                ' Navigation keys are left out, so moving through the list in KeyDownEdit does not
                ' also refresh it.
                If Not e.KeyCode = Keys.Down And Not e.KeyCode = Keys.Up And Not e.KeyCode = Keys.Left And Not e.KeyCode = Keys.Right And Not e.KeyCode = Keys.Next And Not e.KeyCode = Keys.Prior Then
                    ActualizarDesplegable()
                End If
            End If
        Catch ex As Exception
            modTools.AddLog("frmGrid2.FlexGrid_KeyUpEdit: " & ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_LeaveEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.LeaveEdit
        ' Columns to the right of textocorto are numeric; their text is normalized through TDec,
        ' and an empty editor is left empty.
        If col_actual > Me.FlexGrid.Cols("textocorto").Index Then
            If Not IsNothing(FlexGrid.Editor) Then
                If Not FlexGrid.Editor.Text = "" Then
                    FlexGrid.Editor.Text = TDec(FlexGrid.Editor.Text).ToString
                End If
            End If
        End If
        ' Undoes what StartEdit disabled, so cut, copy and paste work again outside the editor.
        editando_celda = False
        frmMain.mnuEditCut.Enabled = True
        frmMain.mnuEditCopy.Enabled = True
        frmMain.mnuEditPaste.Enabled = True

        'predicción de código
        predecir_codigo = GetSetting("NORNEDOR", "CfgUser", "confPredCodigo", "SI") = "SI"
        ' tmrPredict is started only when the list was showing with an item selected; the panel is
        ' hidden in every case.
        If Panel1.Visible Then
            If lbPredict.SelectedIndex >= 0 Then
                tmrPredict.Enabled = True
            End If
        End If
        Panel1.Visible = False
    End Sub

    ''' <summary>
    ''' Left button: handles header, footer and row-header clicks and multi-row selection. Right
    ''' button: moves the cursor to the clicked cell and prepares the context menu for the current
    ''' selection.
    ''' </summary>
    Private Sub FlexGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseDown
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left Then 'BOTON IZQUIERDO
                ' Without Ctrl, each left click starts from an empty selection, so Ctrl is what
                ' lets selections build up.
                If Not My.Computer.Keyboard.CtrlKeyDown Then
                    DeseleccionarFilas()
                    DeseleccionarColumnas()
                End If
                'CABECERA
                If e.Y < Me.FlexGrid.Rows(2).Top Then
                    ' The area above Rows(2) is the header. A click there left of the idx column
                    ' selects every row except the blank last one, because the loop ends at Count
                    ' - 2.
                    click_out = True
                    If e.X < FlexGrid.Cols("idx").Left Then
                        For r As Integer = 0 To FlexGrid.Rows.Count - 2
                            FlexGrid.Rows(r).Selected = True
                        Next
                    End If
                    Exit Sub
                End If
                'PIE
                If e.Y > FlexGrid.Rows(Me.FlexGrid.BottomRow).Bottom Then
                    ' A click below the last visible row is in the footer and changes nothing
                    ' else.
                    click_out = True
                    Exit Sub
                End If
                'FILAS
                If e.X < FlexGrid.Cols("codigo").Left Then
                    'CLICK EN EL ROWHEADER
                    'seleccionar varias filas
                    seleccionando_filas = True
                    ' A click in the row header starts a drag selection that MouseMove continues
                    ' from fila_sel.
                    fila_sel = FlexGrid.Row
                    If My.Computer.Keyboard.ShiftKeyDown Then
                        For f As Integer = FlexGrid.Selection.TopRow To FlexGrid.Selection.BottomRow
                            FlexGrid.Rows(f).Selected = True
                        Next
                        ' After a Shift range selection, the anchor moves to the end of the range
                        ' opposite the current row, so a drag continues from the far end.
                        If fila_sel = FlexGrid.Selection.TopRow Then
                            fila_sel = FlexGrid.Selection.BottomRow
                        Else
                            fila_sel = FlexGrid.Selection.TopRow
                        End If
                    ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                        ' Ctrl toggles only the clicked row and keeps the rest of the selection.
                        FlexGrid.Rows(fila_sel).Selected = Not FlexGrid.Rows(fila_sel).Selected
                    Else
                        'seleccionar sólo una fila
                        If fila_sel = FlexGrid.Rows.Count - 1 Then
                            ' A click on the header of the blank last row adds a record instead of
                            ' selecting it; a failure is logged and shown, not rethrown.
                            Try
                                AñadirRegistro()
                            Catch ex As Exception
                                modTools.AddLog("frmGrid2.FlexGrid_MouseDown: " & ex.Message)
                                MessageBox.Show("Error al añadir un nuevo registro. Consulte al servicio técnico.")
                            End Try
                        Else
                            FlexGrid.Rows(fila_sel).Selected = True
                        End If
                    End If
                ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                    'CLICK EN UNA CELDA CON TECLA CTRL
                    'seleccionar varias filas
                    seleccionando_filas = True
                    ' Ctrl-click inside a cell also toggles its whole row and starts a drag
                    ' selection.
                    fila_sel = FlexGrid.Row
                    FlexGrid.Rows(fila_sel).Selected = Not FlexGrid.Rows(fila_sel).Selected
                End If

            ElseIf e.Button = MouseButtons.Right Then 'BOTON DERECHO
                ' Right clicks on the header rows are ignored.
                If e.Y < Me.FlexGrid.Rows(2).Top Then
                    Exit Sub
                End If

                Dim r As Rectangle = Me.FlexGrid.GetCellRect(Me.FlexGrid.Row, Me.FlexGrid.Col)
                Dim h As Integer = r.Height
                ' Estimates the row under the pointer from the current cell's height. With
                ' Rows(2).Top = 40, h = 20, e.Y = 105 and TopRow = 2, it gives 65 \ 20 + 2 = 5.
                ' The estimate only guards the move, and the row actually set is MouseRow.
                Dim fila_cursor As Integer = (e.Y - Me.FlexGrid.Rows(2).Top) \ h + FlexGrid.TopRow
                If fila_cursor < Me.FlexGrid.Rows.Count Then
                    Me.FlexGrid.Row = FlexGrid.MouseRow
                End If

                ' Between the code and imp_real columns, walks right from codigo until a column's
                ' right edge passes the pointer and makes it current. This relies on those columns
                ' lying left to right in index order.
                If e.X > FlexGrid.Cols("codigo").Left And e.X < FlexGrid.Cols("imp_real").Right Then
                    Dim col_cursor As Integer = FlexGrid.Cols("codigo").Index
                    Do While e.X > FlexGrid.Cols(col_cursor).Right
                        col_cursor += 1
                    Loop
                    FlexGrid.Col = col_cursor
                End If

                'accedemos al menú de naturaleza
                mnuNaturaleza0.CheckState = CheckState.Unchecked
                ' All nature checks are cleared and the submenu is disabled; the branches below
                ' re-enable it and check at most one item.
                mnuNaturaleza1.CheckState = CheckState.Unchecked
                mnuNaturaleza2.CheckState = CheckState.Unchecked
                mnuNaturaleza3.CheckState = CheckState.Unchecked
                mnuOpcionesRejillaNaturaleza.Enabled = False

                ' Right-clicking an unselected row drops the other selections; on a selected row
                ' they are kept, but the blank last row is taken out.
                If Not FlexGrid.Rows(FlexGrid.Row).Selected Then
                    DeseleccionarFilas()
                Else
                    FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
                End If

                If e.X < FlexGrid.Cols("codigo").Left Then
                    FlexGrid.Rows(FlexGrid.Row).Selected = True
                End If

                ' With nothing selected, the current row is selected unless it is the blank row,
                ' so the count test below sees at least one row in every other case.
                If FlexGrid.Rows.Selected.Count = 0 Then
                    If Not FlexGrid.Row = Me.FlexGrid.Rows.Count - 1 Then
                        FlexGrid.Rows(FlexGrid.Row).Selected = True
                    End If
                End If

                ' The reference nature comes from the child concept of the clicked line, or "0"
                ' when id_linea_actual is 0. Digits are tested in the order 1, 2, 3, so a type
                ' containing both 1 and 3 counts as 1.
                If FlexGrid.Rows.Selected.Count > 1 Then 'más de 1 fila seleccionada. Ver cuál es la naturaleza correcta
                    mnuOpcionesRejillaNaturaleza.Enabled = True
                    Dim lineaactual As BrateTo.clsPartida
                    Dim id_linea_actual2 As Long
                    'se coge el valor de naturaleza de la linea en que se pulsó el botón derecho (seleccionada)
                    Dim tipo_nat As String
                    If id_linea_actual = 0 Then
                        tipo_nat = "0"
                    Else
                        'naturaleza del hijo
                        lineaactual = pmt.Partida(id_linea_actual)
                        id_linea_actual2 = lineaactual.GetDataLong("hijo")
                        With pmt.Concepto(id_linea_actual2)
                            Dim temporal As String = .GetDataTipo
                            If temporal.Contains("1") Then
                                tipo_nat = "1"
                            ElseIf temporal.Contains("2") Then
                                tipo_nat = "2"
                            ElseIf temporal.Contains("3") Then
                                tipo_nat = "3"
                            Else
                                tipo_nat = "0"
                            End If
                        End With
                    End If

                    'se comprueba la naturaleza de las líneas seleccionadas. Si alguna no coincide, entonces se supone que no hay naturaleza en común
                    Dim temp As String = ""
                    ' Rows with idx of 0 or less are skipped. One mismatch sets tipo_nat to "",
                    ' and since temp is always a digit, it stays "" for the rest of the loop.
                    For f As Integer = 0 To FlexGrid.Rows.Count - 1
                        If FlexGrid.Rows(f).Selected Then
                            Dim id_linea_fila As Long = CLng(FlexGrid.GetData(f, "idx"))
                            If id_linea_fila > 0 Then
                                id_linea_actual2 = CLng(FlexGrid.GetData(f, "hijo"))
                                With pmt.Concepto(id_linea_actual2)
                                    temp = .GetDataTipo
                                    If temp.Contains("1") Then
                                        temp = "1"
                                    ElseIf temp.Contains("2") Then
                                        temp = "2"
                                    ElseIf temp.Contains("3") Then
                                        temp = "3"
                                    Else
                                        temp = "0"
                                    End If
                                    If Not tipo_nat = temp Then
                                        tipo_nat = ""
                                    End If
                                End With
                            End If
                        End If
                    Next

                    ' When tipo_nat is "" no nature is checked, showing that the selected lines
                    ' have none in common.
                    If tipo_nat = "0" Then
                        mnuNaturaleza0.CheckState = CheckState.Checked
                    ElseIf tipo_nat = "1" Then
                        mnuNaturaleza1.CheckState = CheckState.Checked
                    ElseIf tipo_nat = "2" Then
                        mnuNaturaleza2.CheckState = CheckState.Checked
                    ElseIf tipo_nat = "3" Then
                        mnuNaturaleza3.CheckState = CheckState.Checked
                    End If

                ElseIf id_linea_actual > 0 Then 'una fila seleccionada, y hace falta que no sea la última.
                    ' A single selected line with a positive id gets the submenu, with its child
                    ' concept's nature checked; nature 0 is the fallback.
                    mnuOpcionesRejillaNaturaleza.Enabled = True

                    Dim lineaactual As BrateTo.clsPartida
                    lineaactual = pmt.Partida(id_linea_actual)
                    Dim id_linea_actual2 As Long = lineaactual.GetDataLong("hijo")
                    With pmt.Concepto(id_linea_actual2)
                        Dim tipo_nat As String = .GetDataTipo
                        'SUPER USUARIO
                        If version_super_usuario And pmt.esBasePrecios And .GetDataCodigo.StartsWith("U") Then
                            ' The alternative wording is used only when all three hold: super-user
                            ' mode, the open file is a price base, and the concept code starts
                            ' with "U".
                            mnuOpcionesRejillaEnviar.Text = "Añadir a su capítulo de unitarios"
                        Else
                            mnuOpcionesRejillaEnviar.Text = "Enviar a la base de precios"
                        End If
                        If tipo_nat.Contains("1") Then
                            mnuNaturaleza1.CheckState = CheckState.Checked
                        ElseIf tipo_nat.Contains("2") Then
                            mnuNaturaleza2.CheckState = CheckState.Checked
                        ElseIf tipo_nat.Contains("3") Then
                            mnuNaturaleza3.CheckState = CheckState.Checked
                        Else
                            mnuNaturaleza0.CheckState = CheckState.Checked
                        End If
                    End With

                Else
                    ' The blank row, or a line without a positive id, gets both menu items
                    ' disabled and the default send text.
                    mnuOpcionesRejillaNaturaleza.Enabled = False
                    mnuOpcionesRejillaEnviar.Enabled = False
                    mnuOpcionesRejillaEnviar.Text = "Enviar a la base de precios"
                End If
            End If
        Catch ex As Exception
            modTools.AddLog("frmGrid2.FlexGrid_MouseDown: " & ex.Message)
            MessageBox.Show("Error en la rejilla de descomposición. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' While a drag selection is active, extends or shrinks the marked rows as the pointer crosses
    ''' them.
    ''' </summary>
    Private Sub FlexGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseMove
        If seleccionando_filas Then
            fila_add = FlexGrid.MouseRow
            If fila_add = -1 Then Exit Sub
            If Not fila_add = fila_sel Then
                ' Moving back onto a row that is already selected unmarks the row just left. For
                ' example, with the anchor at 5, moving to 6 selects 6, and moving back to 5
                ' unselects 6.
                If FlexGrid.Rows(fila_add).Selected Then
                    FlexGrid.Rows(fila_sel).Selected = False
                Else
                    FlexGrid.Rows(fila_add).Selected = True
                End If
                fila_sel = fila_add
            End If

            ' Every row inside the grid's own Selection range is then marked, so fast moves that
            ' skip rows leave no gaps.
            For f As Integer = 0 To Me.FlexGrid.Rows.Count - 1
                If FlexGrid.Selection.ContainsRow(f) Then
                    Me.FlexGrid.Rows(f).Selected = True
                End If
            Next
        End If
    End Sub

    Private Sub FlexGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseUp
        ' Ends any drag selection started in MouseDown.
        seleccionando_filas = False
        If Not frmMain.ActiveMdiChild.Name = "frmGrid2" Then
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Keeps row_actual, col_actual, id_linea_actual and texto_anterior in step with the grid
    ''' cursor.
    ''' </summary>
    Private Sub FlexGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.RowColChange
        If cargando_datos Or insertando_fila_vacia Then Exit Sub
        ' This tests the value left from the previous move, before row_actual is updated below.
        If row_actual < 2 Then Exit Sub
        ' Columns up to posicion are not meant to hold the cursor, so it is put back on the last
        ' accepted column.
        If Me.FlexGrid.Col <= Me.FlexGrid.Cols("posicion").Index Then
            Me.FlexGrid.Col = col_actual
        End If
        If row_actual <> FlexGrid.Row Then
            row_actual = FlexGrid.Row
        End If
        col_actual = FlexGrid.Col
        'se consulta el id_linea actual y el texto actual
        If (row_actual > 1) And (FlexGrid.Rows.Count > 2) Then
            ' The line id comes from the hidden idx column, and the cell's display text is kept in
            ' texto_anterior. With no data rows the id becomes -1.
            id_linea_actual = CLng(FlexGrid.GetData(row_actual, "idx"))
            texto_anterior = FlexGrid.GetDataDisplay(row_actual, col_actual)
        Else
            id_linea_actual = -1
        End If

        ' tmrEditOpen is restarted after every accepted cursor move.
        tmrEditOpen.Enabled = True
    End Sub

    Private Sub FlexGrid_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.StartEdit
        ' Cut, copy and paste stay disabled until LeaveEdit turns them back on.
        editando_celda = True
        frmMain.mnuEditCut.Enabled = False
        frmMain.mnuEditCopy.Enabled = False
        frmMain.mnuEditPaste.Enabled = False

        'El texto del código cada vez que se entra en edición
        Dim codigo As String = FlexGrid.GetDataDisplay(FlexGrid.Row, FlexGrid.Cols("codigo").Index)
        ' Columns to the right of the code column cannot be edited while the row has no code: the
        ' edit is cancelled, closed and the user is told why.
        If col_actual > FlexGrid.Cols("codigo").Index And codigo = "" Then 'si está editando el código y no tiene texto
            e.Cancel = True
            editando_celda = False
            FlexGrid.FinishEditing()
            MessageBox.Show("Debe indicar primero un código", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor on the current cell, filled with the value from the row above; it does
    ''' nothing on a column that does not allow editing.
    ''' </summary>
    Public Sub CogerTextoSuperior()
        If Not Me.FlexGrid.Cols(Me.FlexGrid.Col).AllowEditing Then Exit Sub
        Dim posicion As Integer = CInt(FlexGrid.GetData(Me.FlexGrid.Row, "posicion"))
        Dim valor As String
        Dim fila As Integer

        ' The value depends on the row's posicion. Position 0 copies from the last record at Count
        ' - 2. Position 1 copies the code, unit or short text of the parent concept at the end of
        ' ruta_grid2, and other columns get "". Higher positions copy from row_actual - 1, and
        ' negative positions get "".
        If posicion = 0 Then 'primera fila (fila en blanco), se coge el último registro
            fila = Me.FlexGrid.Rows.Count - 2
            valor = Me.FlexGrid.GetDataDisplay(fila, col_actual)
        ElseIf posicion = 1 Then 'fila del padre
            Dim id_lineapadre As Long = CLng(GetLastNode(ruta_grid2))
            Dim lineapadre As BrateTo.clsConcepto = pmt.Concepto(id_lineapadre)
            If col_actual = Me.FlexGrid.Cols("codigo").Index Then
                valor = lineapadre.GetDataCodigo
            ElseIf col_actual = Me.FlexGrid.Cols("ud").Index Then
                valor = lineapadre.GetDataUnidades
            ElseIf col_actual = Me.FlexGrid.Cols("textocorto").Index Then
                valor = lineapadre.GetDataTextoCorto
            Else
                valor = ""
            End If
        ElseIf posicion > 1 Then 'resto de filas
            valor = Me.FlexGrid.GetDataDisplay(row_actual - 1, col_actual)
        Else
            valor = ""
        End If

        Me.FlexGrid.StartEditing()
        ' If setting the editor's text or focus fails, the error is swallowed and focus goes back
        ' to the grid and the form.
        Try
            Me.FlexGrid.Editor.Text = valor
            Me.FlexGrid.Editor.Focus()
        Catch ex As Exception
            Me.FlexGrid.Focus()
            Me.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a line above the current row in the parent concept's decomposition and renumbers the
    ''' grid's posicion column to match.
    ''' </summary>
    Public Sub InsertarRegistro()
        Dim id_padre As Long = CLng(GetLastNode(ruta_grid2))
        Dim padre As BrateTo.clsConcepto = pmt.Concepto(id_padre)
        Dim fila_actual As Integer = Me.FlexGrid.Row
        DeseleccionarFilas()

        ' The dataset is saved before NuevoCambio and the position shift, then cleared once the
        ' shift is done.
        pmt.UpdateDataSet("Descomposiciones")

        NuevoCambio("frmGrid2")
        ' Grid row r holds position r - 1, so fila_actual - 1 is the position at which the
        ' existing lines are shifted up by one.
        padre.Descomposicion.IncrementarPosiciones(fila_actual - 1)

        pmt.ClearDataSet("Descomposiciones")

        AñadirRegistro()
        ' Rewrites posicion as f - 1 from the current row down. For example, inserting at row 4
        ' gives row 4 position 3 and row 5 position 4. The blank last row is left out.
        For f As Integer = fila_actual To Me.FlexGrid.Rows.Count - 2
            Me.FlexGrid.SetData(f, "posicion", f - 1)
        Next
        Me.FlexGrid.Refresh()
    End Sub
#End Region

End Class
