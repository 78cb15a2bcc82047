' Implements cut, copy and paste for the certification-line grid, plus line-type toggles, row and
' column selection helpers, and the maximize and restore buttons. Copiar works in one of two
' modes. A cell range goes onto the clipboard as tab-separated text, and whole selected rows are
' recorded as "idx" lists through SaveSetting while the clipboard is cleared. Because of that,
' Pegar pastes text when the clipboard holds text and otherwise falls back to the row lists stored
' by SaveSetting. Edits are preceded by NuevoCambio("frmGridC"), and ComprobarMaximoRegistros can
' roll a paste back.
Imports System.Data.OleDb

Partial Public Class frmGridC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toolbar pair that swap visibility with each other: only one of the two is shown at a time.
    ''' </summary>
    Friend WithEvents tsbMaximizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRestaurar As System.Windows.Forms.ToolStripButton

    '############################################################################# Variables


    '############################################################################# Eventos

    Private Sub mnuOpcionesRejillaTipo0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaTipo0.Click
        Try
            ' An id of 0 means no line is current, so there is nothing to convert.
            If id_linea_actual = 0 Then Exit Sub
            Dim linea As clsLineaC = pmt.LineaC(id_linea_actual)
            Dim tipo As Integer = linea.GetDataInteger("tipo")
            ' A line that is already Normal is left alone; any other type loses the first
            ' character of its description, e.g. "=A+B" becomes "A+B". An empty description makes
            ' Substring throw, and the exception is logged.
            If tipo = ETipoLinea.Normal Then Exit Sub
            NuevoCambio("frmGridC")

            texto_anterior = linea.GetDataString("descripcion")
            Dim texto_nuevo As String = texto_anterior.Substring(1)
            FlexGrid.SetData(row_actual, "descripcion", texto_nuevo)
            ' ActualizarCampo receives only the value, so the target column is placed in
            ' col_actual beforehand.
            col_actual = FlexGrid.Cols("descripcion").Index
            ActualizarCampo(texto_nuevo)
        Catch ex As Exception
            AddLogReload("frmGridC", "mnuOpcionesRejillaTipo0_Click", ex.Message)
        End Try
    End Sub

    Private Sub mnuOpcionesRejillaTipo3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaTipo3.Click
        Try
            If id_linea_actual = 0 Then Exit Sub
            Dim linea As clsLineaC = pmt.LineaC(id_linea_actual)
            Dim tipo As Integer = linea.GetDataInteger("tipo")
            ' Skips lines that are already formulas; otherwise "=" is prefixed, e.g. "A+B" becomes
            ' "=A+B".
            If tipo = ETipoLinea.Formula Then Exit Sub
            NuevoCambio("frmGridC")

            texto_anterior = linea.GetDataString("descripcion")
            Dim texto_nuevo As String = "=" & texto_anterior
            FlexGrid.SetData(row_actual, "descripcion", texto_nuevo)
            col_actual = FlexGrid.Cols("descripcion").Index
            ActualizarCampo(texto_nuevo)
        Catch ex As Exception
            AddLogReload("frmGridC", "mnuOpcionesRejillaTipo3_Click", ex.Message)
        End Try
    End Sub

    '############################################################################# Funciones/Sub Públicos

    Public Sub Cortar()
        ' The last grid row is excluded from row selection both here and in Copiar, so it never
        ' takes part in a cut.
        FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
        Copiar()
        'Borramos las líneas del grid 
        If FlexGrid.Rows.Selected.Count = 0 Then
            Dim arriba As Integer = FlexGrid.Selection.r1
            Dim abajo As Integer = FlexGrid.Selection.r2
            Dim izquierda As Integer = FlexGrid.Selection.c1
            Dim derecha As Integer = FlexGrid.Selection.c2
            'Añadimos el cambio para el undo
            NuevoCambio("frmGridC")
            For i As Integer = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                FlexGrid.Row = i
                For j As Integer = izquierda To derecha
                    If FlexGrid.Cols(j).Visible = True Then
                        FlexGrid.Col = j
                        ActualizarCampo("")
                    End If
                Next
            Next
        Else
            ' Whole rows were selected, so Copiar has already stored their idx list before the
            ' selection is removed.
            PegarLineasXP()
            EliminarSeleccion(False)
        End If
    End Sub

    Public Sub Copiar()
        FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
        Clipboard.Clear()
        ' Cell-range mode: for example, a 2x2 selection holding A,B over C,D produces "A<tab>B"
        ' and "C<tab>D" joined by CRLF. Hidden columns contribute nothing, and trailing tabs are
        ' trimmed from each row.
        If FlexGrid.Rows.Selected.Count = 0 Then
            With FlexGrid.Selection
                Dim line As String = ""
                For i As Integer = .r1 To .r2
                    For j As Integer = .c1 To .c2
                        If FlexGrid.Cols(j).Visible = True Then line = line & FlexGrid.GetDataDisplay(i, j) & vbTab
                    Next
                    line = line.TrimEnd(vbTab)
                    line = line & vbCrLf
                Next
                line = line.TrimEnd(vbCrLf)
                Call SetTextClipboard(line)
            End With
        Else
            'Copiar XP
            Dim idx As Long
            ' Row mode writes the source data to the application's registry settings rather than
            ' the clipboard, which is left empty by the Clear above. Pegar detects the empty
            ' clipboard and reads these keys instead.
            SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt.rutaPresupuesto)
            SaveSetting("NORNEDOR", "CopyPaste", "tablaMC_origen", "LineasCertificacion")
            Dim lineasMC As String = "/"
            ' Only rows 2 through Count-2 are scanned, the same range that SeleccionarTodo
            ' selects. Selected rows with idx 5 and 9 produce "/5/9/", and "/" alone means that
            ' nothing was copied.
            For i As Integer = 2 To FlexGrid.Rows.Count - 2
                If FlexGrid.Rows(i).Selected = True Then
                    idx = FlexGrid.GetData(i, "idx")
                    lineasMC = lineasMC & idx & "/"
                End If
            Next
            SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")
            SaveSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", lineasMC)
            SaveSetting("NORNEDOR", "CopyPaste", "conceptos_origen", "/")

            'dejamos el foco
            FlexGrid.Focus()
        End If
    End Sub

    Public Sub Pegar()

        '1ª vez que se certifica , avisamos de que se cambiarán los valores de certificado actual
        If num_cert > 0 And sesion_certificada = False Then
            'si pulsano sobre aceptar continuamos y certificamos, sino, pues salimos
            If MessageBox.Show(pmt.textoAdvertenciaCertificar, "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else
                sesion_certificada = True
            End If
        End If

        If Clipboard.ContainsText = True And Clipboard.GetText <> "" Then
            Dim col1 As Integer = FlexGrid.Selection.c1
            Dim col2 As Integer = FlexGrid.Selection.c2
            Dim row1 As Integer = FlexGrid.Selection.r1
            Dim row2 As Integer = FlexGrid.Selection.r2

            ' The five-space replacement is used only for this single-cell test. The multi-cell
            ' branch reloads the raw clipboard text.
            Dim texto As String = Clipboard.GetText.Replace("     ", vbTab)
            ' A single plain value pasted onto a single cell opens the editor with that text and
            ' leaves the edit for the user to commit. An uneditable column ignores the paste.
            If col1 = col2 And row1 = row2 _
            And texto.Contains(vbCr) = False And texto.Contains(vbTab) = False Then
                'Si pasamos un sólo texto lo ponemos directamente en la celda
                If FlexGrid.Cols(FlexGrid.Col).AllowEditing = True Then
                    FlexGrid.StartEditing()
                    FlexGrid.Editor.Text = texto
                End If
            Else
                NuevoCambio("frmGridC")
                ' pegando_datos stays True while the cell edits below are committed and is cleared
                ' when the loop ends.
                pegando_datos = True
                texto = Clipboard.GetText

                Dim other_row As Integer
                Dim other_col As Integer
                Dim idx As Integer

                Dim filas() As String
                Dim columnas() As String
                Dim valor As String

                idx = 0
                ReDim filas(0)
                ' The clipboard text is split on CRLF into filas. For example, "1<tab>2" and
                ' "3<tab>4" joined by CRLF yield two rows, and text without CRLF yields a single
                ' row.
                Do Until texto = ""
                    ReDim Preserve filas(idx)
                    If texto.Contains(vbCrLf) = True Then
                        filas(idx) = texto.Substring(0, texto.IndexOf(vbCrLf))
                        texto = texto.Substring(texto.IndexOf(vbCrLf) + 2)
                    Else
                        filas(idx) = texto
                        texto = ""
                    End If
                    idx += 1
                Loop

                other_row = row1
                idx = 0
                ' Pasting never writes past the "parcial" column, and it stops at the last grid
                ' row even when the clipboard holds more rows.
                Dim k As Integer = FlexGrid.Cols("parcial").Index
                Do While idx < filas.Length AndAlso other_row < FlexGrid.Rows.Count
                    FlexGrid.Row = other_row
                    columnas = filas(idx).Split(vbTab)
                    other_col = col1
                    Dim j As Integer = 0
                    Do While other_col <= k And j < columnas.Length
                        ' Hidden columns are skipped without consuming a value. Visible but
                        ' read-only columns do consume one, so the values stay aligned with the
                        ' visible columns from which Copiar took them.
                        If FlexGrid.Cols(other_col).Visible = True Then
                            valor = columnas(j).Trim
                            If FlexGrid.Cols(other_col).AllowEditing = True Then
                                FlexGrid.Col = other_col
                                FlexGrid.StartEditing()
                                FlexGrid.Editor.Text = valor
                                FlexGrid.FinishEditing()
                            End If
                            j += 1
                        End If
                        other_col += 1
                    Loop

                    other_row += 1
                    idx += 1
                Loop
                pegando_datos = False
            End If

            ' The limit check runs after the paste, so a paste over the limit is undone afterwards
            ' rather than prevented.
            If version_estudiantes = True Then ComprobarMaximoRegistros()

        Else
            'Pegar XP

            Dim conceptos_origen As String = GetSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", "/")
            ' "/" is the empty marker that Copiar writes when no rows were selected.
            If conceptos_origen = "/" Then Exit Sub
            pmt.UpdateDataSet("LineasCertificacion")

            NuevoCambio("frmGridC")

            Dim idx_partida As Long = partida_actual.GetDataLong("idx")
            Dim fila As Integer = FlexGrid.Row
            Dim columna As Integer = FlexGrid.Col
            DesactivarEntorno()
            frmMain.Cursor = Cursors.WaitCursor

            ' Pasted lines are inserted relative to the row above the current grid row.
            Dim linea_ins As Integer = fila - 1
            ' Finally re-enables the environment and restores the cursor even if PegarLineas
            ' throws. The exception itself still propagates out of Pegar.
            Try
                pmt.Partida(idx_partida).LineasCertificacion.PegarLineas(linea_ins)
            Finally
                ActivarEntorno()
                frmMain.Cursor = Cursors.Default
            End Try
            If version_estudiantes = True Then ComprobarMaximoRegistros()

            ' After the paste, the work item's "cant_cert" is recomputed as the sum of its
            ' certification lines.
            Dim total As Decimal = partida_actual.LineasCertificacion.GetSuma
            partida_actual.SetDataCantidad("cant_cert", total)
            pmt.UpdateDataSet("LineasCertificacion")
            ActualizarVista(fila, columna)

            Dim idx_linea As Long
            ' Each pasted row with a positive idx is marked as modified: with num_cert = 0 it gets
            ' STATE.ACTUALIZADO, otherwise the certificate number itself. numero_lineas_pegadas
            ' gives how many rows follow linea_ins.
            For i As Integer = linea_ins + 1 To linea_ins + numero_lineas_pegadas
                idx_linea = FlexGrid.GetData(i, "idx")
                If idx_linea > 0 Then
                    Dim linea As clsLineaC = pmt.LineaC(idx_linea)
                    If num_cert = 0 Then
                        linea.SetDataInteger("modificado", STATE.ACTUALIZADO)
                    Else
                        linea.SetDataInteger("modificado", num_cert)
                    End If

                End If
            Next

            ' The view is refreshed a second time so that the new "modificado" values are shown.
            ' The pasted rows are then highlighted and frmGrid1 is refreshed at its current cell.
            ActualizarVista(fila, columna)
            For i As Integer = linea_ins + 1 To linea_ins + numero_lineas_pegadas
                FlexGrid.Rows(i).Selected = True
            Next
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
            Me.Focus()
            FlexGrid.Focus()

        End If

    End Sub

    Private Sub ComprobarMaximoRegistros()
        Try
            Dim SQL As String = "SELECT COUNT(*) AS total FROM LineasCertificacion"
            Dim CMD As New OleDbCommand(SQL, pmt.cnn)
            ' More than 80 rows in LineasCertificacion, or more than 13 grid rows, triggers a
            ' rollback. Undo is clicked, a frmGrid1 change is recorded, and Undo is clicked again.
            ' Finally frmGrid1's grid is re-enabled and a warning is shown.
            If CInt(CMD.ExecuteScalar) > 80 Then
                frmMain.mnuEditUndo.PerformClick()
                NuevoCambio("frmGrid1")
                frmMain.mnuEditUndo.PerformClick()
                frmGrid1.FlexGrid.Enabled = True
                MessageBox.Show("Ha llegado al número máximo de líneas de certificación para la versión demostrativa." & vbCrLf & _
                                "Si desea adquirir la versión completa seleccione la opción correspondiente" & vbCrLf & _
                                "en el menú Ayuda o visite nuestra página web.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                FlexGrid.Focus()
            Else
                If FlexGrid.Rows.Count > 13 Then
                    frmMain.mnuEditUndo.PerformClick()
                    NuevoCambio("frmGrid1")
                    frmMain.mnuEditUndo.PerformClick()
                    frmGrid1.FlexGrid.Enabled = True
                    MessageBox.Show("En la versión demostrativa no se pueden sobrepasar las " & 10 & " líneas de certificación.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    FlexGrid.Focus()
                End If
            End If
        Catch ex As Exception
            ' Errors are logged under the short tag "CMR" rather than the method name.
            AddLogReload("frmGridC", "CMR", ex.Message)
        End Try
    End Sub

    Private Sub tmrEditOpen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrEditOpen.Tick
        Try
            ' One-shot timer: it disables itself on its first tick and clears click_out.
            Me.tmrEditOpen.Enabled = False
            click_out = False
        Catch ex As Exception
            AddLogReload("frmGridC", "tmrEditOpen_Tick", ex.Message)
        End Try
    End Sub

    Public Sub SeleccionarTodo()
        Try
            ' Selects the same row range that Copiar scans in row mode, leaving the first two rows
            ' and the last row unselected.
            For i As Integer = 2 To FlexGrid.Rows.Count - 2
                FlexGrid.Rows(i).Selected = True
            Next
        Catch ex As Exception
            AddLogReload("frmGridC", "SeleccionarTodo", ex.Message)
        End Try
    End Sub

    Public Sub CambiarEstiloFila(ByVal fila As Integer, ByVal estilo As String)
        Try
            Dim izquierda As Integer = FlexGrid.Cols("descripcion").Index
            ' The style is applied from the "descripcion" column to the last column; columns to
            ' its left keep their current style.
            For i As Integer = izquierda To FlexGrid.Cols.Count - 1
                FlexGrid.SetCellStyle(fila, i, estilo)
            Next
        Catch ex As Exception
            AddLogReload("frmGridC", "CambiarEstiloFila", ex.Message)
        End Try
    End Sub

    Public Sub DeseleccionarFilas()
        Try
            ' Unlike SeleccionarTodo, this clears every row, including the first two and the last.
            For i As Integer = 0 To FlexGrid.Rows.Count - 1
                FlexGrid.Rows(i).Selected = False
            Next
        Catch ex As Exception
            AddLogReload("frmGridC", "DeseleccionarFilas", ex.Message)
        End Try
    End Sub

    Public Sub DeseleccionarColumnas()
        Try
            For i As Integer = 0 To FlexGrid.Cols.Count - 1
                FlexGrid.Cols(i).Selected = False
            Next
        Catch ex As Exception
            AddLogReload("frmGridC", "DeseleccionarColumnas", ex.Message)
        End Try
    End Sub

    Private Sub tsbMaximizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMaximizar.Click
        Try
            ' The size is derived from the working area of the screen that shows frmMain, with a
            ' different height offset depending on windows_vista. The form is placed at the
            ' top-left corner.
            Dim _width As Integer = Screen.GetWorkingArea(frmMain).Width - 4
            Dim _height As Integer
            If windows_vista = True Then
                _height = Screen.GetWorkingArea(frmMain).Height - 110
            Else
                _height = Screen.GetWorkingArea(frmMain).Height - 114
            End If

            Me.BringToFront()
            Me.Top = 0
            Me.Left = 0
            Me.Width = _width
            Me.Height = _height
            'modificamos iconos
            tsbMaximizar.Visible = False
            tsbRestaurar.Visible = True
            ' DoEvents lets the resize and the button swap repaint before the handler returns.
            My.Application.DoEvents()

        Catch ex As Exception
            AddLogReload("frmGridC", "tsbMaximizar_Click", ex.Message)
        End Try
    End Sub

    Private Sub tsbRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRestaurar.Click
        Try
            'modificamos iconos
            tsbMaximizar.Visible = True
            tsbRestaurar.Visible = False
            'redmensionamos los grids
            ColocarGrids()
            My.Application.DoEvents()

        Catch ex As Exception
            AddLogReload("frmGridC", "tsbRestaurar_Click", ex.Message)
        End Try
    End Sub

End Class
