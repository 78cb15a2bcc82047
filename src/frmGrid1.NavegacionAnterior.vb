' Moves the first grid backward. At the root route it selects the previous row with a non-zero
' idx. Otherwise it replaces the open chapter with the preceding sibling chapter, wrapping from
' the first to the last. Chapter moves rewrite the shared strings ruta_grid1 and ruta_pos1
' together and then refresh this grid and any open frmGrid2, frmGridM or frmGridC windows.
' Failures are logged, and the form then tries GoTo_Inicio.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

#Region " Código generado por el Diseñador de Windows Forms "

#End Region

    Public Sub VerAnteriorCapitulo()
        Try

            FlexGrid.FinishEditing()

            ' At the root there are no sibling chapters, so the call falls back to row navigation.
            If ruta_grid1 = "/" Then
                FlexGrid.Rows(FlexGrid.Row).Selected = True
                VerAnteriorPartida()
                Return
            End If

            ' Pending changes are saved before the dataset is cleared for the new chapter.
            UpdateDataSetPMT()
            ClearDataSetPMT()

            Dim pos As Integer = CInt(GetLastNode(ruta_pos1))
            Dim idx As Long

            ' A route of depth 2 has concept 0 as its parent. Deeper routes take the parent from
            ' the last node of the left route.
            If GetProfRoute(ruta_grid1) = 2 Then
                idx = 0
            Else
                idx = CLng(GetLastNode(GetLeftRoute(ruta_grid1)))
            End If

            Dim parent As clsDescomposicion = pmt.Concepto(idx).Descomposicion
            If parent.numeroHijos = 1 Then Exit Sub

            Dim childIdx As Long
            ' Siblings are matched by posicion. If the open chapter is the first one in the view,
            ' the move wraps to the last.
            If pos = CInt(parent.data_view.Item(0)("posicion")) Then
                childIdx = CLng(parent.data_view.Item(parent.data_view.Count - 1)("idx"))
            Else
                Dim i As Integer = 0
                Dim encontrado As Boolean = False
                Dim viewpos As Integer
                While encontrado = False And i < parent.numeroHijos - 1
                    viewpos = CInt(parent.data_view.Item(i)("posicion"))
                    If viewpos = pos Then
                        encontrado = True
                    Else : i += 1
                    End If
                End While
                ' The entry before the match is the previous sibling. For example, a match at i =
                ' 3 takes childIdx from view row 2.
                childIdx = CLng(parent.data_view.Item(i - 1)("idx"))
            End If

            Dim p As clsPartida = pmt.Partida(childIdx)
            Dim idx_hijo As Long = p.GetDataLong("hijo")
            Dim posicion As Integer = p.GetDataPosicion()

            If pmt.Concepto(idx_hijo).esCapitulo = False Then Exit Sub

            ' Both routes replace only their last node, so ids and positions stay aligned at each
            ' depth.
            ruta_grid1 = GetLeftRoute(ruta_grid1) & idx_hijo & "/"
            ruta_pos1 = GetLeftRoute(ruta_pos1) & posicion & "/"

            ' Codes containing "@" are passed over by recursing from the new route, which steps
            ' back once more.
            If pmt.Concepto(idx_hijo).GetDataCodigo.Contains("@") Then
                VerAnteriorCapitulo()
                Exit Sub
            End If

            Dim col As Integer = FlexGrid.Cols("codigo").Index

            ActualizarVista(2, col)
            If isOpen("frmGrid2") Then ActualizarDescomposicion()
            If isOpen("frmGridM") Then
                ActualizarLineasMedicion()
                ' cambio_capitulo is set together with enabling tmrChangeCap.
                cambio_capitulo = True
                tmrChangeCap.Enabled = True
            End If
            If isOpen("frmGridC") Then
                ActualizarLineasCertificacion()
                cambio_capitulo = True
                tmrChangeCap.Enabled = True
            End If

            ConfigurarAnchoColumnas()
            FlexGrid.Focus()
            frmMain.Cursor = Cursors.Default

        Catch ex As Exception

            frmMain.Cursor = Cursors.Default

            AddLog("frmGrid1.VerAnteriorCapitulo(" & ruta_grid1 & "): " & ex.Message)
            Try : GoTo_Inicio() : Catch : End Try
            MessageBox.Show("Error realizando la visualización. Consulte al servicio técnico.")

        End Try
    End Sub

    Public Sub VerAnteriorPartida()
        If FlexGrid.Rows.Count < 5 Then Exit Sub
        Dim selection As CellRange = FlexGrid.Selection
        Dim row As Integer = selection.TopRow
        Dim idx As Long
        DeseleccionarFilas()
        ' From row 2 the search wraps to Rows.Count - 2.
        If row = 2 Then
            row = FlexGrid.Rows.Count - 2
        Else : row -= 1
        End If
        idx = 0
        ' Rows with idx 0 are skipped. Because the loop decrements once past the hit, row += 1
        ' restores it. For example, starting from a selected row 8, row 7 (idx 0) and row 6 (idx
        ' 12) give row 6.
        While row > 2 And idx = 0
            idx = CLng(FlexGrid.GetData(row, "idx"))
            row -= 1
        End While
        If idx = 0 Then
            row = 2
        Else : row += 1
        End If
        FlexGrid.Row = row
        FlexGrid.Rows(row).Selected = True
        ' Only the first open window in this order receives focus.
        If isOpen("frmGridC") Then
            frmGridC.Focus()
            frmGridC.FlexGrid.Focus()
        ElseIf isOpen("frmGridM") Then
            frmGridM.Focus()
            frmGridM.FlexGrid.Focus()
        ElseIf isOpen("frmGrid2") Then
            frmGrid2.Focus()
            frmGrid2.FlexGrid.Focus()
        End If
    End Sub

End Class
