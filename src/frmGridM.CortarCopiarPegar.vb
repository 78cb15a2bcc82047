' Provides cut, copy and paste, selection helpers, a demo-version line limit, maximize and
' restore, and moving rows up for the measurement-lines grid. Copying works in one of two modes.
' With no whole rows selected, the visible cells of the selection go to the system clipboard as
' tab-separated text. With rows selected, the clipboard is left empty and the idx values of those
' rows are stored in the CopyPaste application settings. Pegar uses that empty-or-not clipboard to
' choose between typing text into cells and pasting stored lines through the current partida. Data
' rows run from index 2 to Rows.Count - 2, and the last row is kept out of row selections.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Data.OleDb

Partial Public Class frmGridM
    Inherits System.Windows.Forms.Form

    Friend WithEvents tsbMaximizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRestaurar As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Runs Copiar first and then removes what was copied. With no selected rows it blanks each
    ''' visible cell of the range through ActualizarCampo. With selected rows it calls PegarLineasXP
    ''' and then EliminarSeleccion(False).
    ''' </summary>
    Public Sub Cortar()
        ' Deselects the last row so it never counts as a selected row. Copiar does the same, so
        ' both methods take the same branch.
        Me.FlexGrid.Rows(Me.FlexGrid.Rows.Count - 1).Selected = False
        Copiar()
        If Me.FlexGrid.Rows.Selected.Count = 0 Then
            'Si no hay ninguna fila seleccionada borro las celdas del rango seleccionado
            Dim c1, c2, r1, r2 As Integer
            ' The bounds are read once, because setting Row and Col inside the loop moves the
            ' cursor and can change Selection.
            With Me.FlexGrid.Selection
                r1 = .r1
                r2 = .r2
                c1 = .c1
                c2 = .c2
            End With
            ' One undo point covers every cell cleared below.
            modUndo.NuevoCambio("frmGridM")
            For i As Integer = r1 To r2
                ' ActualizarCampo works on the current cell, so Row and Col are set before each
                ' call. Hidden columns are skipped, as Copiar skips them.
                Me.FlexGrid.Row = i
                For j As Integer = c1 To c2
                    If Me.FlexGrid.Cols(j).Visible Then
                        Me.FlexGrid.Col = j
                        ActualizarCampo("")
                    End If
                Next
            Next
        Else
            'Si hay alguna fila seleccionada elimino las filas seleccionadas
            PegarLineasXP()
            EliminarSeleccion(False)
        End If
    End Sub

    Public Sub Copiar()
        Me.FlexGrid.Rows(Me.FlexGrid.Rows.Count - 1).Selected = False
        ' The clipboard is cleared in both modes. In row mode it stays empty, which tells Pegar to
        ' paste stored lines instead of text.
        Clipboard.Clear()
        'Ver si hay filas seleccionadas
        If Me.FlexGrid.Rows.Selected.Count = 0 Then
            'Si no hay ninguna fila seleccionada detecto las celdas seleccionadas
            With Me.FlexGrid.Selection
                ' Cells are joined with tabs and rows with CRLF, e.g. a 2×2 selection gives
                ' "a<TAB>b", CRLF, "c<TAB>d". TrimEnd(vbTab) removes every trailing tab, so empty
                ' cells at the end of a row are dropped along with their separators.
                Dim texto1 As String = ""
                For i As Integer = .r1 To .r2
                    For j As Integer = .c1 To .c2
                        If Me.FlexGrid.Cols(j).Visible Then
                            texto1 &= FlexGrid.GetDataDisplay(i, j) & vbTab
                        End If
                    Next
                    texto1 = texto1.TrimEnd(vbTab)
                    texto1 &= vbCrLf
                Next
                texto1 = texto1.TrimEnd(vbCrLf)
                SetTextClipboard(texto1)
            End With
        Else
            'Si hay alguna fila seleccionada copio las filas seleccionadas
            SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt.rutaPresupuesto)
            SaveSetting("NORNEDOR", "CopyPaste", "tablaMC_origen", "LineasMedicion")
            Dim ids As String = "/"

            ' Scans the same data-row range that SeleccionarTodo selects.
            For i As Integer = 2 To FlexGrid.Rows.Count - 2
                If Me.FlexGrid.Rows(i).Selected Then
                    Dim idx As Long = FlexGrid.GetData(i, "idx")
                    ids &= idx & "/"
                End If
            Next

            SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")
            SaveSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", ids)
            SaveSetting("NORNEDOR", "CopyPaste", "conceptos_origen", "/")

            FlexGrid.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Non-empty clipboard text is written into cells. Otherwise the idx list saved by Copiar is
    ''' pasted as new lines at the cursor row.
    ''' </summary>
    Public Sub Pegar()
        'Ver si el portapapeles contiene lineas guardadas
        If Clipboard.ContainsText And Clipboard.GetText <> "" Then
            'Debo pegar líneas de medición o datos copiados
            Dim col_ini As Integer
            Dim col_fin As Integer
            With Me.FlexGrid.Selection
                col_ini = .c1
                col_fin = .c2
                Dim fila_ini As Integer = .r1
                Dim fila_fin As Integer = .r2
                ' Runs of five spaces become tabs, so space-separated columns still split into
                ' separate cells.
                Dim campos_a_pegar As String = Clipboard.GetText.Replace("     ", vbTab)
                ' A single-cell target with a value that has no CR or tab is put into the editor
                ' and left open without FinishEditing, so no undo point is recorded here.
                If (col_ini = col_fin) And (fila_ini = fila_fin) And Not campos_a_pegar.Contains(vbCr) And Not campos_a_pegar.Contains(vbTab) Then
                    If Me.FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
                        With Me.FlexGrid
                            .StartEditing()
                            .Editor.Text = campos_a_pegar
                        End With
                    End If
                Else
                    modUndo.NuevoCambio("frmGridM")
                    ' pegando_datos is True only while the bulk paste below runs.
                    pegando_datos = True
                    Dim n_array As Integer = 0
                    ' Columns to the right of "parcial" never receive pasted values.
                    Dim col_parcial As Integer = Me.FlexGrid.Cols("parcial").Index
                    Dim datos_array(0) As String
                    ' Splits the text on CRLF, e.g. "1<TAB>2", CRLF, "3" gives {"1<TAB>2", "3"}.
                    ' The loop ends when the text is empty, so a trailing CRLF adds no empty line.
                    While campos_a_pegar <> ""
                        ReDim Preserve datos_array(n_array)
                        If campos_a_pegar.Contains(vbCrLf) Then
                            datos_array(n_array) = campos_a_pegar.Substring(0, campos_a_pegar.IndexOf(vbCrLf))
                            campos_a_pegar = campos_a_pegar.Substring(campos_a_pegar.IndexOf(vbCrLf) + vbCrLf.Length)
                        Else
                            datos_array(n_array) = campos_a_pegar
                            campos_a_pegar = ""
                        End If
                        n_array += 1
                    End While
                    Dim ir_a_fila As Integer = fila_ini
                    For e As Integer = 0 To datos_array.Length - 1
                        ' Lines beyond the grid's last row are discarded; no rows are added.
                        If ir_a_fila >= Me.FlexGrid.Rows.Count Then Exit For
                        Me.FlexGrid.Row = ir_a_fila
                        Dim arreglo() As String = datos_array(e).Split(vbTab)
                        Dim m As Integer = col_ini
                        Dim a As Integer = 0
                        ' m walks the grid columns and a walks the pasted fields, and a advances
                        ' only on visible columns. For example, with col_ini = 2, column 3 hidden
                        ' and fields {"x","y"}, x goes to column 2 and y to column 4. A visible
                        ' read-only column still uses up a field without writing it.
                        While m <= col_parcial And a < arreglo.Length
                            If Me.FlexGrid.Cols(m).Visible Then
                                Dim nuevo_valor As String = arreglo(a).Trim()
                                If Me.FlexGrid.Cols(m).AllowEditing Then
                                    Me.FlexGrid.Col = m
                                    ' Each value goes through the editor, so the grid's normal
                                    ' edit handling runs as if the user had typed it.
                                    Me.FlexGrid.StartEditing()
                                    Me.FlexGrid.Editor.Text = nuevo_valor
                                    Me.FlexGrid.FinishEditing()
                                End If
                                a += 1
                            End If
                            m += 1
                        End While
                        ir_a_fila += 1
                    Next
                    pegando_datos = False
                End If
            End With
            If version_estudiantes Then ComprobarMaximoRegistros()
        Else
            'Debo pegar líneas de detalle
            Dim ids As String = GetSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", "/")
            If ids <> "/" Then
                ' Pending LineasMedicion changes are saved before new lines are inserted.
                pmt.UpdateDataSet("LineasMedicion")
                modUndo.NuevoCambio("frmGridM")
                Dim partida_id As Long = partida_actual.GetDataLong("idx")
                Dim fila As Integer = Me.FlexGrid.Row
                Dim columna As Integer = Me.FlexGrid.Col
                DesactivarEntorno()
                frmMain.Cursor = Cursors.WaitCursor
                ' Grid row 5 gives posicion_origen 4. After the paste, rows 5 to 4 +
                ' numero_lineas_pegadas are selected, so the pasted block starts at the cursor
                ' row.
                Dim posicion_origen As Integer = fila - 1
                ' Finally re-enables the environment and restores the cursor even when PegarLineas
                ' throws.
                Try
                    pmt.Partida(partida_id).LineasMedicion.PegarLineas(posicion_origen)
                Finally
                    ActivarEntorno()
                    frmMain.Cursor = Cursors.Default
                End Try
                If version_estudiantes Then ComprobarMaximoRegistros()
                ' The partida's cant_real is recomputed as the sum of its measurement lines after
                ' the paste.
                Dim cantidad_r As Decimal = partida_actual.LineasMedicion.GetSuma
                partida_actual.SetDataCantidad("cant_real", cantidad_r)
                ActualizarVista(fila, columna)
                Dim fila_final As Integer = posicion_origen + numero_lineas_pegadas
                'Seleccionando filas
                For f As Integer = posicion_origen + 1 To fila_final
                    Me.FlexGrid.Rows(f).Selected = True
                Next
                ' frmGrid1 is redrawn at its own cursor so it shows the updated partida.
                frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
                Me.Focus()
                Me.FlexGrid.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks two limits. More than 80 rows in the whole LineasMedicion table triggers the first
    ''' message. Otherwise, more than 13 grid rows triggers the second: 13 rows are 2 header rows,
    ''' 10 data rows and the last row, so 14 rows means an eleventh line.
    ''' </summary>
    Private Sub ComprobarMaximoRegistros()
        Try

            Dim cmd As New OleDbCommand("SELECT COUNT(*) AS total FROM LineasMedicion", pmt.cnn)
            Dim total As Integer = CInt(cmd.ExecuteScalar())

            If total > 80 Then
                ' Clicks the menu Undo, records an undo point for frmGrid1, then clicks Undo
                ' again. The second branch repeats this sequence.
                frmMain.mnuEditUndo.PerformClick()
                modUndo.NuevoCambio("frmGrid1")
                frmMain.mnuEditUndo.PerformClick()

                frmGrid1.FlexGrid.Enabled = True
                MessageBox.Show("Ha llegado al número máximo de líneas de medición para la versión demostrativa." _
                                & vbCrLf & "Si desea adquirir la versión completa seleccione la opción correspondiente" _
                                & vbCrLf & "en el menú Ayuda o visite nuestra página web.", "NORNEDOR", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                Me.FlexGrid.Focus()

            Else
                If Me.FlexGrid.Rows.Count > 13 Then
                    frmMain.mnuEditUndo.PerformClick()
                    modUndo.NuevoCambio("frmGrid1")
                    frmMain.mnuEditUndo.PerformClick()

                    frmGrid1.FlexGrid.Enabled = True
                    MessageBox.Show("En la versión demostrativa no se pueden sobrepasar las " & 10 & " líneas de medición.", "NORNEDOR", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Warning)
                    Me.FlexGrid.Focus()

                End If

            End If
        Catch ex As Exception
            ' Any failure, including the count query, is only logged; the lines stay in place.
            AddLogReload("frmGridM", "CMR", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One-shot timer: it disables itself on its first tick and clears click_out.
    ''' </summary>
    Private Sub tmrEditOpen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrEditOpen.Tick
        Try

            tmrEditOpen.Enabled = False
            click_out = False

        Catch ex As Exception
            AddLogReload("frmGridM", "tmrEditOpen_Tick", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Selects data rows only; header rows 0–1 and the last row stay unselected.
    ''' </summary>
    Public Sub SeleccionarTodo()
        Try

            For row As Integer = 2 To Me.FlexGrid.Rows.Count - 2
                Me.FlexGrid.Rows(row).Selected = True
            Next

        Catch ex As Exception
            AddLogReload("frmGridM", "SeleccionarTodo", ex.Message)
        End Try
    End Sub

    Public Sub CambiarEstiloFila(ByVal fila As Integer, ByVal estilo As String)
        Try

            ' Styles from the "descripcion" column to the last column; columns to its left keep
            ' their style.
            For col As Integer = Me.FlexGrid.Cols("descripcion").Index To Me.FlexGrid.Cols.Count - 1
                Me.FlexGrid.SetCellStyle(fila, col, estilo)
            Next

        Catch ex As Exception
            AddLogReload("frmGridM", "CambiarEstiloFila", ex.Message)
        End Try
    End Sub

    Public Sub DeseleccionarFilas()
        Try

            ' Covers every row, including header rows and the last row.
            For f As Integer = 0 To FlexGrid.Rows.Count - 1
                FlexGrid.Rows(f).Selected = False
            Next

        Catch ex As Exception
            AddLogReload("frmGridM", "DeseleccionarFilas", ex.Message)
        End Try
    End Sub


    Public Sub DeseleccionarColumnas()
        Try

            For c As Integer = 0 To FlexGrid.Cols.Count - 1
                FlexGrid.Cols(c).Selected = False
            Next

        Catch ex As Exception
            AddLogReload("frmGridM", "DeseleccionarColumnas", ex.Message)
        End Try
    End Sub

#Region "Botones para subir y bajar los renglones"

    Private Sub tsbMaximizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMaximizar.Click
        Try

            ' Sizes the form to the working area of frmMain's screen, minus 4 px of width and 110
            ' px (Vista) or 114 px of height, then swaps which toolbar button is visible.
            Dim ancho As Integer = Screen.GetWorkingArea(frmMain).Width - 4
            Dim alto As Integer
            If windows_vista Then
                alto = Screen.GetWorkingArea(frmMain).Height - 110
            Else
                alto = Screen.GetWorkingArea(frmMain).Height - 114
            End If
            Me.BringToFront()
            Me.Top = 0
            Me.Left = 0
            Me.Width = ancho
            Me.Height = alto
            Me.tsbMaximizar.Visible = False
            Me.tsbRestaurar.Visible = True
            My.Application.DoEvents()

        Catch ex As Exception
            AddLogReload("frmGridM", "tsbMaximizar_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the layout through ColocarGrids and shows the maximize button again.
    ''' </summary>
    Private Sub tsbRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRestaurar.Click
        Try

            Me.tsbMaximizar.Visible = True
            Me.tsbRestaurar.Visible = False
            ColocarGrids()
            My.Application.DoEvents()

        Catch ex As Exception
            AddLogReload("frmGridM", "tsbRestaurar_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves each selected row up one place. It changes the "posicion" of the affected clsLineaM
    ''' objects and swaps the grid contents, then saves LineasMedicion.
    ''' </summary>
    Private Sub tsbSubir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSubir.Click
        Try

            ' Holds the upper row's cells from column 4 onward while the two rows are swapped.
            Dim datos_aux(25) As Object
            Me.Focus()
            ' With nothing selected, the cursor row is the one moved.
            If Me.FlexGrid.Rows.Selected.Count = 0 Then
                Me.FlexGrid.Rows(Me.FlexGrid.Row).Selected = True
            End If
            ' If the first data row is selected, nothing moves, which keeps a selected block
            ' together.
            If Me.FlexGrid.Rows(2).Selected Then
                Exit Sub
            End If
            modUndo.NuevoCambio("frmGridM")
            ' Scanning top-down moves a selected block as a unit. With rows 4 and 5 selected, row
            ' 4 moves to 3 and is deselected. Then row 5 moves to 4, so the block ends at rows
            ' 3–4.
            Dim f As Integer = 3
            While f < Me.FlexGrid.Rows.Count - 1
                If Me.FlexGrid.Rows(f).Selected Then
                    Dim idx_anterior As Long = Me.FlexGrid.GetData(f - 1, "idx")
                    Dim idx_actual As Long = Me.FlexGrid.GetData(f, "idx")
                    ' A row with idx 0 has no stored line. Stored lines have their positions
                    ' adjusted by ±1; when neither row has a stored line, only the selection
                    ' moves.
                    If idx_anterior > 0 Then
                        If idx_actual > 0 Then
                            Dim linea_anterior As clsLineaM = pmt.LineaM(idx_anterior)
                            ' Positions stay with grid rows while idx and contents swap. With
                            ' positions 4 and 5, the objects become 5 and 4, and row f-1 shows
                            ' idx_actual with posicion 4.
                            Dim pos_anterior As Integer = linea_anterior.GetDataInteger("posicion")
                            linea_anterior.SetDataInteger("posicion", pos_anterior + 1)
                            Dim linea_actual As clsLineaM = pmt.LineaM(idx_actual)
                            Dim pos_actual As Integer = linea_actual.GetDataInteger("posicion")
                            linea_actual.SetDataInteger("posicion", pos_actual - 1)
                            ' Cells from column 4 onward are swapped; idx and posicion are written
                            ' by name.
                            For c As Integer = 4 To Me.FlexGrid.Cols.Count - 1
                                datos_aux(c) = Me.FlexGrid.GetData(f - 1, c)
                            Next
                            Me.FlexGrid.Rows(f - 1).Clear(ClearFlags.All)
                            Me.FlexGrid.SetData(f - 1, "idx", idx_actual)
                            Me.FlexGrid.SetData(f - 1, "posicion", pos_anterior)
                            For c As Integer = 4 To Me.FlexGrid.Cols.Count - 1
                                Me.FlexGrid.SetData(f - 1, c, Me.FlexGrid.GetData(f, c))
                            Next
                            Me.FlexGrid.Rows(f).Clear(ClearFlags.All)
                            Me.FlexGrid.SetData(f, "idx", idx_anterior)
                            Me.FlexGrid.SetData(f, "posicion", pos_actual)
                            For c As Integer = 4 To Me.FlexGrid.Cols.Count - 1
                                Me.FlexGrid.SetData(f, c, datos_aux(c))
                            Next
                        Else
                            'Añadiendo una línea vacía a una dinámica
                            Dim linea_anterior As clsLineaM = pmt.LineaM(idx_anterior)
                            Dim pos_anterior As Integer = linea_anterior.GetDataInteger("posicion")
                            linea_anterior.SetDataInteger("posicion", pos_anterior + 1)
                            Me.FlexGrid.Rows(f).Clear(ClearFlags.All)
                            ' The stored line moves down into row f with position pos_anterior +
                            ' 1. Row f-1 becomes the empty row, with idx 0 and the old position.
                            Me.FlexGrid.SetData(f, "idx", idx_anterior)
                            Me.FlexGrid.SetData(f, "posicion", pos_anterior + 1)
                            For c As Integer = 4 To Me.FlexGrid.Cols.Count - 1
                                Me.FlexGrid.SetData(f, c, Me.FlexGrid.GetData(f - 1, c))
                            Next
                            Me.FlexGrid.Rows(f - 1).Clear(ClearFlags.All)
                            Me.FlexGrid.SetData(f - 1, "idx", 0)
                            Me.FlexGrid.SetData(f - 1, "posicion", pos_anterior)
                        End If
                    Else
                        If idx_actual > 0 Then
                            Dim linea_actual As clsLineaM = pmt.LineaM(idx_actual)
                            Dim pos_actual As Integer = linea_actual.GetDataInteger("posicion")
                            linea_actual.SetDataInteger("posicion", pos_actual - 1)
                            Me.FlexGrid.Rows(f - 1).Clear(ClearFlags.All)
                            Me.FlexGrid.SetData(f - 1, "idx", idx_actual)
                            Me.FlexGrid.SetData(f - 1, "posicion", pos_actual - 1)
                            For c As Integer = 4 To Me.FlexGrid.Cols.Count - 1
                                Me.FlexGrid.SetData(f - 1, c, Me.FlexGrid.GetData(f, c))
                            Next
                            Me.FlexGrid.Rows(f).Clear(ClearFlags.All)
                            Me.FlexGrid.SetData(f, "idx", 0)
                            Me.FlexGrid.SetData(f, "posicion", pos_actual)
                        Else
                            'No hay idx a ambos dos lados.
                            'no hacer nada
                        End If
                    End If
                    Me.FlexGrid.Rows(f - 1).Selected = True
                    Me.FlexGrid.Rows(f).Selected = False
                End If
                f += 1
            End While
            ' Saves the changed positions once after all rows are moved, then clears the dataset.
            pmt.UpdateDataSet("LineasMedicion")
            pmt.ClearDataSet("LineasMedicion")
            ' The cursor is placed one row above row_actual, following the moved line.
            Me.FlexGrid.Row = row_actual - 1

        Catch ex As Exception
            AddLogReload("frmGridM", "tsbSubir_Click", ex.Message)
        End Try
    End Sub

#End Region

End Class
