' Handles mouse and edit events on the grid and writes edited cells back to the concept objects. A
' left click on the header row finds the column under the pointer, flips the sort held in orden
' between ASC and DESC, reloads the listing and moves the sort arrow. MouseUp then returns to the
' row whose code was current before the reload. A click left of the codigo column starts row
' selection, which MouseMove extends while seleccionando_filas is set and MouseUp ends.
' RowColChange keeps row_actual, col_actual and texto_anterior current, and ActualizarCampo
' validates an edit against texto_anterior before storing it or restoring the old text.
Imports System.Runtime.InteropServices.ComTypes
Imports C1.Win.C1FlexGrid

Partial Public Class frmSpecialView
    Inherits System.Windows.Forms.Form

#Region "Variables"

    ''' <summary>
    ''' Column index recorded by RowColChange; ActualizarCampo writes accepted values to it, and a
    ''' header click copies it into col_anterior.
    ''' </summary>
    Private col_actual As Integer
    ''' <summary>
    ''' Set when a left click lands on the header row or below the last visible row; it is only ever
    ''' assigned here.
    ''' </summary>
    Private click_out As Boolean
    ''' <summary>
    ''' True from a row-selecting MouseDown until the next MouseUp; MouseMove extends the row
    ''' selection only while it is set.
    ''' </summary>
    Private seleccionando_filas As Boolean
    ''' <summary>
    ''' Anchor row for drag selection; MouseMove moves it to each new row the pointer enters.
    ''' </summary>
    Private fila_sel As Integer
    Private fila_add As Integer
    ''' <summary>
    ''' Sort expression of the form "[column] ASC" or "[column] DESC", passed on through
    ''' CargarListado's reload.
    ''' </summary>
    Private orden As String
    ''' <summary>
    ''' Code of the current row, saved before a header-click reload so that MouseUp can find the
    ''' same record in the new order.
    ''' </summary>
    Private codigo_actual As String
    Private col_anterior As Integer
    ''' <summary>
    ''' True only between a header-row MouseDown and the MouseUp that follows it; every MouseDown
    ''' resets it first.
    ''' </summary>
    Private click_on_title As Boolean
    ''' <summary>
    ''' While true, RowColChange ignores cursor moves.
    ''' </summary>
    Private isOpening As Boolean

    Friend WithEvents pbOrdenDesc As System.Windows.Forms.PictureBox
    Friend WithEvents pbOrdenAsc As System.Windows.Forms.PictureBox
    Friend WithEvents tsbFiltrar As System.Windows.Forms.ToolStripButton
    Friend WithEvents rbDesc As System.Windows.Forms.RadioButton
    Friend WithEvents rbCodigo As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrecio As System.Windows.Forms.RadioButton

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Left button: the header row sorts, the space below the last row does nothing, and the area
    ''' left of codigo selects rows. Right button: moves the cursor to the clicked cell and makes
    ''' sure some row is selected.
    ''' </summary>
    Private Sub FlexGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseDown

        click_on_title = False

        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' Without Ctrl a click replaces the previous selection; with Ctrl, selected rows and
            ' columns are kept so the click adds to them.
            If Not My.Computer.Keyboard.CtrlKeyDown Then

                DeseleccionarFilas()
                DeseleccionarColumnas()

            End If

            ' The bottom edge of row 0 separates the header from the data rows.
            If e.Y < FlexGrid.Rows(0).Bottom Then

                click_out = True

                ' Saved only when a data row is current; MouseUp uses both values to return to the
                ' same record after the sort reloads the rows.
                If row_actual > 0 Then
                    codigo_actual = FlexGrid.GetDataDisplay(row_actual, "codigo")
                    col_anterior = col_actual
                End If

                click_on_title = True

                Dim nuevo_col_sel As Integer

                ' Clicking the header left of codigo selects every row, the header row included,
                ' and does no sorting.
                If e.X < FlexGrid.Cols("codigo").Left Then

                    For filas As Integer = 0 To FlexGrid.Rows.Count - 1
                        FlexGrid.Rows(filas).Selected = True
                    Next

                    Exit Sub

                ElseIf e.X < FlexGrid.Cols("ud").Left Then
                    ' Each sort arrow sits at a fixed pixel offset over its column's header. The
                    ' radio buttons mirror the sort key, and for ud none of them stays checked.
                    pbOrdenAsc.Left = 113
                    pbOrdenDesc.Left = 113
                    rbPrecio.Checked = False
                    rbDesc.Checked = False
                    rbCodigo.Checked = True

                    ' Example: "[codigo] ASC" becomes "[codigo] DESC"; any other value, including
                    ' a sort on a different column, becomes "[codigo] ASC".
                    If orden = "[codigo] ASC" Then
                        orden = "[codigo] DESC"
                    Else
                        orden = "[codigo] ASC"
                    End If

                    nuevo_col_sel = FlexGrid.Cols("codigo").Index

                ElseIf e.X < FlexGrid.Cols("textocorto").Left Then
                    pbOrdenAsc.Left = 167
                    pbOrdenDesc.Left = 167
                    rbPrecio.Checked = False
                    rbDesc.Checked = False
                    rbCodigo.Checked = False

                    If orden = "[ud] ASC" Then
                        orden = "[ud] DESC"
                    Else
                        orden = "[ud] ASC"
                    End If

                    nuevo_col_sel = FlexGrid.Cols("ud").Index

                ElseIf e.X < FlexGrid.Cols("precio").Left Then

                    ' When uso is shown it lies between textocorto and precio, so its left edge
                    ' tells the two apart. Sorting by uso leaves the radio buttons as they are.
                    If FlexGrid.Cols("uso").Visible Then

                        If e.X < FlexGrid.Cols("uso").Left Then
                            pbOrdenAsc.Left = 378
                            pbOrdenDesc.Left = 378
                            rbPrecio.Checked = False
                            rbDesc.Checked = True
                            rbCodigo.Checked = False

                            If orden = "[textocorto] ASC" Then
                                orden = "[textocorto] DESC"
                            Else
                                orden = "[textocorto] ASC"
                            End If

                            nuevo_col_sel = FlexGrid.Cols("textocorto").Index

                        Else

                            pbOrdenAsc.Left = 418
                            pbOrdenDesc.Left = 418

                            If orden = "[uso] ASC" Then
                                orden = "[uso] DESC"
                            Else
                                orden = "[uso] ASC"
                            End If

                            nuevo_col_sel = FlexGrid.Cols("uso").Index

                        End If

                    Else

                        pbOrdenAsc.Left = 378
                        pbOrdenDesc.Left = 378
                        rbPrecio.Checked = False
                        rbCodigo.Checked = False
                        rbDesc.Checked = True

                        If orden = "[textocorto] ASC" Then
                            orden = "[textocorto] DESC"
                        Else
                            orden = "[textocorto] ASC"
                        End If

                        nuevo_col_sel = FlexGrid.Cols("textocorto").Index

                    End If

                ElseIf e.X < FlexGrid.Cols("precio").Right Then
                    ' The arrow's position over precio depends on pmt.esBasePrecios: 577 pixels
                    ' when it is set, 537 when it is not.
                    If pmt.esBasePrecios Then
                        pbOrdenAsc.Left = 577
                        pbOrdenDesc.Left = 577
                    Else
                        pbOrdenAsc.Left = 537
                        pbOrdenDesc.Left = 537
                    End If

                    rbDesc.Checked = False
                    rbCodigo.Checked = False
                    rbPrecio.Checked = True

                    If orden = "[precio] ASC" Then
                        orden = "[precio] DESC"
                    Else
                        orden = "[precio] ASC"
                    End If

                    nuevo_col_sel = FlexGrid.Cols("precio").Index

                Else

                    ' Clicks right of the precio column change nothing.
                    Exit Sub

                End If

                ' None of the sort expressions contains "ASC" inside "DESC", so exactly one arrow
                ' is shown.
                pbOrdenAsc.Visible = orden.Contains("ASC")
                pbOrdenDesc.Visible = orden.Contains("DESC")

                ' The reload applies the new order. The cursor then goes to the first data row of
                ' the sorted column, and MouseUp later replaces it with the saved row and column.
                CargarListado()

                DeseleccionarColumnas()

                If FlexGrid.Rows.Count > 1 Then FlexGrid.Row = 1
                FlexGrid.Col = nuevo_col_sel

                Exit Sub

            End If

            ' A click below the last visible row leaves the selection untouched.
            If e.Y > FlexGrid.Rows(FlexGrid.BottomRow).Bottom Then

                click_out = True

                Exit Sub

            End If

            Dim fila_i As Integer
            Dim fila_f As Integer

            ' In the row selector area, Shift extends the selection, Ctrl toggles the row, and a
            ' plain click selects the row.
            If e.X < FlexGrid.Cols("codigo").Left Then

                seleccionando_filas = True

                fila_sel = FlexGrid.Row

                ' Every row in the grid's selection range is flagged, and the anchor moves to the
                ' far end of that range. Example: with the anchor on row 3 and a range of 3 to 8,
                ' the anchor becomes 8.
                If My.Computer.Keyboard.ShiftKeyDown Then

                    Dim cell_range As C1.Win.C1FlexGrid.CellRange
                    cell_range = FlexGrid.Selection

                    For filas As Integer = cell_range.TopRow To cell_range.BottomRow
                        FlexGrid.Rows(filas).Selected = True
                    Next

                    cell_range = FlexGrid.Selection

                    If fila_sel = cell_range.TopRow Then
                        fila_sel = cell_range.BottomRow
                    Else
                        fila_sel = cell_range.TopRow
                    End If

                ElseIf My.Computer.Keyboard.CtrlKeyDown Then

                    FlexGrid.Rows(fila_sel).Selected = Not FlexGrid.Rows(fila_sel).Selected

                Else

                    FlexGrid.Rows(fila_sel).Selected = True

                End If

            Else

                ' In data cells only Ctrl starts row selection, toggling the current row; a plain
                ' click leaves the row flags alone.
                If My.Computer.Keyboard.CtrlKeyDown Then
                    seleccionando_filas = True

                    fila_sel = FlexGrid.Row
                    FlexGrid.Rows(fila_sel).Selected = Not FlexGrid.Rows(fila_sel).Selected
                End If

            End If

            Exit Sub

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then

            ' Right clicks on the header, or in a grid that has no data rows, are ignored.
            If e.Y < FlexGrid.Rows(0).Bottom Or FlexGrid.Rows.Count < 2 Then Exit Sub

            Dim height As Integer = FlexGrid.GetCellRect(FlexGrid.Row, FlexGrid.Col).Height
            ' Estimates the clicked row from the pixel offset below row 1 divided by the current
            ' cell height, plus TopRow. The cursor moves to MouseRow only when this estimate falls
            ' inside the row count.
            Dim row As Integer = CInt(((e.Y - FlexGrid.Rows(1).Bottom) / height)) + FlexGrid.TopRow

            If row < FlexGrid.Rows.Count Then
                FlexGrid.Row = FlexGrid.MouseRow
            End If

            ' Between the left edge of codigo and the right edge of precio, the loop walks right
            ' from codigo until it reaches the first column whose right edge is past the pointer;
            ' that column becomes current.
            If e.X > FlexGrid.Cols("codigo").Left And e.X < FlexGrid.Cols("precio").Right Then

                Dim col As Integer = FlexGrid.Cols("codigo").Index

                Do While e.X > FlexGrid.Cols(col).Right
                    col += 1
                Loop

                FlexGrid.Col = col

            End If

            ' Right-clicking an unselected row drops the existing selection so that a following
            ' action applies to that row; right-clicking a selected row keeps the multi-row
            ' selection.
            If FlexGrid.Row > 0 Then
                If Not FlexGrid.Rows(FlexGrid.Row).Selected Then
                    Me.DeseleccionarFilas()
                End If
            End If

            If e.X < FlexGrid.Cols("codigo").Left Then
                FlexGrid.Rows(FlexGrid.Row).Selected = True
            End If

            ' Guarantees that at least one row is selected after a right click.
            If FlexGrid.Rows.Selected.Count = 0 Then
                FlexGrid.Rows(FlexGrid.Row).Selected = True
            End If

            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' During a drag, each new row under the pointer is selected. If that row is already selected,
    ''' the previous anchor is unselected instead, so dragging back shrinks the selection. Example:
    ''' dragging 2, 3, 4 selects all three; moving back to 3 unselects 4.
    ''' </summary>
    Private Sub FlexGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseMove

        If seleccionando_filas Then

            fila_add = FlexGrid.MouseRow

            ' MouseRow is -1 when the pointer is over no row.
            If fila_add = -1 Then Exit Sub

            If fila_add <> fila_sel Then

                If FlexGrid.Rows(fila_add).Selected Then
                    FlexGrid.Rows(fila_sel).Selected = False
                Else
                    FlexGrid.Rows(fila_add).Selected = True
                End If

                fila_sel = fila_add

            End If

            ' Also flags every row inside the grid's own Selection range, keeping the row flags in
            ' step with the cell range.
            For filas As Integer = 0 To FlexGrid.Rows.Count - 1

                If FlexGrid.Selection.ContainsRow(filas) Then
                    FlexGrid.Rows(filas).Selected = True
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Ends any drag. After a header click it moves to the row whose code matches the saved one
    ''' (the last match if several share it) and to the saved column.
    ''' </summary>
    Private Sub FlexGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseUp

        seleccionando_filas = False

        If click_on_title Then

            For filas As Integer = 1 To FlexGrid.Rows.Count - 1

                If FlexGrid.GetDataDisplay(filas, "codigo") = codigo_actual Then
                    FlexGrid.Row = filas
                End If

            Next

            FlexGrid.Col = col_anterior

        End If

        ' Focus returns to this form unless the active MDI child of frmMain is named
        ' "frmGridSpecialView".
        If frmMain.ActiveMdiChild.Name <> "frmGridSpecialView" Then
            Me.Focus()
        End If

    End Sub

    ''' <summary>
    ''' When the row changes, it reads the concept whose code is in the new row, stores that
    ''' concept's idx in id_textolargo and sends its code and long text to frmMain's status bar; the
    ''' header row clears them. Every call records the column and the cell text as texto_anterior,
    ''' the baseline that ActualizarCampo compares against.
    ''' </summary>
    Private Sub FlexGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.RowColChange

        If isOpening Then Exit Sub

        ' A negative row_actual turns this tracking off.
        If row_actual < 0 Then Exit Sub

        If row_actual <> FlexGrid.Row Then

            row_actual = FlexGrid.Row

            Dim Codigo As String
            Dim id_texto As Long
            Dim texto As String

            If row_actual = 0 Then

                id_textolargo = 0

                Codigo = ""
                texto = ""

            Else

                Codigo = FlexGrid.GetDataDisplay(FlexGrid.Row, FlexGrid.Cols("codigo").Index)

                If Not pmt.ExisteConcepto(Codigo) Then

                End If

                Dim concepto As clsConcepto = pmt.Concepto(Codigo)

                ' The code and text shown come from the concept object, not from the grid cell.
                Codigo = concepto.GetDataCodigo
                texto = concepto.GetDataTextoLargo

                id_texto = concepto.GetDataLong("idx")

                id_textolargo = id_texto

            End If

            frmMain.ActualizarBarraEstado(Codigo, texto)

        End If

        col_actual = FlexGrid.Col

        If row_actual > 0 And FlexGrid.Rows.Count > 1 Then
            texto_anterior = FlexGrid.GetDataDisplay(row_actual, col_actual)
        End If

    End Sub

    ''' <summary>
    ''' Flags that a cell is being edited and enables Cut, Copy and Paste on the main form. Editing
    ''' a column right of codigo on a row with an empty code is stopped at once, so other fields
    ''' cannot be filled before the code.
    ''' </summary>
    Private Sub FlexGrid_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.StartEdit

        editando_celda = True

        frmMain.mnuEditCut.Enabled = True
        frmMain.mnuEditCopy.Enabled = True
        frmMain.mnuEditPaste.Enabled = True

        Dim cod As String = FlexGrid.GetDataDisplay(FlexGrid.Row, FlexGrid.Cols("codigo").Index)

        If col_actual > FlexGrid.Cols("codigo").Index And cod = "" Then

            FlexGrid.FinishEditing()

            MessageBox.Show("Debe indicar primero un código", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

#End Region

#Region "Subrutinas"

    ''' <summary>
    ''' Clears the selected flag on every row, the header row included.
    ''' </summary>
    Public Sub DeseleccionarFilas()

        For filas As Integer = 0 To FlexGrid.Rows.Count - 1
            FlexGrid.Rows(filas).Selected = False
        Next

    End Sub
    ''' <summary>
    ''' Clears the selected flag on every column.
    ''' </summary>
    Public Sub DeseleccionarColumnas()

        For columnas As Integer = 0 To FlexGrid.Cols.Count - 1
            FlexGrid.Cols(columnas).Selected = False
        Next

    End Sub
    ''' <summary>
    ''' Applies an edited value to the concept of the current row, found through the idx column,
    ''' with validation chosen by the current column's name. An unchanged value returns at once, and
    ''' a rejected one writes texto_anterior back into the cell. Later steps refresh the active
    ''' concept, reapply the filter after a price change, and refresh frmGrid1. Any exception is
    ''' logged and the listing is reloaded.
    ''' </summary>
    Public Sub ActualizarCampo(ByVal valor As String)

        Try

            If valor = texto_anterior Then Exit Sub

            Dim Codigo As String
            Dim codigo_txt As String
            Dim concepto As clsConcepto
            Dim descomposicion As clsDescomposicion

            Dim id As Long = FlexGrid.GetData(FlexGrid.Row, "idx")

            concepto = pmt.Concepto(id)

            Dim col_sel As String = FlexGrid.Cols(FlexGrid.Col).Name

            Select Case col_sel

                Case "ud"

                    Dim ud As String

                    ' A single quote becomes a dot and |, \ and ~ are removed, the same cleaning
                    ' used for textocorto and codigo. Example: "m'2|" becomes "m.2", which at 3
                    ' characters is accepted.
                    ud = valor.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")

                    If ud = Nothing Then ud = ""

                    ' The 3-character limit is checked after cleaning.
                    If ud.Length > 3 Then

                        MessageBox.Show("Las unidades no pueden tener una extensión superior a 3 caracteres", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                        Exit Sub

                    Else

                        concepto.setDataString(col_sel, ud)

                        FlexGrid.SetData(row_actual, col_actual, ud)

                    End If

                Case "textocorto"

                    Dim texto As String

                    texto = valor.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")

                    If texto = Nothing Then texto = ""

                    ' Long texts are limited to 100 characters after cleaning.
                    If texto.Length > 100 Then

                        MessageBox.Show("El texto introducido es demasiado largo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                        Exit Sub

                    Else

                        concepto.setDataString(col_sel, texto)

                        FlexGrid.SetData(row_actual, col_actual, texto)

                    End If

                Case "codigo"

                    ' Clearing a code is refused rather than treated as deleting the record.
                    If valor = "" Then

                        MessageBox.Show("Para eliminar un registro seleccione la fila y pulse Supr.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                        Exit Sub

                    End If

                    ' Example: " A 1,5 " is trimmed to "A 1,5", then becomes "A_1.5".
                    codigo_txt = valor.Trim.Replace(",", ".").Replace(" ", "_")
                    codigo_txt = codigo_txt.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")

                    If codigo_txt = "" Then

                        MessageBox.Show("Código no válido.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                        Exit Sub

                    End If

                    If codigo_txt.Length > 20 Then

                        MessageBox.Show("El codigo no puede tener una extensión superior a 20 caracteres", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                        Exit Sub

                    End If

                    ' A new code equal to the concept's own current code is refused.
                    If codigo_txt = pmt.Concepto(id).GetDataCodigo Then

                        MessageBox.Show("Un concepto no puede contenerse a si mismo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                        Exit Sub

                    End If

                    Codigo = concepto.GetDataCodigo

                    ' The grid stays disabled during the two existence checks and is re-enabled on
                    ' every exit from this branch.
                    FlexGrid.Enabled = False

                    ' The new code must not already exist in pmt or in db_pmt.
                    If pmt.ExisteConcepto(codigo_txt) Then

                        MessageBox.Show("El código introducido no es válido porque ya pertenece al presupuesto.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                        FlexGrid.Enabled = True

                        Exit Sub

                    End If

                    If db_pmt.ExisteConcepto(codigo_txt) Then

                        MessageBox.Show("El código introducido no es válido porque pertenece a la base de precios.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                        FlexGrid.Enabled = True

                        Exit Sub

                    End If

                    ' Only the concept is updated here; the grid cell already holds the edited
                    ' text.
                    concepto.setDataString(col_sel, codigo_txt)

                    FlexGrid.Enabled = True

                Case "precio"

                    ' A percentage concept that already shows a price cannot be edited here.
                    If concepto.esPorcentaje And texto_anterior <> "" Then
                        FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                        MessageBox.Show("Para modificar el valor de los costes indirectos debe ir al " & vbCrLf _
                        & "apartado 'Configuración del presupuesto' en el menú 'Archivo'.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        FlexGrid.Focus()

                        Exit Sub
                    End If

                    ' The text is converted by TDec and rounded to two decimals by RoundDec.
                    Dim precio As Decimal = RoundDec(TDec(valor), 2)

                    ' Concepts with a uso count above 100 ask for confirmation first, and
                    ' answering No restores the old text.
                    If concepto.GetDataInteger("uso") > 100 Then
                        If MessageBox.Show("El concepto a modificar aparece en gran número de descomposiciones." & Chr(13) & Chr(10) & _
                            "Si cambia su precio el proceso tardará unos segundos. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then

                            FlexGrid.SetData(row_actual, col_sel, texto_anterior)

                            Exit Sub

                        End If
                    End If

                    ' When isOverFlow is true, no price is stored, but the refresh steps after the
                    ' Select still run.
                    If isOverFlow(precio) Then

                        Exit Select

                    End If

                    descomposicion = concepto.Descomposicion

                    ' Setting a price directly removes the concept's breakdown. The user is asked
                    ' first only when the children's real sum is nonzero; a breakdown that sums to
                    ' zero is removed without asking.
                    If descomposicion.numeroHijos > 0 Then
                        If descomposicion.GetSumaReal <> 0 Then
                            If MessageBox.Show("Al modificar directamente el precio de una partida " & _
                                "se elimina su descomposición, ¿desea continuar?", _
                                "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                Exit Select
                            End If
                        End If
                        descomposicion.Eliminar()
                    End If

                    frmMain.Cursor = Cursors.WaitCursor

                    concepto.SetPrecio(precio)

                    pmt.ActualizarIncidenciasConceptoPC(id, precio)

                    frmMain.Cursor = Cursors.Default

            End Select

            ActualizarConceptoActivo()

            ' After a price change the filter is applied again, and the cursor goes back to the
            ' same row number.
            If col_sel = "precio" Then

                Dim fila As Integer = FlexGrid.Row

                tsbFiltrar.PerformClick()

                FlexGrid.Row = fila

            End If

            FlexGrid.Focus()

            ' frmGrid1 is refreshed at its own current cell.
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)

        Catch ex As Exception

            AddLog("frmGridSpecialView.ActualizarCampo: " & ex.Message)
            MessageBox.Show("Se ha producido un error al realizar la modificación. Consulte al servicio técnico.")

            ' Reloading brings the grid back in line with the stored data after a failed edit.
            Me.CargarListado()

        End Try

    End Sub

#End Region

End Class
