' Handles the grid's context-menu importance actions and the cut, copy and paste commands for the
' form's grids. Copying does one of three things: it puts visible cell text on the clipboard as
' tab- and CRLF-separated text; it remembers a whole quantity column for a later column-to-column
' transfer; or, for selected rows, it clears the clipboard and stores the source budget path and
' the selected line indices in persisted settings. Pasting reads these back: clipboard text fills
' editable visible cells from the selection's top-left, a remembered quantity column is routed
' through frmTransform, and stored lines are pasted as partidas or as concepts by code through
' PegarConcepto. Cutting is built from Copiar followed by clearing cells or removing the selected
' rows. The methods share state through the CopyPaste settings, CCconcepto/CCorigen, ruta_grid1
' and numero_partidas_pegadas.
Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the concept id from the current row's "hijo" column and sets its importance to
    ''' "Media". NuevoCambio runs before the change is made. Any exception is logged under the
    ''' handler's name, and the user sees only a generic message.
    ''' </summary>
    Private Sub mnuImportanciaMedia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportanciaMedia.Click
        Try
            NuevoCambio("")
            Dim id_concepto As Long = FlexGrid.GetData(FlexGrid.Row, "hijo")
            pmt.Concepto(id_concepto).SetImportancia("Media")
        Catch ex As Exception
            AddLog("frmGrid1.mnuImportanciaMedia_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as the "Media" handler, but sets the importance to "Baja".
    ''' </summary>
    Private Sub mnuImportanciaBaja_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportanciaBaja.Click
        Try
            NuevoCambio("")
            Dim id_concepto As Long = FlexGrid.GetData(FlexGrid.Row, "hijo")
            pmt.Concepto(id_concepto).SetImportancia("Baja")
        Catch ex As Exception
            AddLog("frmGrid1.mnuImportanciaBaja_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern, but calls SetFabricante on the concept instead of passing an importance
    ''' string.
    ''' </summary>
    Private Sub mnuImportanciaFabricante_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportanciaFabricante.Click
        Try
            NuevoCambio("")
            Dim id_concepto As Long = FlexGrid.GetData(FlexGrid.Row, "hijo")
            pmt.Concepto(id_concepto).SetFabricante()
        Catch ex As Exception
            AddLog("frmGrid1.mnuImportanciaFabricante_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try

    End Sub

    Private Sub mnuOpcionesRejillaActaPC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaActaPC.Click
        frmReportAP.Show()
    End Sub

#Region "Eventos de edición de celdas"

    Public Sub Cortar()
        If ActiveControl.Name = "FlexGrid" Then
            ' The last grid row is deselected before the selected rows are counted, so it never
            ' triggers the row-cut branch and is never cut.
            Me.FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False
            If FlexGrid.Rows.Selected.Count = 0 Then
                ' A cell range in the codigo column becomes a row selection, and Cortar then calls
                ' itself to take the row-cut branch. The last row is excluded through Count - 2:
                ' with 8 rows and a selection from row 3 to row 10, only rows 3 to 6 are selected.
                If FlexGrid.Col = FlexGrid.Cols("codigo").Index Then
                    Dim seleccion As C1.Win.C1FlexGrid.CellRange = FlexGrid.Selection
                    For i As Integer = seleccion.r1 To Math.Min(seleccion.r2, FlexGrid.Rows.Count - 2)
                        FlexGrid.Rows(i).Selected = True
                    Next
                    ' Recursion happens only if some row was actually selected. A range lying only
                    ' on the last row therefore does nothing.
                    If FlexGrid.Rows.Selected.Count > 0 Then Cortar()
                Else
                    ' For other columns, the range's text is copied first and then every visible
                    ' cell in the range is emptied with ActualizarCampo(""). NuevoCambio is called
                    ' once, before any cell is cleared.
                    Copiar()
                    Dim seleccion As C1.Win.C1FlexGrid.CellRange = FlexGrid.Selection
                    Dim aR1, aR2, aC1, aC2 As Integer
                    aR1 = seleccion.r1
                    aR2 = seleccion.r2
                    aC1 = seleccion.c1
                    aC2 = seleccion.c2
                    NuevoCambio("frmGrid1")

                    ' Row and Col are moved to each cell before ActualizarCampo is called, because
                    ' that method takes no cell argument. The column bounds come from the values
                    ' saved before the loop.
                    For j As Integer = FlexGrid.Selection.r1 To FlexGrid.Selection.r2
                        FlexGrid.Row = j
                        For i As Integer = aC1 To aC2
                            If FlexGrid.Cols(i).Visible Then
                                FlexGrid.Col = i
                                ActualizarCampo("")
                            End If
                        Next

                    Next
                End If
            Else
                ' Whole rows are copied into the settings and then removed with
                ' EliminarSeleccion(False). The wait cursor is shown while PegarPartidasXP and the
                ' removal run.
                Copiar()
                frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

                modCopyPaste.PegarPartidasXP()
                EliminarSeleccion(False)

                frmMain.Cursor = System.Windows.Forms.Cursors.Default

            End If
        ElseIf Me.ActiveControl.Name = "fgCategorias" Or Me.ActiveControl.Name = "fgPropiedades" Then
            ' In the category and property grids, cutting is a copy followed by a simulated Delete
            ' key on the focused control.
            Copiar()
            SendKeys.Send("{Delete}")
        End If

    End Sub

    Public Sub Copiar()
        Call UpdateDataSetPMT()

        ' The clipboard is cleared on every path. After a row copy or a whole-column copy it
        ' therefore holds no text, which is what sends Pegar into its non-text branches.
        Clipboard.Clear()
        If ActiveControl.Name = "FlexGrid" Then

            Me.FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False

            If FlexGrid.Rows.Selected.Count = 0 Then

                With FlexGrid.Selection
                    If .c1 = .c2 And .r1 = .r2 Then
                        SetTextClipboard(FlexGrid.GetDataDisplay(FlexGrid.Row, FlexGrid.Col))
                    ElseIf (.c1 = .c2 And .r1 = 2 And .r2 = FlexGrid.Rows.Count - 1) Then
                        Dim columna As String = FlexGrid.Cols(FlexGrid.Col).Name
                        If columna = "cant_tipo" Or columna = "cant_real" Or columna = "cant_cert" Then
                            If ruta_grid1 <> "/" Then
                                CCconcepto = GetLastNode(ruta_grid1)
                                CCorigen = columna
                            End If
                        End If
                    Else

                        ' Builds tab-separated visible cells with one CRLF per row. For example, a
                        ' 2×2 block holding A, B / C, D becomes "A<tab>B<CRLF>C<tab>D".
                        Dim clipText As String = ""
                        For i As Integer = .r1 To .r2
                            For j As Integer = .c1 To .c2
                                If FlexGrid.Cols(j).Visible Then
                                    clipText &= FlexGrid.GetDataDisplay(i, j) & vbTab
                                End If
                            Next
                            ' TrimEnd removes every trailing tab, so empty cells at the end of a
                            ' row are dropped as well as the final separator.
                            clipText = clipText.TrimEnd(vbTab)
                            clipText &= vbCrLf
                        Next
                        ' Strips the last CRLF, and also any trailing rows that ended up empty.
                        clipText = clipText.TrimEnd(vbCr, vbLf)
                        SetTextClipboard(clipText)
                    End If
                End With
            Else

                ' The source budget and attachment paths are persisted so that the paste side,
                ' including PegarConcepto, can read where the lines came from.
                SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt.rutaPresupuesto)
                SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen_adjuntos", pmt.rutaAdjuntos)

                ' Builds a "/"-delimited list of line indices. Rows with idx 5 and 9 give "/5/9/".
                ' Rows with idx 0 or an empty codigo are skipped.
                Dim lineas_filias As String = "/"
                Dim idx As Long
                Dim codigo As String

                For i As Integer = 2 To FlexGrid.Rows.Count - 2

                    If FlexGrid.Rows(i).Selected Then
                        idx = FlexGrid.GetData(i, "idx").ToString
                        If idx > 0 Then

                            codigo = FlexGrid.GetData(i, "codigo").ToString
                            If codigo = "" Then

                            Else
                                lineas_filias &= idx & "/"

                                ' This setting is overwritten on each qualifying row, so it ends
                                ' up holding the code of the last such row.
                                SaveSetting("NORNEDOR", "CopyPaste", "codigo_especial", codigo)

                            End If

                        End If

                    End If

                Next
                ' lineasMC_origen and conceptos_origen are reset to "/", so a later paste of this
                ' copy follows the partidas path in Pegar.
                SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", lineas_filias)
                SaveSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", "/")
                SaveSetting("NORNEDOR", "CopyPaste", "conceptos_origen", "/")

                Me.FlexGrid.Focus()

            End If
        End If
    End Sub

    Public Sub Pegar()
        If ActiveControl.Name = "FlexGrid" Then

            Dim num_partida As Integer
            Dim contador As Integer
            Dim valor_campo_seleccion As String
            Dim columna As String

            Dim dato() As String

            ' Text on the clipboard takes precedence over any rows stored in the settings.
            If Clipboard.ContainsText And (Clipboard.GetText <> "") Then
                With FlexGrid.Selection
                    Dim aC1 As Integer = .c1
                    Dim aC2 As Integer = .c2
                    Dim aR1 As Integer = .r1
                    Dim aR2 As Integer = .r2
                    ' Runs of five spaces are turned into tabs, so space-aligned text splits into
                    ' columns.
                    Dim clipText As String = Clipboard.GetText.Replace("     ", vbTab)

                    ' A single target cell with a single value opens the editor, places the text
                    ' and moves the caret to the end. The edit is left open and is written only if
                    ' editando_celda shows the editor started.
                    If aC1 = aC2 And aR1 = aR2 And Not clipText.Contains(vbCr) And Not clipText.Contains(vbTab) Then
                        If FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
                            FlexGrid.StartEditing()
                            If Me.editando_celda Then
                                FlexGrid.Editor.Text = clipText
                                SendKeys.Send("{End}")
                            End If
                        End If
                    Else
                        ' Pasting into the codigo column asks for confirmation when
                        ' id_linea_actual > 0 and the text has several lines or the target cell
                        ' already has a code. Answering No returns before the final
                        ' UpdateDataSetPMT.
                        If aC1 = FlexGrid.Cols("codigo").Index Then
                            If id_linea_actual > 0 And (clipText.Contains(vbCrLf) Or FlexGrid.GetDataDisplay(aR1, aC1) <> "") Then
                                If MessageBox.Show("Va a reemplazar partidas, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return
                            End If
                        End If

                        ' One value over a range is written into each visible editable cell, with
                        ' FinishEditing committing each one. For example, "5" pasted over 3 rows ×
                        ' 2 editable columns sets six cells.
                        If Not clipText.Contains(vbCr) And Not clipText.Contains(vbTab) Then
                            contador = 0
                            For j As Integer = aR1 To aR2
                                FlexGrid.Row = j

                                For i As Integer = aC1 To aC2
                                    If FlexGrid.Cols(i).Visible Then
                                        If FlexGrid.Cols(i).AllowEditing Then
                                            FlexGrid.Col = i
                                            FlexGrid.StartEditing()
                                            If editando_celda Then FlexGrid.Editor.Text = clipText
                                            FlexGrid.FinishEditing()
                                        End If
                                    End If

                                Next

                            Next

                        Else
                            ' Splits the text into lines on CRLF only. Text containing a CR
                            ' without a following LF stays as one line.
                            contador = 0
                            ReDim dato(0)
                            While clipText <> ""
                                ReDim Preserve dato(contador)
                                If clipText.Contains(vbCrLf) Then
                                    dato(contador) = clipText.Substring(0, clipText.IndexOf(vbCrLf))
                                    clipText = clipText.Substring(clipText.IndexOf(vbCrLf) + 2)
                                Else
                                    dato(contador) = clipText
                                    clipText = ""
                                End If
                                contador += 1
                            End While

                            ' Lines are written starting at the selection's top row whatever the
                            ' selection's height, so a paste can extend below the selection.
                            Dim j As Integer = aR1
                            contador = 0
                            While contador < dato.Length
                                FlexGrid.Row = j

                                Dim dato_partidas() As String = dato(contador).Split(vbTab)

                                Dim i As Integer = aC1
                                num_partida = 0

                                ' Only visible columns consume values; hidden ones are skipped. A
                                ' visible read-only column uses up a value without writing it. For
                                ' example, "a<tab>b<tab>c" starting at column 3, with column 4
                                ' hidden and column 5 read-only, writes a to column 3, discards b,
                                ' and writes c to column 6.
                                While i < FlexGrid.Cols.Count And num_partida < dato_partidas.Length
                                    If FlexGrid.Cols(i).Visible Then
                                        valor_campo_seleccion = dato_partidas(num_partida).Trim
                                        If FlexGrid.Cols(i).AllowEditing Then
                                            FlexGrid.Col = i

                                            FlexGrid.StartEditing()
                                            If editando_celda Then FlexGrid.Editor.Text = valor_campo_seleccion
                                            FlexGrid.FinishEditing()

                                        End If
                                        num_partida += 1
                                    End If
                                    i += 1
                                End While
                                j += 1
                                contador += 1

                            End While
                        End If

                    End If

                    ' The record limit is checked after a text paste when version_estudiantes is
                    ' set.
                    If version_estudiantes Then ComprobarMaximoRegistros()
                End With
            Else
                ' The whole-column case mirrors Copiar. It acts only for a quantity column, under
                ' the same concept that was copied from, with a different target column and a
                ' non-empty CCorigen.
                If Me.FlexGrid.Selection.c1 = Me.FlexGrid.Selection.c2 And Me.FlexGrid.Selection.r1 = 2 And Me.FlexGrid.Selection.r2 = FlexGrid.Rows.Count - 1 Then
                    columna = FlexGrid.Cols(FlexGrid.Col).Name
                    If columna = "cant_tipo" Or columna = "cant_real" Or columna = "cant_cert" Then
                        If ruta_grid1 <> "/" Then
                            If CCconcepto = GetLastNode(ruta_grid1) Then
                                If columna <> CCorigen And CCorigen <> "" Then
                                    ' Moves up one level and selects the row, then sets
                                    ' frmTransform to copy-and-replace with the radio button for
                                    ' the source→target pair and clicks Transformar. For example,
                                    ' cant_tipo pasted into cant_cert selects rbTC. BajarNivel
                                    ' then returns to the original level.
                                    SubirNivel()
                                    Me.FlexGrid.Rows(Me.FlexGrid.Row).Selected = True
                                    frmTransform.Show()
                                    frmTransform.rbCopiar.Checked = True
                                    frmTransform.rbReemplazar.Checked = True

                                    If CCorigen = "cant_tipo" Then
                                        If columna = "cant_real" Then
                                            frmTransform.rbTR.Checked = True
                                        Else
                                            frmTransform.rbTC.Checked = True
                                        End If

                                    ElseIf CCorigen = "cant_real" Then
                                        If columna = "cant_tipo" Then
                                            frmTransform.rbRT.Checked = True
                                        Else
                                            frmTransform.rbRC.Checked = True
                                        End If

                                    Else
                                        If columna = "cant_tipo" Then
                                            frmTransform.rbCT.Checked = True
                                        Else
                                            frmTransform.rbCR.Checked = True
                                        End If
                                    End If

                                    frmTransform.isPaste = True
                                    frmTransform.btTransformar.PerformClick()

                                    BajarNivel()
                                End If
                            End If

                        End If
                    End If

                Else
                    Dim lineasD_origen As String
                    Dim conceptos_origen As String

                    Dim siguiente_codigo As String
                    Dim padre As Long

                    lineasD_origen = GetSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")  ' Partidas fruto de una copia
                    conceptos_origen = GetSetting("NORNEDOR", "CopyPaste", "conceptos_origen", "/") ' Conceptos sueltos

                    ' With no stored lines or concepts nothing is pasted, and Exit Sub also skips
                    ' the final UpdateDataSetPMT.
                    If lineasD_origen = "/" And conceptos_origen = "/" Then Exit Sub

                    Call pmt.UpdateDataSet("Descomposiciones")
                    Call NuevoCambio("frmGrid1")

                    ' Pasted items go under the concept at the end of ruta_grid1, or under 0 at
                    ' the root.
                    If ruta_grid1 = "/" Then
                        padre = 0
                    Else
                        padre = GetLastNode(ruta_grid1)
                    End If

                    Dim fila As Integer = Me.FlexGrid.Row
                    Dim columna_actual As Integer = Me.FlexGrid.Col
                    DesactivarEntorno()

                    frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    ' r1 is the current row minus one. It is passed as the insertion position and
                    ' is used later to reselect the pasted rows.
                    Dim r1 As Integer = fila - 1 ' Fila en la que se realizara el pegado

                    If lineasD_origen <> "/" Then ' Prioridad para las partidas filias
                        dp_comparadas = ""
                        pmt.Concepto(padre).Descomposicion().PegarPartidas(r1)
                    Else
                        numero_partidas_pegadas = 0
                        ' Stored concepts are consumed one code at a time: the first node is
                        ' pasted and the loop continues on the rest of the route until only "/"
                        ' remains.
                        While conceptos_origen <> "/"
                            ' Pegamos conceptos:
                            ' - Actualmente no están permitidas las filias ==> Los conceptos pegados son aislados
                            siguiente_codigo = GetFirstNode(conceptos_origen)
                            PegarConcepto(siguiente_codigo)
                            conceptos_origen = GetRightRoute(conceptos_origen)
                        End While
                    End If
                    ' Restores the environment that was disabled before pasting.
                    ActivarEntorno()
                    frmMain.Cursor = System.Windows.Forms.Cursors.Default
                    If version_estudiantes Then ComprobarMaximoRegistros()
                    ' Actualizamos la vista del grid:
                    ActualizarVista(fila, columna_actual)
                    ' Actualizamos la vista de otros grids:
                    If isOpen("frmGrid2") Then ActualizarDescomposicion()
                    ' Refreshes the other grids only when they are open.
                    If isOpen("frmGridM") Then ActualizarLineasMedicion()
                    If isOpen("frmGridC") Then ActualizarLineasCertificacion()

                    ' Reselects rows r1 + 1 to r1 + numero_partidas_pegadas. The counter is reset
                    ' here only on the concept path, and when it is 0 the loop does not run.
                    Dim f1 As Integer = r1 + 1 ' Fila inicial de la selección
                    Dim f2 As Integer = r1 + numero_partidas_pegadas
                    For fila_select As Integer = f1 To f2
                        Me.FlexGrid.Rows(fila_select).Selected = True
                    Next

                    ColocarGrids()

                End If
            End If

        End If

        ' Reached on every path except the early Return and Exit Sub above.
        Call UpdateDataSetPMT()

    End Sub

    ''' <summary>Pegar la partida identificada por su código.</summary>
    ''' <param name="codigo">Código identificador de la partida a pegar</param>
    Public Sub PegarConcepto(ByVal codigo As String)
        ' The source budget path falls back to the current budget when no copy has stored one.
        Dim rutaPmtOrigen As String = GetSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt.rutaPresupuesto)
        Dim pmtOrigen As New clsPMTv8(rutaPmtOrigen, rutaPmtOrigen)
        Dim concepto As clsConcepto = Nothing

        frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' If the current row already has a code, a new row is inserted first so that the existing
        ' line is not overwritten. Otherwise only the change is registered.
        Dim codigo_pegado As String = FlexGrid.GetDataDisplay(FlexGrid.Row, "codigo")
        If codigo_pegado <> "" Then
            InsertarRegistro()
        Else
            Call NuevoCambio("frmGrid1")

        End If

        Dim id As Long = FlexGrid.GetData(FlexGrid.Row, "idx")
        ' A row without a line index gets a new concept. At the root it is a chapter, and its
        ' conSC flag follows permitir_mezclar. Under a parent it is a chapter only when the parent
        ' contains subchapters and mixing is not allowed, and conSC is False. Its tipo is "0" and
        ' its uso is 1.
        If id = 0 Then

            Dim padre As Long
            Dim concepto_es_capitulo As Boolean
            Dim concepto_permite_mezclar As Boolean
            If ruta_grid1 = "/" Then
                padre = 0
                concepto_es_capitulo = True
                concepto_permite_mezclar = permitir_mezclar
            Else
                padre = GetLastNode(ruta_grid1)
                concepto_es_capitulo = (pmt.Concepto(padre).contieneSubcapitulos()) And Not permitir_mezclar
                concepto_permite_mezclar = False
            End If
            Dim partida_nueva As Long = pmt.CrearNuevoConcepto
            concepto = pmt.Concepto(partida_nueva)
            concepto.SetDataBoolean("esCap", concepto_es_capitulo)
            concepto.SetDataBoolean("conSC", concepto_permite_mezclar)
            concepto.SetDataString("tipo", "0")
            concepto.SetDataInteger("uso", 1)

            ' The new partida goes at position Row - 1 under the parent, and its id is written
            ' back to the row's idx column.
            id = pmt.CrearNuevaPartida(padre, partida_nueva, FlexGrid.Row - 1)
            FlexGrid.SetData(FlexGrid.Row, "idx", id)

        End If
        pmt.SetCodigoHijo(id, "", codigo)

        ' If the pasted code exists, the view is refreshed from the next row and the paste is
        ' counted in numero_partidas_pegadas. Otherwise the row is selected and removed.
        If pmt.ExisteConcepto(codigo) Then
            Call ActualizarVista(FlexGrid.Row + 1, FlexGrid.Col)
            numero_partidas_pegadas += 1
        Else
            Me.FlexGrid.Rows(FlexGrid.Row).Selected = True
            EliminarSeleccion(False)
        End If

        Activate()
        frmMain.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

#End Region

End Class
