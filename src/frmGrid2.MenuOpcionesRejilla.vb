' Context-menu and toolbar actions for the detail grid of a budget: deleting, inserting, summing,
' cutting, copying and pasting rows or cells, changing the nature of concepts, and resizing the
' window. Grid rows 0 and 1 are never treated as data, and the last row is a trailing entry row,
' so each action clears that row's selection first and works only on rows 2 to Count-2. Whole-row
' copies are not put on the clipboard but saved as lists of row ids in user settings, and Pegar
' reads them back. Edits call NuevoCambio first and then refresh this grid and frmGrid1.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid2
    Inherits System.Windows.Forms.Form

#Region " DECLARACIONES "
#End Region

    ''' <summary>
    ''' A toggle pair: each click handler hides its own button and shows the other, so only one is
    ''' visible at a time.
    ''' </summary>
    Friend WithEvents tsbMaximizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRestaurar As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Deletes the selected data rows from the budget and the grid; with preguntar False the
    ''' confirmation is skipped, which Cortar relies on after it has copied the rows.
    ''' </summary>
    Public Sub EliminarSeleccion(ByVal preguntar As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim primer_registro As Integer
        Dim idx As Long
        Dim padre As Long
        Dim p As Integer
        Dim borrar As Boolean = True
        Dim concepto As clsConcepto

        ' Deselecting the trailing entry row keeps it out of the selection count and the deletion
        ' loop.
        FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False

        If FlexGrid.Rows.Selected.Count = 0 Then

        Else
            If FlexGrid.Rows.Selected.Count = 1 Then
                ' A single selection on the entry row has nothing to delete, so the method returns
                ' without refreshing or refocusing.
                If FlexGrid.Row = FlexGrid.Rows.Count - 1 Then Exit Sub
                If preguntar Then
                    ' The prompt appears only when the user setting confPreguntarSupr is "SI"; an
                    ' empty or absent setting deletes without asking.
                    If GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "") = "SI" Then
                        If MessageBox.Show("Va a eliminar un registro. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then borrar = False
                    End If
                End If
            Else
                If GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "") = "SI" Then
                    If preguntar Then
                        If MessageBox.Show("Va a eliminar " & FlexGrid.Rows.Selected.Count & " registros. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then borrar = False
                    End If
                End If
            End If

            If borrar Then
                frmMain.ActivarBarraProgreso()
                frmMain.Cursor = Cursors.WaitCursor

                NuevoCambio("frmGrid2")
                padre = GetLastNode(ruta_grid2)

                ' Rows are walked from the bottom up so that removing row i does not shift the
                ' rows still to be visited. primer_registro ends as the lowest selected row; for
                ' example, with rows 2 and 4 selected, row 4 is removed first and then row 2,
                ' leaving primer_registro = 2.
                For i = FlexGrid.Rows.Count - 2 To 2 Step -1
                    If FlexGrid.Rows(i).Selected Then
                        primer_registro = i
                        idx = FlexGrid.GetData(i, "idx")
                        ' Rows with an idx belong to a stored partida and are deleted through it;
                        ' rows without one only shift the positions in the parent's decomposition,
                        ' starting from the row's own position i-1.
                        If idx > 0 Then
                            pmt.Partida(idx).Eliminar()
                        Else
                            pmt.Concepto(padre).Descomposicion().DecrementarPosiciones(i - 1)
                        End If
                        FlexGrid.Rows.Remove(i)
                    End If
                Next
                ' Positions are rebuilt as row minus one, so row 2 becomes position 1, row 3
                ' position 2, and so on, with no gaps left by the deleted rows.
                For j = 2 To FlexGrid.Rows.Count - 2
                    p = j - 1
                    FlexGrid.SetData(j, "posicion", p)
                Next

                'aqui eliminar la descomposicion del presupuesto:
                concepto = pmt.Concepto(padre)
                ' Once the rows are gone, the parent concept's price and the budget are
                ' recalculated before the datasets are written and cleared.
                concepto.ActualizarPrecio()
                concepto.SetDataBoolean("esNuevo", True)
                pmt.ActualizarPresupuesto()

                UpdateDataSetPMT()
                ClearDataSetPMT()

                ' Both grids are redrawn, this one positioned at the lowest deleted row.
                ActualizarVista(primer_registro, FlexGrid.Col)
                frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)

                frmMain.Cursor = Cursors.Default
                frmMain.DesactivarBarraProgreso()
            End If

            Me.Focus()
            FlexGrid.Focus()
            FlexGrid.Refresh()
        End If
    End Sub


    Private Sub mnuOpcionesRejillaInsertar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaInsertar.Click
        Dim padre As Long
        Dim f As Integer
        Try
            padre = GetLastNode(ruta_grid2)
            ' With several rows selected, the cursor is moved to the first selected data row so
            ' the insertion lands there. The loop always stops because at least two rows are
            ' selected.
            If FlexGrid.Rows.Selected.Count > 1 Then
                f = 2
                Do While FlexGrid.Rows(f).Selected = False
                    f += 1
                Loop
                FlexGrid.Row = f
            Else
                f = FlexGrid.Row
            End If
            InsertarRegistro()
        Catch ex As Exception
            AddLog("frmGrid2.mnuOpcionesRejillaInsertar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Adds up imp_real over the selected rows that have an idx; rows without one add nothing.
    ''' </summary>
    Private Sub mnuOpcionesRejillaSuma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaSuma.Click
        Dim i As Integer
        Dim valor As String
        Dim idx As Long
        Dim partida As clsPartida
        Dim total As Decimal

        Try
            total = 0
            FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
            For i = 2 To FlexGrid.Rows.Count - 2
                If FlexGrid.Rows(i).Selected Then
                    idx = FlexGrid.GetData(i, "idx")
                    If idx > 0 Then
                        partida = pmt.Partida(idx)
                        total += partida.GetDataDecimal("imp_real")
                    End If
                End If
            Next
            ' The number of decimals follows decDI; with decDI = 2 the pattern ends in ".00", so a
            ' total of 1234.5 is shown with two decimals.
            valor = "###,###,###,###,##0." & StrDup(decDI, "0")
            MessageBox.Show("Los registros seleccionados suman un importe total de: " & Format(total, valor) & " € ", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            AddLog("frmGrid2.mnuOpcionesRejillaSuma_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub mnuOpcionesRejillaEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaEliminar.Click
        ' Deletes as the Delete key does.
        FlexGrid_KeyDown(FlexGrid, New KeyEventArgs(Keys.Delete))
    End Sub

    Private Sub mnuOpcionesRejillaCortar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaCortar.Click
        Try
            Cortar()
        Catch ex As Exception
            AddLog("frmGrid2.mnuOpcionesRejillaCortar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuOpcionesRejillaCopiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaCopiar.Click
        Try
            Copiar()
        Catch ex As Exception
            AddLog("frmGrid2.mnuOpcionesRejillaCopiar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuOpcionesRejillaPegar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaPegar.Click
        Try
            Pegar()
        Catch ex As Exception
            AddLog("frmGrid2.mnuOpcionesRejillaPegar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuOpcionesRejillaEnviar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaEnviar.Click
        ' Passes the action to the main form's send-selection menu item; in the super-user build
        ' Panel1 is hidden afterwards.
        frmMain.mnuBaseEnviarSeleccion.PerformClick()
        If version_super_usuario Then
            Panel1.Visible = False
        End If
    End Sub

    Private Sub mnuNaturaleza0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNaturaleza0.Click
        CambiarNaturaleza("0")
    End Sub

    Private Sub mnuNaturaleza1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNaturaleza1.Click
        CambiarNaturaleza("1")
    End Sub

    Private Sub mnuNaturaleza2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNaturaleza2.Click
        CambiarNaturaleza("2")
    End Sub

    Private Sub mnuNaturaleza3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNaturaleza3.Click
        CambiarNaturaleza("3")
    End Sub

    ''' <summary>
    ''' Sets the nature code of the concept named in each row's "hijo" column.
    ''' </summary>
    Private Sub CambiarNaturaleza(ByVal tipo As String)
        Dim i As Integer
        Dim idx As Long
        Dim hijo As Long

        Try
            NuevoCambio("frmGrid2")
            FlexGrid.Rows(FlexGrid.Rows.Count() - 1).Selected = False
            ' With several rows selected, only those that have an idx are changed. Otherwise the
            ' current row is used without that check.
            If FlexGrid.Rows.Selected.Count > 1 Then
                For i = 2 To FlexGrid.Rows.Count() - 2
                    If FlexGrid.Rows(i).Selected Then
                        idx = FlexGrid.GetData(i, "idx")
                        If idx > 0 Then
                            hijo = FlexGrid.GetData(i, "hijo")
                            pmt.Concepto(hijo).SetNaturaleza(tipo)
                        End If
                    End If
                Next i
            Else
                hijo = FlexGrid.GetData(FlexGrid.Row, "hijo")
                pmt.Concepto(hijo).SetNaturaleza(tipo)
            End If
        Catch ex As Exception
            AddLog("frmGrid2.CambiarNaturaleza: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Cutting has three paths. Whole selected rows are copied, passed to PegarPartidasXP and
    ''' deleted without asking. A cell range in the "codigo" column is turned into a row selection
    ''' and cut as rows. Any other cell range is copied and then emptied.
    ''' </summary>
    Public Sub Cortar()
        Dim i As Integer
        Dim j As Integer
        Dim fila_i As Integer
        Dim fila_f As Integer
        Dim col_i As Integer
        Dim col_f As Integer
        FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
        If FlexGrid.Rows.Selected.Count = 0 Then
            'seleccion de una única celda:
            If FlexGrid.Col = FlexGrid.Cols("codigo").Index Then
                'se trata de eliminar registros:
                For i = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                    FlexGrid.Rows(i).Selected = True
                Next
                FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
                If FlexGrid.Rows.Selected.Count > 0 Then Cortar()
            Else
                'copiar la celda y borrar su contenido:
                Copiar()
                fila_i = FlexGrid.Selection.r1
                fila_f = FlexGrid.Selection.r2
                col_i = FlexGrid.Selection.c1
                col_f = FlexGrid.Selection.c2
                NuevoCambio("frmGrid2")
                ' Each visible cell in the range is made current and emptied through
                ' ActualizarCampo, so the clear goes through the same update path as typing.
                For i = FlexGrid.Selection.r1 To FlexGrid.Selection.r2 'filas
                    FlexGrid.Row = i
                    For j = col_i To col_f 'columnas
                        If FlexGrid.Cols(j).Visible Then
                            FlexGrid.Col = j
                            ActualizarCampo("")
                        End If
                    Next
                Next
            End If
        Else
            Copiar()
            PegarPartidasXP()
            EliminarSeleccion(False)
        End If
    End Sub

    ''' <summary>
    ''' Puts cell text on the system clipboard, or, when whole rows are selected, records the source
    ''' budget and the row ids in user settings for Pegar.
    ''' </summary>
    Public Sub Copiar()
        Dim i As Integer
        Dim j As Integer
        Dim ids As String
        Dim hojas() As String
        Dim valores() As String
        Dim valor As String
        Dim idx As Long
        Dim concepto As String
        Dim hoja As String

        FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
        Clipboard.Clear()
        If FlexGrid.Rows.Selected.Count = 0 Then
            'seleccion de una única celda:
            With FlexGrid.Selection
                ' A single cell copies its displayed text. A range is written as tab-separated
                ' columns and line-separated rows, skipping hidden columns; for example, a 2x2
                ' range a,b / c,d becomes "a<tab>b", a line break, then "c<tab>d", with trailing
                ' tabs and the final line break trimmed.
                If .c1 = .c2 And .r1 = .r2 Then
                    SetTextClipboard(FlexGrid.GetDataDisplay(FlexGrid.Row, FlexGrid.Col))
                Else
                    valor = ""
                    For i = .r1 To .r2 'filas
                        For j = .c1 To .c2 'columnas
                            If FlexGrid.Cols(j).Visible Then
                                valor = valor & FlexGrid.GetDataDisplay(i, j) & vbTab
                            End If
                        Next
                        valor = valor.TrimEnd(vbTab)
                        valor = valor & vbNewLine
                    Next
                    valor = valor.TrimEnd(New Char() {Chr(13), Chr(10)})
                    SetTextClipboard(valor)
                End If
            End With
        Else
            'copiado de partidas de presupuesto:
            SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt.rutaPresupuesto)
            SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen_adjuntos", pmt.rutaAdjuntos)

            ' The id list is delimited by slashes, for example "/12/40/" for two rows. Rows
            ' without an idx or with an empty code are left out, so the list stays "/" when
            ' nothing qualifies.
            ids = "/"
            For i = 2 To FlexGrid.Rows.Count() - 2
                If FlexGrid.Rows(i).Selected Then
                    idx = FlexGrid.GetData(i, "idx")
                    If idx > 0 Then
                        concepto = FlexGrid.GetData(i, "codigo").ToString()
                        If concepto = "" Then
                            'partida de medición o certificación
                        Else
                            ids = ids & idx & "/"
                        End If
                    End If
                End If
            Next
            SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", ids)
            ' The other two lists are reset to "/" so that no earlier copy is carried into this
            ' one.
            SaveSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", "/")
            SaveSetting("NORNEDOR", "CopyPaste", "conceptos_origen", "/")
            FlexGrid.Focus()
        End If
    End Sub

    Public Sub Pegar()
        Dim col_i As Integer, col_f As Integer
        Dim fila_i As Integer, fila_f As Integer
        Dim i As Integer
        Dim j As Integer
        Dim c As Integer
        Dim v As Integer
        Dim texto_pegado As String
        Dim hojas() As String
        Dim valores() As String
        Dim valor As String
        Dim idx As Long
        Dim concepto As String
        Dim hoja As String
        Dim value As String

        ' Text on the clipboard is pasted into cells. Otherwise the row ids saved by Copiar are
        ' pasted as partidas.
        If Clipboard.ContainsText And Not Clipboard.GetText() = "" Then
            col_i = FlexGrid.Selection.c1
            col_f = FlexGrid.Selection.c2
            fila_i = FlexGrid.Selection.r1
            fila_f = FlexGrid.Selection.r2

            texto_pegado = Clipboard.GetText.Replace("     ", vbTab)
            texto_pegado = Clipboard.GetText()

            ' Plain text going into one cell opens the cell editor with the text and leaves it
            ' open for the user to confirm.
            If col_i = col_f And fila_i = fila_f And Not texto_pegado.Contains(vbCr) And Not texto_pegado.Contains(vbTab) Then
                If FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
                    FlexGrid.StartEditing()
                    If editando_celda Then
                        FlexGrid.Editor.Text = texto_pegado
                    End If
                End If
            Else
                j = 0
                ReDim hojas(0)
                ' The text is split into lines on CR+LF, each line becoming one grid row starting
                ' at the top of the selection.
                Do While texto_pegado <> ""
                    ReDim Preserve hojas(j)
                    If texto_pegado.Contains(vbNewLine) Then
                        hojas(j) = texto_pegado.Substring(0, texto_pegado.IndexOf(vbNewLine))
                        texto_pegado = texto_pegado.Substring(texto_pegado.IndexOf(vbNewLine) + 2)
                    Else
                        hojas(j) = texto_pegado
                        texto_pegado = ""
                    End If
                    j += 1
                Loop
                i = fila_i
                j = 0
                Do While j < hojas.Length
                    FlexGrid.Row = i
                    valores = hojas(j).Split(Chr(9))
                    c = col_i
                    v = 0
                    ' Values fill visible columns from the selection's first column. A visible but
                    ' read-only column still uses up a value; hidden columns do not. For example,
                    ' "x<tab>y" over a read-only column followed by an editable one writes only y.
                    Do While c < FlexGrid.Cols.Count And v < valores.Length
                        If FlexGrid.Cols(c).Visible Then
                            value = valores(v).Trim
                            If FlexGrid.Cols(c).AllowEditing Then
                                FlexGrid.Col = c
                                FlexGrid.StartEditing()
                                If editando_celda Then
                                    FlexGrid.Editor.Text = value
                                End If
                                FlexGrid.FinishEditing()
                            End If
                            v += 1
                        End If
                        c += 1
                    Loop
                    i += 1
                    j += 1
                Loop
            End If

        Else
            concepto = GetSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")
            ' "/" is the empty id list written by Copiar or the default when nothing was saved, so
            ' there is nothing to paste.
            If concepto = "/" Then Exit Sub

            pmt.UpdateDataSet("Descomposiciones")
            NuevoCambio("frmGrid2")
            ' The target is the concept whose decomposition this grid shows, the last node of
            ' ruta_grid2.
            Dim hijo As Long = GetLastNode(ruta_grid2)
            fila_i = FlexGrid.Row
            col_i = FlexGrid.Col

            DesactivarEntorno()
            frmMain.Cursor = Cursors.WaitCursor

            ' Grid rows are one above their positions, so the paste point is the cursor row minus
            ' one.
            j = fila_i - 1

            dp_comparadas = ""
            pmt.Concepto(hijo).Descomposicion().PegarPartidas(j)
            ActivarEntorno()

            frmMain.Cursor = Cursors.Default

            ActualizarVista(fila_i, col_i)

            ' The pasted partidas are selected; for example, with the cursor on row 4 and two
            ' partidas pasted, rows 4 and 5 end up selected.
            For i = j + 1 To j + numero_partidas_pegadas
                FlexGrid.Rows(i).Selected = True
            Next

            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)

            'actualizar mediciones:
            If isOpen("frmGridM") Then
                frmGrid1.ActualizarLineasMedicion()
            End If

            'actualizar certificaciones:
            If isOpen("frmGridC") Then
                frmGrid1.ActualizarLineasCertificacion()
            End If

            Me.Focus()
            FlexGrid.Focus()
        End If
    End Sub

    ''' <summary>
    ''' One-shot timer: it switches itself off, then returns focus to the grid.
    ''' </summary>
    Private Sub tmrDoubleClick_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDoubleClick.Tick
        tmrDoubleClick.Enabled = False
        FlexGrid.Focus()
    End Sub

    ''' <summary>
    ''' One-shot timer that switches itself off and clears click_out.
    ''' </summary>
    Private Sub tmrEditOpen_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrEditOpen.Tick
        tmrEditOpen.Enabled = False
        click_out = False
    End Sub

    ''' <summary>
    ''' Selects only the data rows, leaving the two top rows and the entry row unselected.
    ''' </summary>
    Public Sub SeleccionarTodo()
        Dim f As Integer
        For f = 2 To FlexGrid.Rows.Count - 2
            FlexGrid.Rows(f).Selected = True
        Next
    End Sub
    ''' <summary>
    ''' Unlike SeleccionarTodo, this clears every row, including the top rows and the entry row.
    ''' </summary>
    Public Sub DeseleccionarFilas()
        Dim f As Integer
        For f = 0 To FlexGrid.Rows.Count - 1
            FlexGrid.Rows(f).Selected = False
        Next
    End Sub
    Public Sub DeseleccionarColumnas()
        Dim c As Integer
        For c = 0 To FlexGrid.Cols.Count - 1
            FlexGrid.Cols(c).Selected = False
        Next
    End Sub

    Private Sub tsbMaximizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMaximizar.Click
        Dim w As Integer
        Dim h As Integer
        ' The window is sized to the main form's screen working area, with a fixed margin whose
        ' height depends on windows_vista.
        w = Screen.GetWorkingArea(frmMain).Width - 4
        If windows_vista Then
            h = Screen.GetWorkingArea(frmMain).Height - 110
        Else
            h = Screen.GetWorkingArea(frmMain).Height - 114
        End If
        Me.BringToFront()
        Me.Top = 0
        Me.Left = 0
        Me.Width = w
        Me.Height = h
        tsbMaximizar.Visible = False
        tsbRestaurar.Visible = True
        My.Application.DoEvents()
    End Sub

    Private Sub tsbRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRestaurar.Click
        tsbMaximizar.Visible = True
        tsbRestaurar.Visible = False
        ' Restoring hands the layout back to ColocarGrids instead of saving and reapplying the
        ' earlier size.
        ColocarGrids()
        My.Application.DoEvents()
    End Sub

End Class
