' Switches the grid into chapter view and fills it with the child entries of the current route
' node, one grid row per position number. Column visibility and colours are set first from the
' mode flags and a stored column preference. The node's breakdown rows are then written in order,
' with empty placeholder rows for skipped positions. Cell styles are layered per row to mark
' notes, attachments, subchapters, importance and codes with "@". The method ends by dimming rows
' against the final position, refreshing, and resizing columns.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Partial Public Class frmGrid1
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows 0 and 1 are header rows, so position p lands in grid row p + 1. fila_final is the last
    ''' position that must appear even with no child there. The incoming id_padre is replaced in
    ''' both branches of the route check below.
    ''' </summary>
    Public Sub VistaCapitulos(ByVal id_padre As Long, ByVal fila_final As Integer)
        Dim row, col As Integer
        Dim col_audi, col_resumen, col_info, col_codigo, col_txt As Integer
        Dim bdp, conc, imp_t, imp_r, imp_c, porc As String
        Dim con As clsConcepto
        Dim hijo As Long
        Dim idx As Long
        Dim fila As DataRowView
        Dim desc As clsDescomposicion
        Dim num_hijos As Integer
        Dim posiciones_fijas As Integer
        Dim importancia_partida As String
        Dim haycaminos As Boolean
        Dim posicion_final As Integer
        vista_capitulos = True
        vista_partidas = False
        FlexGrid.Styles.Focus.ForeColor = Color.Black
        FlexGrid.Cols("posicion").Style.BackColor = Color.FromArgb(175, Color.SteelBlue)
        col_codigo = FlexGrid.Cols("codigo").Index
        FlexGrid.Cols("codigo").Style.ForeColor = Color.White
        FlexGrid.Cols("codigo").Style.BackColor = Color.SteelBlue

        ' The range covers both header rows, so the caption fills the merged two-row header cell.
        With FlexGrid.GetCellRange(0, col_codigo, 1, col_codigo)
            .Data = "Código"
        End With
        FlexGrid.Cols("ud").Visible = False
        FlexGrid.Cols("cc1").Visible = False
        FlexGrid.Cols("cc2").Visible = False
        FlexGrid.Cols("cc3").Visible = False
        FlexGrid.Cols("cc4").Visible = False
        If pmt.esBasePrecios Then
            FlexGrid.Cols("uso").Visible = False
        End If

        FlexGrid.Cols("textocorto").Style.ForeColor = Color.White
        FlexGrid.Cols("textocorto").Style.BackColor = Color.SteelBlue
        col_txt = FlexGrid.Cols("textocorto").Index
        ' At the root route the parent is node 0 and the stored "Resumen" preference applies;
        ' otherwise the last node of the route is the parent and the "Partidas" preference is read
        ' instead. Each read falls back to its default when nothing is stored.
        With FlexGrid.GetCellRange(0, col_txt, 1, col_txt)
            If ruta_grid1 = "/" Then
                id_padre = 0
                Me.Text = " Resumen por capítulos"
                .Data = "Capítulo"
                conc = GetSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Presupuesto")
            Else
                id_padre = GetLastNode(ruta_grid1)
                AñadirNodoGoto(id_padre)
                Me.Text = " Subcapítulos del capítulo " & pmt.CodesRoute(ruta_grid1)
                ' The subtraction binds before the concatenation, so the label shows the route
                ' depth minus one.
                .Data = "Subcapítulo Nivel " & GetProfRoute(ruta_grid1) - 1
                conc = GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado")
            End If
        End With
        col_audi = FlexGrid.Cols("posicion").Index

        FlexGrid.Cols("resumen").Style.ForeColor = Color.White
        FlexGrid.Cols("resumen").Style.BackColor = Color.SteelBlue
        FlexGrid.Cols("info").Style.ForeColor = Color.White
        FlexGrid.Cols("info").Style.BackColor = Color.SteelBlue

        FlexGrid.Cols("precio").Visible = False
        FlexGrid.Cols("factor").Visible = False
        FlexGrid.Cols("info").Visible = False
        FlexGrid.Cols("cant_tipo").Visible = False
        FlexGrid.Cols("cant_real").Visible = False
        FlexGrid.Cols("cant_cert").Visible = False
        FlexGrid.Cols("imp_tipo").Visible = con_columnas_tipo
        FlexGrid.Cols("imp_real").Visible = con_columnas_real
        FlexGrid.Cols("imp_cert").Visible = con_columnas_cert
        If pmt.esBasePrecios Then
            FlexGrid.Cols("imp_tipo").Visible = False
            FlexGrid.Cols("imp_real").Visible = False
            FlexGrid.Cols("imp_cert").Visible = False
            If version_super_usuario Then
                FlexGrid.Cols("resumen").Visible = con_columnas_ta
                FlexGrid.Cols("info").Visible = con_columnas_ta
            End If
        End If
        If version_desarrolladores Then
            FlexGrid.Cols("posicion").Style.BackColor = Color.FromArgb(125, Color.DarkRed)
            FlexGrid.Cols("codigo").Style.BackColor = Color.FromArgb(75, Color.DarkRed)
            FlexGrid.Cols("codigo").Style.ForeColor = Color.Black
            FlexGrid.Cols("textocorto").Style.BackColor = Color.FromArgb(75, Color.DarkRed)
            FlexGrid.Cols("textocorto").Style.ForeColor = Color.Black

            FlexGrid.Cols("imp_real").Visible = False
            FlexGrid.Cols("imp_cert").Visible = False
            FlexGrid.Cols("condiciones").Width = 200
            FlexGrid.Cols("formula").Visible = False
        End If
        ' Developer mode and price-base mode both hide the two deviation columns. Otherwise the
        ' stored preference picks one: "Tipo" and "Presupuesto" show desv_tipo, and any other
        ' value shows porcentaje.
        If version_desarrolladores = True Or pmt.esBasePrecios = True Then
            FlexGrid.Cols("porcentaje").Visible = False
            FlexGrid.Cols("desv_tipo").Visible = False
        Else
            FlexGrid.Cols("porcentaje").AllowMerging = True
            FlexGrid.Cols("porcentaje").Style.BackColor = Color.DarkSlateGray
            FlexGrid.Cols("porcentaje").Style.ForeColor = Color.White
            FlexGrid.Cols("porcentaje").Style.Border.Color = Color.DimGray
            FlexGrid.Cols("desv_tipo").AllowMerging = True
            FlexGrid.Cols("desv_tipo").Style.BackColor = Color.DarkSlateGray
            FlexGrid.Cols("desv_tipo").Style.ForeColor = Color.White
            FlexGrid.Cols("desv_tipo").Style.Border.Color = Color.DimGray
            If conc = "Tipo" Then
                FlexGrid.Cols("porcentaje").Visible = False
                FlexGrid.Cols("desv_tipo").Visible = True
            ElseIf conc = "Presupuesto" Then
                FlexGrid.Cols("porcentaje").Visible = False
                FlexGrid.Cols("desv_tipo").Visible = True
            Else
                FlexGrid.Cols("porcentaje").Visible = True
                FlexGrid.Cols("desv_tipo").Visible = False
            End If
        End If
        ' The flag stays True while rows are written and is cleared only after the refresh below.
        cargando_datos = True
        desc = pmt.Concepto(id_padre).Descomposicion
        ' Truncating to the two header rows discards every data row from any earlier view before
        ' the new ones are built.
        FlexGrid.Rows.Count = 2
        num_hijos = desc.numeroHijos()
        ' With no children, a single placeholder for position 1 goes in row 2, and writing resumes
        ' at row 3.
        If num_hijos = 0 Then
            If rellenar_vacios = True Then
                FlexGrid.Rows.Count = 3
                ' Rows are added until the last one reaches within 5 pixels of the grid's bottom
                ' edge; two are then removed. For example, if the loop stops at 20 rows, 18 remain
                ' and posiciones_fijas becomes 15.
                Do While FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom < Me.FlexGrid.Height - 5
                    FlexGrid.Rows.Count = FlexGrid.Rows.Count + 1
                Loop
                FlexGrid.Rows.Count = FlexGrid.Rows.Count - 2
                posiciones_fijas = FlexGrid.Rows.Count - 3
            Else
                FlexGrid.Rows.Count = 4 ''2+3-1
            End If
            FlexGrid.SetData(2, "idx", 0)
            FlexGrid.SetData(2, "posicion", 1)
            row = 3
        Else
            ' The last breakdown row is taken as the highest position, so the children must come
            ' sorted by ascending position. Otherwise the row count and the gap filling below go
            ' wrong.
            posicion_final = desc.data_view(num_hijos - 1)("posicion")
            If rellenar_vacios = True Then
                FlexGrid.Rows.Count = 3
                Do While FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom < Me.FlexGrid.Height - 5
                    FlexGrid.Rows.Count = FlexGrid.Rows.Count + 1
                Loop
                FlexGrid.Rows.Count = FlexGrid.Rows.Count - 2
                posiciones_fijas = FlexGrid.Rows.Count - 3
                ' The grid gets enough rows for the largest of the screen-filling count, the last
                ' child's position and fila_final - 1. For example, posicion_final 5, fila_final 8
                ' and no fill gives Max(5, 7) + 3 = 10 rows.
                FlexGrid.Rows.Count = Math.Max(posiciones_fijas, Math.Max(posicion_final, fila_final - 1)) + 3
            Else
                FlexGrid.Rows.Count = Math.Max(posicion_final, fila_final - 1) + 3
            End If
            row = 2
            ' The grid is widened to its last column's right edge plus 21 pixels.
            FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
            For i = 0 To num_hijos - 1
                fila = desc.data_view(i)
                ' Fills the gap before this child with empty rows. With row = 2 and a child at
                ' position 3, rows 2 and 3 get positions 1 and 2, and the child goes in row 4. A
                ' child directly after the previous one makes the range empty.
                For p = row - 1 To CInt(fila("posicion")) - 1
                    FlexGrid.SetData(row, "idx", 0)
                    FlexGrid.SetData(row, "posicion", p)
                    row = row + 1
                Next
                idx = fila("idx")
                FlexGrid.SetData(row, "idx", idx)
                FlexGrid.SetData(row, "posicion", fila("posicion"))
                hijo = fila("hijo")
                ' When the child concept is missing, the row keeps its position but its idx is
                ' reset to 0, so it looks like an empty slot.
                If pmt.ExisteConcepto(hijo) Then
                    con = pmt.Concepto(hijo)
                    bdp = con.GetDataCodigo
                    FlexGrid.SetData(row, "hijo", hijo)
                    FlexGrid.SetData(row, "codigo", con.GetDataCodigo)
                    FlexGrid.SetData(row, "textocorto", con.GetDataTextoCorto)
                    If version_super_usuario Then
                        FlexGrid.SetData(row, "resumen", con.GetDataString("resumen"))
                        FlexGrid.SetData(row, "info", con.GetDataString("info"))
                        FlexGrid.Styles.Normal.WordWrap = True
                    End If
                    ' Each amount is written only when it converts to a nonzero value, so zero
                    ' amounts leave the cell blank.
                    imp_t = fila("imp_tipo").ToString
                    If TDec(imp_t) <> 0 Then FlexGrid.SetData(row, "imp_tipo", imp_t)
                    imp_r = fila("imp_real").ToString
                    If TDec(imp_r) <> 0 Then FlexGrid.SetData(row, "imp_real", imp_r)
                    imp_c = fila("imp_cert").ToString
                    If TDec(imp_c) <> 0 Then FlexGrid.SetData(row, "imp_cert", imp_c)
                    ' Only one extra column is filled per row, chosen in the same order as the
                    ' column visibility rules above.
                    If version_desarrolladores Then
                        FlexGrid.SetData(row, "condiciones", fila("condiciones"))
                    ElseIf pmt.esBasePrecios Then
                        FlexGrid.SetData(row, "uso", "-")
                    ElseIf conc = "Tipo" Then
                        FlexGrid.SetData(row, "desv_tipo", fila("desv_tipo"))
                    ElseIf conc = "Presupuesto" Then
                        imp_r = fila("imp_real").ToString
                        If TDec(imp_r) <> 0 Then
                            ' Shows the child's real amount as a whole-number share of the total
                            ' real amount. For example, 2500 of 10000 gives "25 %".
                            FlexGrid.SetData(row, "desv_tipo", Format((((100 * TDec(CStr(fila("imp_real")))) / pmt.totalReal)), "0") & " %")
                        End If
                    Else
                        imp_r = fila("imp_real").ToString
                        If TDec(imp_r) <> 0 Then
                            porc = fila("porcentaje").ToString
                            FlexGrid.SetData(row, "porcentaje", porc)
                        End If
                    End If

                    ' Styles are applied in sequence, so a later SetCellStyle on the same cell
                    ' replaces an earlier one. Importance overrides the subchapter style, and the
                    ' notes and "@" styles can override both.
                    If con.contieneSubcapitulos() Then
                        col_codigo = FlexGrid.Cols("codigo").Index
                        FlexGrid.SetCellStyle(row, col_codigo, "CustomStyle5")
                        col_codigo = FlexGrid.Cols("textocorto").Index
                        FlexGrid.SetCellStyle(row, col_codigo, "CustomStyle5")
                        col_codigo = FlexGrid.Cols("resumen").Index
                        FlexGrid.SetCellStyle(row, col_codigo, "CustomStyle5")
                        col_codigo = FlexGrid.Cols("info").Index
                        FlexGrid.SetCellStyle(row, col_codigo, "CustomStyle5")
                    End If
                    If version_super_usuario And pmt.esBasePrecios Then
                        col_codigo = FlexGrid.Cols("codigo").Index
                        col_txt = FlexGrid.Cols("textocorto").Index
                        col_resumen = FlexGrid.Cols("resumen").Index
                        col_info = FlexGrid.Cols("info").Index
                        importancia_partida = con.GetDataImportancia
                        If importancia_partida = "Alta" Then
                            FlexGrid.SetCellStyle(row, col_codigo, "CustomStyle2")
                            FlexGrid.SetCellStyle(row, col_txt, "CustomStyle2")
                            FlexGrid.SetCellStyle(row, col_resumen, "CustomStyle2")
                            FlexGrid.SetCellStyle(row, col_info, "CustomStyle2")
                        ElseIf importancia_partida = "Media" Then
                            FlexGrid.SetCellStyle(row, col_codigo, "CustomStyle11")
                            FlexGrid.SetCellStyle(row, col_txt, "CustomStyle11")
                            FlexGrid.SetCellStyle(row, col_resumen, "CustomStyle11")
                            FlexGrid.SetCellStyle(row, col_info, "CustomStyle11")
                        End If
                    End If
                    col_codigo = FlexGrid.Cols("codigo").Index
                    col_txt = FlexGrid.Cols("textocorto").Index
                    haycaminos = False
                    ' A non-empty notes field on the breakdown entry (looked up by idx) marks the
                    ' row. That choice picks the notes variants of the code, text and
                    ' position-column styles.
                    If pmt.Partida(idx).GetDataString("notas") <> "" Then
                        haycaminos = True
                    End If
                    If haycaminos Then
                        If con.contieneSubcapitulos() Then
                            FlexGrid.SetCellStyle(row, col_codigo, "CustomStyle10")
                            FlexGrid.SetCellStyle(row, col_txt, "CustomStyle10")
                        Else
                            FlexGrid.SetCellStyle(row, col_codigo, "CustomStyle9")
                            FlexGrid.SetCellStyle(row, col_txt, "CustomStyle9")
                        End If
                    End If
                    ' A code containing "@" gets CustomStyle4 in every visible column except
                    ' column 0. This runs after the earlier styles, so it overrides them in those
                    ' columns, but the position-column styles below are applied later still.
                    If bdp.Contains("@") Then
                        For col = 1 To FlexGrid.Cols.Count - 1
                            If FlexGrid.Cols(col).Visible Then
                                FlexGrid.SetCellStyle(row, col, "CustomStyle4")
                            End If
                        Next
                    End If

                    ' The position column shows one of three styles: attachments with notes,
                    ' attachments only, or notes only. A row with neither keeps its default style.
                    If con.tieneAdjuntos Then
                        If haycaminos Then
                            FlexGrid.SetCellStyle(row, col_audi, "CustomStyle8")
                        Else
                            FlexGrid.SetCellStyle(row, col_audi, "CustomStyle6")
                        End If
                    Else
                        If haycaminos Then
                            FlexGrid.SetCellStyle(row, col_audi, "CustomStyle7")
                        End If
                    End If
                Else
                    FlexGrid.SetData(row, "idx", 0)
                End If
                row = row + 1
            Next

            With FlexGrid
                ' Pads with empty rows up to position fila_final - 1. For example, after a last
                ' child at position 5 (row 6), row is 7 and rows 7 and 8 get positions 6 and 7.
                ' When the children already reach past that point, the range is empty.
                For i = row - 1 To fila_final - 1
                    .SetData(row, "idx", 0)
                    .SetData(row, "posicion", i)
                    row = row + 1
                Next
            End With
        End If

        ' In fill mode, placeholders continue up to position posiciones_fijas so the visible area
        ' has no blank rows. In the no-children case this starts from row 3, after the single
        ' placeholder.
        If rellenar_vacios Then
            With FlexGrid
                For i = row - 1 To posiciones_fijas
                    .SetData(row, "idx", 0)
                    .SetData(row, "posicion", i)
                    row = row + 1
                Next
            End With
        End If
        ' Dimming runs only after all rows and styles exist, and the column widths are set last,
        ' once loading is done.
        AtenuarEstilo(fila_final)
        FlexGrid.Refresh()
        cargando_datos = False
        ConfigurarAnchoColumnas()
    End Sub
End Class
