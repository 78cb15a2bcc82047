' Grid event handlers for the form share three flags and three timers to decide when a cell edit
' starts, commits or is discarded. A single click opens the editor only under set conditions.
' Editing the last row first adds a record. A finished edit is recorded only when its text differs
' from texto_anterior. A double click discards any open edit before calling BajarNivel. Focus
' shows the current concept in the main status bar.
Partial Public Class frmGrid2
    Inherits System.Windows.Forms.Form

    '#### Variables privadas del formulario

    Private seleccionando_filas As Boolean
    Private editando_celda As Boolean
    ''' <summary>
    ''' While true, a click does not open the editor; GotFocus sets it.
    ''' </summary>
    Private click_out As Boolean

    '#### Eventos del FlexGrid

    Private Sub FlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.AfterEdit
        Try
            ' While tmrPredict runs, the finished edit is ignored.
            If tmrPredict.Enabled Then Exit Sub
            Dim texto_nuevo As String = FlexGrid.GetDataDisplay(row_actual, col_actual)
            ' Unchanged text records no change and updates no field.
            If (texto_nuevo = texto_anterior) Then Exit Sub
            NuevoCambio("frmGrid2")
            ActualizarCampo(texto_nuevo)
        Catch ex As Exception
            AddLog("frmGrid2.FlexGrid_AfterEdit: " & ex.Message)
            MessageBox.Show("Error editando la rejilla. Consulte al servicio técnico.")
        End Try
    End Sub
    Private Sub FlexGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.BeforeEdit
        Try
            ' Editing the last row adds a record first: with 5 rows, editing row 4 triggers it.
            If FlexGrid.Row = FlexGrid.Rows.Count - 1 Then
                AñadirRegistro()
            End If
        Catch ex As Exception
            AddLog("frmGrid2.FlexGrid_BeforeEdit: " & ex.Message)
            MessageBox.Show("Error en la rejilla al añadir un registro. Consulte al servicio técnico.")
        End Try
    End Sub
    Private Sub FlexGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.Click
        If Not tmrEditOpen.Enabled And Not click_out Then
            ' The editor opens only for a single-cell selection in an editable column, and only
            ' when rows are not being selected.
            If FlexGrid.Selection.r1 = FlexGrid.Selection.r2 And FlexGrid.Selection.c1 = FlexGrid.Selection.c2 Then
                If FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
                    If Not seleccionando_filas Then
                        FlexGrid.StartEditing()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub FlexGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.DoubleClick
        If editando_celda Then
            ' Putting texto_anterior back before finishing keeps the double click from committing
            ' typed text.
            FlexGrid.Editor.Text = texto_anterior
            FlexGrid.FinishEditing()
        End If
        tmrDoubleClick.Enabled = True
        BajarNivel()
    End Sub
    Private Sub FlexGrid_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.GotFocus

        Try
            ' A "/" path returns before click_out is set.
            If ruta_grid2 = "/" Then Exit Sub
            click_out = True
            Dim codigo, textolargo As String
            ' The last node of ruta_grid2 is read as the concept id; a non-numeric node throws,
            ' and the catch closes the form.
            Dim id_concepto As Long = CLng(GetLastNode(ruta_grid2))
            With pmt.Concepto(id_concepto)
                codigo = .GetDataCodigo
                textolargo = .GetDataTextoLargo
                id_textolargo = id_concepto
            End With
            frmMain.ActualizarBarraEstado(codigo, textolargo)
            FlexGrid.Refresh()
        Catch ex As Exception
            AddLog("frmGrid2.FlexGrid_GotFocus: " & ex.Message)
            Me.Close()
        End Try

    End Sub

#Region " Código generado por el Diseñador de Windows Forms "

    Friend WithEvents tmrEditOpen As System.Windows.Forms.Timer
    Friend WithEvents tmrDoubleClick As System.Windows.Forms.Timer
    Friend WithEvents tmrPredict As System.Windows.Forms.Timer

#End Region

End Class
