' Drives the editing grid: a click on a single editable cell opens the editor, editing on the last
' row first inserts a blank record, and an edited value is saved only when its text changed,
' except in the condiciones and formula columns. Column widths the user drags are stored under
' keys chosen by chapter view and form width, then reapplied. On focus, the status bar of the main
' form shows the code and long text of the concept on the current line. Fields shared with the
' rest of the form, such as texto_anterior, click_out and id_linea_actual, link these handlers.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    '--- Rejilla --
    Private Sub AñadirRegistro()
        Dim row As Integer = FlexGrid.Row
        Dim col As Integer = FlexGrid.Col

        ' The flag is true only while the insert runs, so other handlers can tell this blank-row
        ' insert from a user change.
        insertando_fila_vacia = True
        FlexGrid.Rows.Insert(row)
        insertando_fila_vacia = False

        ' Zero marks the new row as not yet tied to a stored line, so the focus handler clears the
        ' status bar instead of looking up a concept.
        id_linea_actual = 0
        FlexGrid.Row = row
        FlexGrid.Col = col
        FlexGrid.Refresh()

        FlexGrid.Rows(row).Clear(ClearFlags.Content)
        FlexGrid.SetData(row, "idx", 0)
        ' posicion is one less than the grid row, e.g. inserting at row 3 stores 2.
        FlexGrid.SetData(row, "posicion", row - 1)

        id_textolargo = 0
        My.Forms.frmMain.ActualizarBarraEstado("", "")

        ConfigurarAnchoColumnas()
    End Sub

    Private Sub FlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.AfterEdit

        Try

            ' While tmrPredict runs, the edit is dropped entirely: no change is registered and
            ' nothing is written.
            If tmrPredict.Enabled Then
                Exit Sub
            End If

            Dim nombre_columna As String = FlexGrid.Cols(col_actual).Name
            Dim texto_actual As String = FlexGrid.GetDataDisplay(row_actual, col_actual)

            '-- No se guarda el nuevo valor si es igual al anterior.
            If nombre_columna <> "condiciones" And nombre_columna <> "formula" Then
                If texto_actual = texto_anterior Then
                    Exit Sub
                End If
            End If

            ' The change is registered for this form before ActualizarCampo writes the displayed
            ' text.
            NuevoCambio("frmGrid1")

            ActualizarCampo(texto_actual)

        Catch ex As Exception
            AddLog("frmGrid1.FlexGrid_AfterEdit: " & ex.Message)
            MessageBox.Show("Error editando la rejilla. Consulte al servicio técnico.")
        End Try

    End Sub

    Private Sub FlexGrid_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.AfterResizeColumn
        If vista_capitulos Then
            ' A "2" suffix keeps separate widths for when the form is narrower than half the main
            ' window. The prefix cfg1c is used in chapter view and cfg1p otherwise, e.g. column
            ' codigo in narrow chapter view saves to cfg1c_ancho_codigo2.
            If Me.Width < My.Forms.frmMain.Width / 2 Then
                pmt.UpdateOtrosDatos("cfg1c_ancho_" & FlexGrid.Cols(e.Col).Name & "2", CStr(FlexGrid.Cols(e.Col).Width))
            Else
                pmt.UpdateOtrosDatos("cfg1c_ancho_" & FlexGrid.Cols(e.Col).Name, CStr(FlexGrid.Cols(e.Col).Width))
            End If
        Else
            If Me.Width < My.Forms.frmMain.Width / 2 Then
                pmt.UpdateOtrosDatos("cfg1p_ancho_" & FlexGrid.Cols(e.Col).Name & "2", CStr(FlexGrid.Cols(e.Col).Width))
            Else
                pmt.UpdateOtrosDatos("cfg1p_ancho_" & FlexGrid.Cols(e.Col).Name, CStr(FlexGrid.Cols(e.Col).Width))
            End If
        End If

        ConfigurarAnchoColumnas()

        If version_super_usuario And isTryUser Then
            ' The loop stops before the last row, the empty entry row, and resizes every other row
            ' with word wrap on.
            For fila As Integer = 0 To FlexGrid.Rows.Count - 2
                FlexGrid.Styles.Normal.WordWrap = True
                FlexGrid.AutoSizeRow(fila)
            Next
        End If
    End Sub

    Private Sub FlexGrid_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexGrid.AfterRowColChange

        ' Landing on the codigo column scrolls the grid back to its first column.
        If FlexGrid.Col = FlexGrid.Cols("codigo").Index Then
            FlexGrid.LeftCol = 0
        End If

    End Sub

    Private Sub FlexGrid_BeforeDragColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles FlexGrid.BeforeDragColumn
        e.Cancel = True

        MessageBox.Show("No está permitido cambiar el orden de las columnas.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)

    End Sub

    Private Sub FlexGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.BeforeEdit

        Try

            ' Inserting at the last row's index pushes the empty entry row down, so the edit goes
            ' into a new blank record above it.
            If FlexGrid.Row = FlexGrid.Rows.Count - 1 Then
                AñadirRegistro()
            End If

        Catch ex As Exception
            AddLog("frmGrid1.FlexGrid_BeforeEdit: " & ex.Message)
            MessageBox.Show("Error en la rejilla al añadir un registro. Consulte al servicio técnico.")
        End Try

    End Sub

    Private Sub FlexGrid_BeforeResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.BeforeResizeColumn
        If e.Col = 0 Then
            e.Cancel = True
        End If
    End Sub

    Private Sub FlexGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.Click

        ' The editor opens only for a single-cell selection in an editable column, when
        ' tmrEditOpen is off and click_out and seleccionando_filas are both false.
        If Not tmrEditOpen.Enabled And Not click_out Then
            With FlexGrid
                If .Selection.r1 = .Selection.r2 And .Selection.c1 = .Selection.c2 Then
                    If .Cols(.Col).AllowEditing Then
                        If Not seleccionando_filas Then
                            .StartEditing()
                        End If
                    End If
                End If
            End With
        End If

    End Sub

    Private Sub FlexGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.DoubleClick
        ' A pending edit is discarded by putting texto_anterior back into the editor before
        ' finishing it, so the double-click saves nothing.
        If editando_celda Then
            FlexGrid.Editor.Text = texto_anterior
            FlexGrid.FinishEditing()
        End If

        tmrDoubleClick.Enabled = True

        BajarNivel()
    End Sub

    Private Sub FlexGrid_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.GotFocus

        Try
            If Not isOpen("frmGrid1") Then
                Exit Sub
            End If

            ' Setting click_out here keeps the Click handler from opening the editor.
            click_out = True

            ' A concept is looked up only for a saved line on a row after row 0 and before the
            ' last row.
            If id_linea_actual > 0 And row_actual > 0 And row_actual < FlexGrid.Rows.Count - 1 Then

                Dim id_concepto As Long = CLng(FlexGrid.GetData(row_actual, "hijo"))

                ' A zero hijo means no concept, and the status bar is left unchanged.
                If id_concepto = 0 Then
                    Exit Sub
                End If

                Dim concepto As clsConcepto = pmt.Concepto(id_concepto)
                Dim codigo As String = concepto.GetDataCodigo()
                Dim texto_largo As String = concepto.GetDataTextoLargo()
                id_textolargo = id_concepto
                My.Forms.frmMain.ActualizarBarraEstado(codigo, texto_largo)
            Else
                id_textolargo = 0
                My.Forms.frmMain.ActualizarBarraEstado("", "")
            End If

        Catch ex As Exception
            AddLog("frmGrid1.FlexGrid_RowColChange: " & ex.Message)
            MessageBox.Show("Error seleccionando la rejilla. Consulte al servicio técnico.")
        End Try

    End Sub

End Class
