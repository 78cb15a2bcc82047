' Gives one grid row its dimmed look by layering cell styles: each visible column first gets a
' per-column "Atenuado_" style, then later steps overwrite chosen cells according to the view
' flags and to the data of the partida and concept the row points at. Because SetCellStyle
' replaces whatever style a cell had, the order of the blocks sets precedence: view defaults, then
' code-mark and chapter styles, certification marks, the cc group colours, importance, and finally
' the posicion marker. Rows whose idx is not positive only get the first two layers. Form state
' such as vista_capitulos, vista_partidas, num_cert and pmt is only read; only cell styles change.
Imports C1.Win.C1FlexGrid
Imports BrateTo.modVarTypes
Imports BrateTo.modTools

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Restyles the cells of row fila and returns nothing; calling it again on the same row
    ''' rewrites the visible cells from the base layer up, so repeated calls give the same result
    ''' for the same data.
    ''' </summary>
    Private Sub AtenuarEstilo(ByVal fila As Integer)
        ' alc stays 0, so the column loop starts at the first column, fixed columns included, and
        ' the cc group cases further down match the values 0 to 10.
        Dim alc As Integer = 0
        Dim codigo As String

        Dim col As Integer
        Dim valor As Integer
        Dim hijo As Long
        Dim concepto As clsConcepto
        Dim padre As Long
        Dim importancia As String
        Dim i As Integer
        Dim columna As String
        Dim estilo_padre As String
        Dim partida As clsPartida
        Dim notas As String
        Dim tiene_notas As Boolean

        ' Base layer: a column named precio, for example, gets Atenuado_precio when that style
        ' exists in the grid's style collection and falls back to Atenuado_extra otherwise; hidden
        ' columns keep whatever style they already had.
        For i = alc To FlexGrid.Cols.Count - 1
            columna = FlexGrid.Cols(i).Name
            If FlexGrid.Cols(i).Visible Then
                If IsNothing(FlexGrid.Styles("Atenuado_" & columna)) Then
                    FlexGrid.SetCellStyle(fila, i, "Atenuado_extra")
                Else
                    FlexGrid.SetCellStyle(fila, i, "Atenuado_" & columna)
                End If
            End If
        Next

        ' Chapter view replaces the base style of five fixed columns with their _c variants on
        ' every row, whether or not the row is bound to a partida.
        If vista_capitulos Then
            col = FlexGrid.Cols("codigo").Index
            FlexGrid.SetCellStyle(fila, col, "Atenuado_codigo_c")

            col = FlexGrid.Cols("ud").Index
            FlexGrid.SetCellStyle(fila, col, "Atenuado_ud_c")

            col = FlexGrid.Cols("textocorto").Index
            FlexGrid.SetCellStyle(fila, col, "Atenuado_textocorto_c")

            col = FlexGrid.Cols("resumen").Index
            FlexGrid.SetCellStyle(fila, col, "Atenuado_extra_c")

            col = FlexGrid.Cols("info").Index
            FlexGrid.SetCellStyle(fila, col, "Atenuado_info_c")
        End If

        ' idx holds the row's partida key; only a positive key leads on to the data-driven layers,
        ' so rows without one stop here with the view styles alone.
        padre = FlexGrid.GetData(fila, "idx")
        If padre > 0 Then
            estilo_padre = "Atenuado_extra"
            partida = pmt.Partida(padre)
            ' The concept is reached through the hijo column rather than through the partida, and
            ' its code drives all the @ checks below.
            hijo = FlexGrid.GetData(fila, "hijo")
            concepto = pmt.Concepto(hijo)
            codigo = concepto.GetDataCodigo

            If vista_capitulos Then
                ' A concept with subchapters and a code containing @ both lead to the same _cn
                ' styling, so a row meeting both conditions looks the same as one meeting either.
                If concepto.contieneSubcapitulos Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_codigo_cn")

                    col = FlexGrid.Cols("ud").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_ud_cn")

                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_textocorto_cn")

                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_extra_cn")

                    col = FlexGrid.Cols("info").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_info_cn")
                End If

                If codigo.Contains("@") Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_codigo_cn")

                    col = FlexGrid.Cols("ud").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_ud_cn")

                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_textocorto_cn")

                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_extra_cn")

                    col = FlexGrid.Cols("info").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_info_cn")
                End If
            End If

            If vista_partidas Then
                ' Chapters shown in line view while mixing is allowed get _pn on four columns,
                ' leaving info with its earlier style; VB And evaluates both sides, so esCapitulo
                ' is read even when mixing is off.
                If permitir_mezclar And concepto.esCapitulo Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_codigo_pn")

                    col = FlexGrid.Cols("ud").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_ud_pn")

                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_textocorto_pn")

                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_extra_pn")
                End If

                ' @@ is tested before the single @ because a code like A@@ also contains @; in
                ' this order double-marked codes get the five-column _cn styling and single-marked
                ' ones such as A@ get the wider _scn styling across the price, quantity and
                ' certification columns. Either branch overwrites any _pn styles set just above.
                If codigo.Contains("@@") Then
                    col = FlexGrid.Cols("codigo").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_codigo_cn")

                    col = FlexGrid.Cols("ud").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_ud_cn")

                    col = FlexGrid.Cols("textocorto").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_textocorto_cn")

                    col = FlexGrid.Cols("resumen").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_extra_cn")

                    col = FlexGrid.Cols("info").Index
                    FlexGrid.SetCellStyle(fila, col, "Atenuado_info_cn")
                Else

                    If codigo.Contains("@") Then
                        col = FlexGrid.Cols("codigo").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_codigo_scn")

                        col = FlexGrid.Cols("ud").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_ud_scn")

                        col = FlexGrid.Cols("textocorto").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_textocorto_scn")

                        col = FlexGrid.Cols("resumen").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_extra_scn")

                        col = FlexGrid.Cols("precio").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_precio_scn")

                        col = FlexGrid.Cols("cant_tipo").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_cant_tipo_scn")

                        col = FlexGrid.Cols("imp_tipo").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_imp_tipo_scn")

                        col = FlexGrid.Cols("cant_real").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_cant_real_scn")

                        col = FlexGrid.Cols("imp_real").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_imp_real_scn")

                        col = FlexGrid.Cols("cant_cert").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_cant_cert_scn")

                        col = FlexGrid.Cols("imp_cert").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_imp_cert_scn")

                        col = FlexGrid.Cols("porcentaje").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_porcentaje_scn")

                        col = FlexGrid.Cols("desv_tipo").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_desv_tipo_scn")

                        col = FlexGrid.Cols("uso").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_uso_scn")

                        col = FlexGrid.Cols("info").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_info_scn")
                    End If
                End If

                ' With certifications present, a line whose modificado number is at least num_cert
                ' gets _n on its two certified columns; with num_cert 3, modificado 3 or 4 is
                ' marked while modificado 2 keeps the earlier style.
                If num_cert > 0 Then
                    valor = partida.GetDataInteger("modificado")
                    If valor >= num_cert Then
                        col = FlexGrid.Cols("cant_cert").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_cant_cert_n")

                        col = FlexGrid.Cols("imp_cert").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_imp_cert_n")
                    End If
                End If

                ' Codes containing any @ skip the group colouring. For each visible column cc1 to
                ' cc4 the matching cg value picks one of eleven styles: 0 gives CustomStyle13 and
                ' each step adds one, so cg2 = 3 styles cc2 with CustomStyle16; values outside 0
                ' to 10 leave the cell as it was.
                If Not codigo.Contains("@") Then
                    For j As Integer = 1 To 4
                        col = FlexGrid.Cols("cc" & j.ToString).Index
                        If FlexGrid.Cols(col).Visible Then
                            valor = partida.GetDataInteger("cg" & j.ToString)
                            ' i, the counter of the first column loop, is reused here to hold the
                            ' group number chosen by the Select Case.
                            i = TInt(valor.ToString)
                            Select Case i
                                Case alc + 0
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle13")
                                Case alc + 1
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle14")
                                Case alc + 2
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle15")
                                Case alc + 3
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle16")
                                Case alc + 4
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle17")
                                Case alc + 5
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle18")
                                Case alc + 6
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle19")
                                Case alc + 7
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle20")
                                Case alc + 8
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle21")
                                Case alc + 9
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle22")
                                Case alc + 10
                                    FlexGrid.SetCellStyle(fila, col, "CustomStyle23")
                            End Select
                        End If
                    Next
                End If

                ' Importance styling applies only when version_super_usuario is set and the open
                ' project is a price base; Alta gives _ia, Media gives _im, and any other text
                ' leaves the five columns with their earlier styles.
                If version_super_usuario And pmt.esBasePrecios Then
                    importancia = concepto.GetDataImportancia

                    If importancia = "Alta" Then
                        col = FlexGrid.Cols("codigo").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_codigo_ia")

                        col = FlexGrid.Cols("ud").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_ud_ia")

                        col = FlexGrid.Cols("textocorto").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_textocorto_ia")

                        col = FlexGrid.Cols("resumen").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_extra_ia")

                        col = FlexGrid.Cols("info").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_info_ia")

                    ElseIf importancia = "Media" Then
                        col = FlexGrid.Cols("codigo").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_codigo_im")

                        col = FlexGrid.Cols("ud").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_ud_im")

                        col = FlexGrid.Cols("textocorto").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_textocorto_im")

                        col = FlexGrid.Cols("resumen").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_extra_im")

                        col = FlexGrid.Cols("info").Index
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_info_im")
                    End If
                End If

                ' The posicion cell combines two flags: attachments with notes give _oa,
                ' attachments alone _o, notes alone _a, and neither leaves the earlier style in
                ' place; a note counts as present when its text differs from the empty string.
                col = FlexGrid.Cols("posicion").Index
                notas = partida.GetDataString("notas")
                tiene_notas = (notas <> "")

                If concepto.tieneAdjuntos Then
                    If tiene_notas Then
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_posicion_oa")
                    Else
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_posicion_o")
                    End If
                Else
                    If tiene_notas Then
                        FlexGrid.SetCellStyle(fila, col, "Atenuado_posicion_a")
                    End If
                End If
            End If
        End If
    End Sub

End Class
