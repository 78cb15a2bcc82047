' Restores the display styles of one data row of FlexGrid. It first copies the styles the last
' grid row shows onto the row's visible columns. It then layers named custom styles on top, chosen
' from the item and concept that the row's "idx" and "hijo" columns point to in pmt. The
' chapter-view block and the item-view block are separate If statements, so both run when both
' flags are set. Within each block, later SetCellStyle calls overwrite earlier ones on the same
' cell, so the order of the steps decides which style wins.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports System.drawing.printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' fila must be a data row above the last row. The last row is only read, as the source of the
    ''' base styles.
    ''' </summary>
    Private Sub RestaurarEstilo(ByVal fila As Integer)
        Dim importancia As String
        Dim row As Integer
        Dim col As Integer
        Dim idx As Integer
        Dim c As clsConcepto
        Dim style As CellStyle
        Dim hijo As Long
        Dim id_partida As Long
        Dim notas As String
        Dim certificados As Integer
        Dim codigo As String
        Dim p As clsPartida
        Dim tengoNotas As Boolean
        row = FlexGrid.Rows.Count - 1
        ' With 10 rows, row is 9, so calls with fila 9 or more return without touching anything.
        ' Smaller values of fila are not checked here.
        If fila >= row Then Exit Sub
        'estilos de totales
        For col = 0 To FlexGrid.Cols.Count - 1
            If FlexGrid.Cols(col).Visible Then
                ' Copying the style the last row displays resets the target row to a base look
                ' before any custom style is applied. Hidden columns are skipped and keep whatever
                ' style they already had.
                style = FlexGrid.GetCellStyleDisplay(row, col)
                FlexGrid.SetCellStyle(fila, col, style)
            End If
        Next col
        id_partida = FlexGrid.GetData(fila, "idx")
        ' Rows whose idx is zero or negative keep only the copied base style. No item or concept
        ' is looked up for them.
        If id_partida <= 0 Then Exit Sub
        p = pmt.Partida(id_partida)
        hijo = FlexGrid.GetData(fila, "hijo")
        ' The concept comes from the row's "hijo" column, while the item p came from "idx". Both
        ' lookups feed the checks below.
        c = pmt.Concepto(hijo)
        codigo = c.GetDataCodigo
        ' In chapter view, chapters that contain subchapters are highlighted on codigo, ud,
        ' textocorto and resumen. The developer version uses CustomStyle4 for this and the other
        ' version uses CustomStyle5.
        If vista_capitulos Then
            If version_desarrolladores Then
                If c.contieneSubcapitulos Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
                    col = FlexGrid.Cols("ud").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
                End If
            Else
                If c.contieneSubcapitulos Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle5")
                    col = FlexGrid.Cols("ud").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle5")
                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle5")
                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle5")
                End If
            End If

            ' This runs after the subchapter step, so an "Alta" or "Media" importance replaces
            ' that style on codigo, textocorto and resumen, but ud keeps it. Any other importance
            ' value leaves the cells as they are.
            If version_super_usuario And pmt.esBasePrecios Then
                importancia = c.GetDataImportancia
                If importancia = "Alta" Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle2")
                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle2")
                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle2")
                ElseIf importancia = "Media" Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle11")
                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle11")
                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle11")
                End If
            End If
            ' The posicion cell encodes attachments and notes. Both give CustomStyle8, attachments
            ' only give CustomStyle6, notes only give CustomStyle7, and with neither the cell
            ' keeps its earlier style.
            col = FlexGrid.Cols("posicion").Index
            notas = p.GetDataString("notas")
            ' A note counts as present only when it is a non-empty string.
            tengoNotas = notas <> ""
            If c.tieneAdjuntos Then
                If tengoNotas Then
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle8")
                Else
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle6")
                End If
            ElseIf tengoNotas Then
                FlexGrid.SetCellStyle(fila, col, "CustomStyle7")
            End If
            ' A code containing "@" restyles every visible column from index 1 onward with
            ' CustomStyle4. This overwrites the importance and posicion styles set just above.
            ' Column 0 is never touched by this loop.
            If codigo.Contains("@") Then
                For col = 1 To FlexGrid.Cols.Count - 1
                    If FlexGrid.Cols(col).Visible Then
                        FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
                    End If
                Next col
            End If

        End If
        ' Item view is checked on its own rather than as an Else, so it can stack on top of the
        ' chapter-view styles.
        If vista_partidas Then
            'estilos de certificaciones
            If num_cert > 0 Then
                ' The "modificado" value is compared with num_cert. With num_cert 3, a value of 3
                ' or more puts CustomStyle1 on cant_cert and imp_cert, and a value of 2 changes
                ' nothing. When num_cert is 0 this whole step is skipped.
                certificados = p.GetDataInteger("modificado")
                If certificados >= num_cert Then
                    col = FlexGrid.Cols("cant_cert").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle1")
                    col = FlexGrid.Cols("imp_cert").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle1")

                End If
            End If
            col = FlexGrid.Cols("codigo").Index
            ' In this view, importance also colours ud and info, and "Media" uses CustomStyle3
            ' instead of the CustomStyle11 used in chapter view.
            If version_super_usuario And pmt.esBasePrecios Then
                importancia = c.GetDataImportancia
                If importancia = "Alta" Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle2")
                    col = FlexGrid.Cols("ud").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle2")
                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle2")
                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle2")
                    col = FlexGrid.Cols("info").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle2")

                ElseIf importancia = "Media" Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle3")
                    col = FlexGrid.Cols("ud").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle3")
                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle3")
                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle3")
                    col = FlexGrid.Cols("info").Index
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle3")
                End If
            End If

            col = FlexGrid.Cols("posicion").Index
            notas = p.GetDataString("notas")
            tengoNotas = notas <> ""
            If c.tieneAdjuntos Then
                If tengoNotas Then
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle8")
                Else
                    FlexGrid.SetCellStyle(fila, col, "CustomStyle6")
                End If
            ElseIf tengoNotas Then
                FlexGrid.SetCellStyle(fila, col, "CustomStyle7")
            End If
            ' This comes after the importance step, so when mixing is allowed, chapter rows lose
            ' their importance colours on the four columns in favour of CustomStyle4.
            If permitir_mezclar And c.esCapitulo Then
                col = FlexGrid.Cols("codigo").Index
                FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
                col = FlexGrid.Cols("ud").Index
                FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
                col = FlexGrid.Cols("textocorto").Index
                FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
                col = FlexGrid.Cols("resumen").Index
                FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
            End If
            ' "@@" is tested before "@" because any code containing "@@" also contains "@".
            ' Swapping the two tests would give "@@" rows CustomStyle12.
            If codigo.Contains("@@") Then
                For col = 1 To FlexGrid.Cols.Count - 1
                    If FlexGrid.Cols(col).Visible Then
                        FlexGrid.SetCellStyle(fila, col, "CustomStyle4")
                    End If
                Next col
            ElseIf codigo.Contains("@") Then
                For col = 1 To FlexGrid.Cols.Count - 1
                    If FlexGrid.Cols(col).Visible Then
                        FlexGrid.SetCellStyle(fila, col, "CustomStyle12")
                    End If
                Next col
            Else
                ' Only ordinary codes reach this loop. Each visible column cc1 to cc4 is coloured
                ' by the integer in the matching cg1 to cg4 field of the item.
                For idx = 1 To 4
                    col = FlexGrid.Cols("cc" & idx).Index
                    If FlexGrid.Cols(col).Visible Then
                        certificados = p.GetDataInteger("cg" & idx)

                        ' A value n from 0 to 10 maps to CustomStyle(13+n). For example, cg2 = 4
                        ' gives CustomStyle17 on cc2. Values outside 0 to 10 leave the cell with
                        ' its earlier style.
                        Select Case certificados
                            Case 0
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle13")
                            Case 1
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle14")
                            Case 2
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle15")
                            Case 3
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle16")
                            Case 4
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle17")
                            Case 5
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle18")
                            Case 6
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle19")
                            Case 7
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle20")
                            Case 8
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle21")
                            Case 9
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle22")
                            Case 10
                                FlexGrid.SetCellStyle(fila, col, "CustomStyle23")
                        End Select
                    End If
                Next
            End If
        End If
    End Sub
End Class
