' Rebuilds the form's grid so it lists the child rows of one parent concept, each placed by its
' stored position, with gaps shown as blank numbered rows. VistaPartidas first decides column
' visibility and colours from project and user flags (catalog, price base, developer and
' super-user modes, a per-user setting). It then writes the two header rows, sizes the row count
' and walks the parent's decomposition view in order, filling codes, prices, quantities and
' styles. Finally it pads the numbering up to fila_final and, when rellenar_vacios is set, down to
' the grid's visible height. It sets vista_partidas and clears vista_capitulos, keeps
' cargando_datos True during the fill, and ends by calling AtenuarEstilo and
' ConfigurarAnchoColumnas.
Option Strict Off
Option Explicit On
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

#Region " Vistas "
    ''' <summary>
    ''' id_padre selects the concept whose decomposition is shown. fila_final is the lowest position
    ''' number the grid must reach even with fewer children. Rows 0 and 1 are headers, and a
    ''' position p always lands on grid row p + 1.
    ''' </summary>
    Public Sub VistaPartidas(ByVal id_padre As Long, ByVal fila_final As Integer)

        ' Only the vertical scrollbar is allowed while rows are rebuilt; both bars are restored as
        ' the last step of this method.
        FlexGrid.ScrollBars = ScrollBars.Vertical

        FlexGrid.BackColor = System.Drawing.Color.LightSteelBlue
        vista_capitulos = False
        vista_partidas = True

        Me.Text = " Partidas del capítulo " & pmt.ShowTextRoute(ruta_grid1)

        Dim cConcepto, descCodigo, descResumen, descInfo, dd1, dd2, stextoCorto As String
        Dim c_posicion, c_codigo, c_info, c_resumen, c_precio, c_precio2, c_textoCorto, c_uso, c_ud, c_factor, c_condiciones, c_formula, c_precio_cert As Integer
        Dim c_tipo, c_real, c_cert, c_cert_cert As Integer
        Dim c_cc1, c_cc2, c_cc3, c_cc4 As Integer
        Dim clConcepto, clNCantidades As clsConcepto
        Dim uso As Integer
        Dim clID_capitulo As clsConcepto = pmt.Concepto(id_padre)
        Dim clDescomposicion As clsDescomposicion
        Dim drwConcepto As DataRowView
        Dim dispValor As Decimal
        Dim dispTExt As String
        Dim g2 As CellRange
        Dim row_dd, fila, row_final As Integer
        Dim num_hijos As Integer
        Dim id_partidas, id_hijo As Long
        Dim importancia As String
        Dim idxCol As Integer
        Dim idx_replica As Integer

        AñadirNodoGoto(id_padre)

        FlexGrid.Cols("posicion").Style.BackColor = Color.FromArgb(75, Color.CadetBlue)
        FlexGrid.Cols("codigo").Style.BackColor = Color.LightSteelBlue
        FlexGrid.Cols("codigo").Style.ForeColor = Color.Black
        c_codigo = FlexGrid.Cols("codigo").Index

        ' The two-row header range of the code column receives "Código" with the parent's own code
        ' on a second line.
        g2 = FlexGrid.GetCellRange(0, c_codigo, 1, c_codigo)
        descCodigo = clID_capitulo.GetDataCodigo
        g2.Data = "Código" & vbCrLf & descCodigo

        ' In a catalog, unit and price columns are hidden; otherwise they are shown and the unit
        ' column gets the view's background colour.
        If pmt.esCatalogo Then
            FlexGrid.Cols("ud").Visible = False
            FlexGrid.Cols("precio").Visible = False
        Else
            FlexGrid.Cols("ud").Visible = True
            FlexGrid.Cols("precio").Visible = True
            FlexGrid.Cols("ud").Style.BackColor = System.Drawing.Color.LightSteelBlue
        End If

        ' The usage column is only touched for price bases; in other projects its visibility is
        ' left as it was.
        If pmt.esBasePrecios Then
            If pmt.esCatalogo Then
                FlexGrid.Cols("uso").Visible = False
            Else
                FlexGrid.Cols("uso").Visible = True
            End If

        End If

        ' The factor column is only ever switched on here, never off, so without con_factor it
        ' keeps its previous visibility.
        If con_factor Then FlexGrid.Cols("factor").Visible = True

        ' Developer mode and price bases hide both percentage columns; otherwise they get the dark
        ' merged style and one of them is chosen by the user setting below.
        If version_desarrolladores Or pmt.esBasePrecios Then
            FlexGrid.Cols("porcentaje").Visible = False
            FlexGrid.Cols("desv_tipo").Visible = False
        Else
            FlexGrid.Cols("porcentaje").AllowMerging = True
            FlexGrid.Cols("porcentaje").Style.BackColor = System.Drawing.Color.DarkSlateGray
            FlexGrid.Cols("porcentaje").Style.ForeColor = System.Drawing.Color.White
            FlexGrid.Cols("porcentaje").Style.Border.Color = System.Drawing.Color.DimGray

            FlexGrid.Cols("desv_tipo").AllowMerging = True
            FlexGrid.Cols("desv_tipo").Style.BackColor = System.Drawing.Color.DarkSlateGray
            FlexGrid.Cols("desv_tipo").Style.ForeColor = System.Drawing.Color.White
            FlexGrid.Cols("desv_tipo").Style.Border.Color = System.Drawing.Color.DimGray


            ' A missing setting reads as "Certificado". Both "Tipo" and "Presupuesto" show
            ' desv_tipo; any other value shows porcentaje.
            If GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado") = "Tipo" Then
                FlexGrid.Cols("porcentaje").Visible = False
                FlexGrid.Cols("desv_tipo").Visible = True
            ElseIf GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado") = "Presupuesto" Then
                FlexGrid.Cols("porcentaje").Visible = False
                FlexGrid.Cols("desv_tipo").Visible = True
            Else
                FlexGrid.Cols("porcentaje").Visible = True
                FlexGrid.Cols("desv_tipo").Visible = False
            End If


        End If

        ' Price bases hide all six quantity and amount columns; other projects show each pair
        ' (tipo, real, cert) according to its own flag.
        If pmt.esBasePrecios Then

            FlexGrid.Cols("resumen").Style.ForeColor = Color.Black
            FlexGrid.Cols("resumen").Style.BackColor = System.Drawing.Color.LightSteelBlue

            FlexGrid.Cols("info").Style.ForeColor = Color.Black
            FlexGrid.Cols("info").Style.BackColor = System.Drawing.Color.LightSteelBlue

            ' For a super-user the summary and info columns follow con_columnas_ta, but inside a
            ' catalog the summary stays visible only when the catalog code is exactly "KCO".
            If version_super_usuario Then
                FlexGrid.Cols("resumen").Visible = con_columnas_ta
                FlexGrid.Cols("info").Visible = con_columnas_ta
                If pmt.esCatalogo Then
                    Dim codigo_catalogo As String
                    codigo_catalogo = pmt.GetOtrosDatos("codigo_catalogo", "")
                    If Not codigo_catalogo = "KCO" Then
                        FlexGrid.Cols("resumen").Visible = False
                    End If
                End If

            End If
            FlexGrid.Cols("cant_tipo").Visible = False
            FlexGrid.Cols("cant_real").Visible = False
            FlexGrid.Cols("cant_cert").Visible = False
            FlexGrid.Cols("imp_tipo").Visible = False
            FlexGrid.Cols("imp_real").Visible = False
            FlexGrid.Cols("imp_cert").Visible = False
        Else
            FlexGrid.Cols("cant_real").Visible = con_columnas_real
            FlexGrid.Cols("imp_real").Visible = con_columnas_real

            FlexGrid.Cols("cant_cert").Visible = con_columnas_cert
            FlexGrid.Cols("imp_cert").Visible = con_columnas_cert

            FlexGrid.Cols("cant_tipo").Visible = con_columnas_tipo
            FlexGrid.Cols("imp_tipo").Visible = con_columnas_tipo
        End If

        ' Each cost-centre column is visible only when its project value is exactly "SI"; a
        ' missing value reads as "NO".
        FlexGrid.Cols("cc1").Visible = (pmt.GetOtrosDatos("confCC1", "NO") = "SI")
        FlexGrid.Cols("cc2").Visible = (pmt.GetOtrosDatos("confCC2", "NO") = "SI")
        FlexGrid.Cols("cc3").Visible = (pmt.GetOtrosDatos("confCC3", "NO") = "SI")
        FlexGrid.Cols("cc4").Visible = (pmt.GetOtrosDatos("confCC4", "NO") = "SI")

        FlexGrid.Cols("textocorto").Style.BackColor = Color.LightSteelBlue
        FlexGrid.Cols("textocorto").Style.ForeColor = Color.Black

        c_textoCorto = FlexGrid.Cols("textocorto").Index

        g2 = FlexGrid.GetCellRange(0, c_textoCorto, 1, c_textoCorto)
        stextoCorto = clID_capitulo.GetDataTextoCorto
        g2.Data = "Partidas del capítulo" & vbCrLf & stextoCorto

        ' Runs after the earlier visibility settings, so in developer mode the real and certified
        ' columns are hidden even when their flags asked for them.
        If version_desarrolladores Then
            FlexGrid.Cols("posicion").Style.BackColor = Color.FromArgb(125, Color.DarkRed)
            FlexGrid.Cols("codigo").Style.BackColor = Color.FromArgb(75, Color.DarkRed)
            FlexGrid.Cols("ud").Style.BackColor = Color.FromArgb(75, Color.DarkRed)
            FlexGrid.Cols("textocorto").Style.BackColor = Color.FromArgb(75, Color.DarkRed)


            FlexGrid.Cols("cant_real").Visible = False
            FlexGrid.Cols("cant_cert").Visible = False
            FlexGrid.Cols("imp_real").Visible = False
            FlexGrid.Cols("imp_cert").Visible = False

            FlexGrid.Cols("condiciones").Width = 185
            FlexGrid.Cols("formula").Visible = True
            FlexGrid.Cols("formula").Width = 185

        End If

        ' cargando_datos stays True for the whole fill and is cleared only after the grid is
        ' refreshed.
        cargando_datos = True
        c_cert = FlexGrid.Cols("cant_cert").Index
        c_cert_cert = FlexGrid.Cols("imp_cert").Index
        c_codigo = FlexGrid.Cols("codigo").Index
        c_ud = FlexGrid.Cols("ud").Index
        c_textoCorto = FlexGrid.Cols("textocorto").Index
        c_resumen = FlexGrid.Cols("resumen").Index
        c_info = FlexGrid.Cols("info").Index
        c_precio = FlexGrid.Cols("precio").Index
        c_uso = FlexGrid.Cols("uso").Index
        c_posicion = FlexGrid.Cols("posicion").Index

        ' Column indexes are read after visibility is settled; hidden columns keep their index, so
        ' the later style calls still address the right cells.
        clDescomposicion = clID_capitulo.Descomposicion

        ' Cutting the count to 2 discards every data row and keeps only the two header rows.
        FlexGrid.Rows.Count = 2

        num_hijos = clDescomposicion.numeroHijos
        ' With no children a single blank row numbered 1 is written at row 2, and numbering
        ' continues from fila = 3.
        If num_hijos = 0 Then
            If rellenar_vacios Then
                FlexGrid.Rows.Count = 3
                ' Rows are added until the last one starts within 5 pixels of the grid's bottom
                ' edge; removing 3 afterwards leaves room for the trailing empty row.
                While FlexGrid.Rows(FlexGrid.Rows.Count - 1).Top < (FlexGrid.Height - 5)
                    FlexGrid.Rows.Count += 1
                End While
                FlexGrid.Rows.Count -= 3
                row_final = FlexGrid.Rows.Count - 3
            Else
                FlexGrid.Rows.Count = 4
            End If

            FlexGrid.SetData(2, "idx", 0)
            FlexGrid.SetData(2, "posicion", 1)
            fila = 3
        Else
            ' The last view row's position is taken as the highest, so the view is expected in
            ' ascending position order.
            row_dd = clDescomposicion.data_view(num_hijos - 1).Item("posicion")

            ' Example: if growing stops at 20 rows, trimming gives 18 and row_final 15; with a
            ' last position of 9 and fila_final 10 the count becomes Max(15, 9, 9) + 3 = 18.
            If rellenar_vacios Then
                FlexGrid.Rows.Count = 3
                While FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom < (FlexGrid.Height - 5)
                    FlexGrid.Rows.Count += 1
                End While
                FlexGrid.Rows.Count -= 2
                row_final = FlexGrid.Rows.Count - 3
                FlexGrid.Rows.Count = Math.Max(row_final, Math.Max(row_dd, fila_final - 1)) + 3
            Else
                ' Example: last position 5 and fila_final 10 give Max(5, 9) + 3 = 12 rows, enough
                ' for positions 1 to 9 on rows 2 to 10 plus one empty row.
                FlexGrid.Rows.Count = Math.Max(row_dd, fila_final - 1) + 3
            End If

            fila = 2
            ' The grid is widened to the right edge of its last column plus a 21-pixel margin.
            FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
            For i = 0 To num_hijos - 1
                drwConcepto = clDescomposicion.data_view(i)
                ' Fills the gap before this child with blank numbered rows. Example: from fila 2,
                ' a child at position 3 writes blanks 1 and 2 on rows 2 and 3, and the child lands
                ' on row 4. If a position does not exceed the previous one, no blanks are written
                ' and the child still takes the next row.
                For j = fila - 1 To CInt(drwConcepto("posicion")) - 1
                    FlexGrid.SetData(fila, "idx", 0)
                    FlexGrid.SetData(fila, "posicion", j)
                    fila += 1
                Next
                id_hijo = drwConcepto("idx")
                FlexGrid.SetData(fila, "idx", id_hijo)
                FlexGrid.SetData(fila, "posicion", drwConcepto("posicion"))

                id_partidas = drwConcepto("hijo")
                ' A child whose concept no longer exists keeps its numbered row but gets idx 0 and
                ' no data.
                If pmt.ExisteConcepto(id_partidas) Then
                    clConcepto = pmt.Concepto(id_partidas)
                    cConcepto = clConcepto.GetDataCodigo
                    FlexGrid.SetData(fila, "hijo", id_partidas)
                    FlexGrid.SetData(fila, "codigo", cConcepto)
                    FlexGrid.SetData(fila, "ud", clConcepto.GetDataUnidades)
                    FlexGrid.SetData(fila, "textocorto", clConcepto.GetDataTextoCorto)

                    If version_super_usuario Then
                        FlexGrid.SetData(fila, "resumen", clConcepto.GetDataString("resumen"))
                        FlexGrid.SetData(fila, "info", clConcepto.GetDataString("info"))
                        ' For this user type, text wraps and the row height grows to fit the
                        ' summary and info text.
                        If isTryUser Then
                            FlexGrid.Styles.Normal.WordWrap = True
                            FlexGrid.AutoSizeRow(fila)
                        End If
                    End If

                  ' When mixing is allowed, children that are themselves chapters are marked with
                  ' CustomStyle4 on code, unit, text and summary.
                  If permitir_mezclar Then
                    If clConcepto.esCapitulo Then
                        FlexGrid.SetCellStyle(fila, c_codigo, "CustomStyle4")
                        FlexGrid.SetCellStyle(fila, c_ud, "CustomStyle4")
                        FlexGrid.SetCellStyle(fila, c_textoCorto, "CustomStyle4")
                        FlexGrid.SetCellStyle(fila, c_resumen, "CustomStyle4")


                        'Capitulo o subcapitulo que va mezclado

                    End If
                  End If

                    ' A zero price leaves the cell blank rather than showing 0.
                    dispValor = clConcepto.GetDataPrecio
                    dispTExt = dispValor.ToString
                    If Not TDec(dispTExt) = 0 Then FlexGrid.SetData(fila, "precio", dispTExt)

                    ' precio2 adds the indirect-cost percentage. Example: price 100 with
                    ' costes_indirectos 5 gives 105, rounded to decDUO decimals.
                    If Not costes_indirectos = 0 Then
                        dispValor = RoundDec(dispValor * (1 + (costes_indirectos / 100)), decDUO)
                        dispTExt = dispValor.ToString
                        If Not TDec(dispTExt) = 0 Then FlexGrid.SetData(fila, "precio2", dispTExt)
                    End If


                    dd2 = drwConcepto("factor").ToString
                    ' A factor of 0 or 1 is treated as neutral and left blank.
                    If Not TDec(dd2) = 0 And Not TDec(dd2) = 1 Then
                        dispValor = TDec(dd2)
                        FlexGrid.SetData(fila, "factor", dispValor)
                    End If
                    ' Each quantity and amount cell is written only when its value is not zero.
                    dd1 = drwConcepto("cant_tipo").ToString
                    If Not TDec(dd1) = 0 Then FlexGrid.SetData(fila, "cant_tipo", dd1)
                    dd1 = drwConcepto("imp_tipo").ToString
                    If Not TDec(dd1) = 0 Then FlexGrid.SetData(fila, "imp_tipo", dd1)
                    dd1 = drwConcepto("cant_real").ToString
                    If Not TDec(dd1) = 0 Then FlexGrid.SetData(fila, "cant_real", dd1)
                    dd1 = drwConcepto("imp_real").ToString
                    If Not TDec(dd1) = 0 Then FlexGrid.SetData(fila, "imp_real", dd1)
                    dd1 = drwConcepto("cant_cert").ToString
                    If Not TDec(dd1) = 0 Then FlexGrid.SetData(fila, "cant_cert", dd1)
                    dd1 = drwConcepto("imp_cert").ToString
                    If Not TDec(dd1) = 0 Then FlexGrid.SetData(fila, "imp_cert", dd1)

                    ' Developers see the raw condition and formula; price bases show "-" for
                    ' base-price usage and the stored value minus one otherwise.
                    If version_desarrolladores Then
                        FlexGrid.SetData(fila, "condiciones", drwConcepto("condiciones"))
                        FlexGrid.SetData(fila, "formula", drwConcepto("formula"))
                    Else
                        If pmt.esBasePrecios Then
                            uso = clConcepto.GetDataInteger("uso")
                            If uso = clsConcepto.Uso.baseprecios Then
                                FlexGrid.SetData(fila, "uso", "-")

                            Else
                                FlexGrid.SetData(fila, "uso", uso - 1)
                            End If

                        Else
                            ' The setting is read again per child, with the same default and
                            ' outcomes as the column choice above.
                            If GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado") = "Tipo" Then
                                FlexGrid.SetData(fila, "desv_tipo", drwConcepto("desv_tipo"))
                            ElseIf GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado") = "Presupuesto" Then
                                dd1 = drwConcepto("imp_real").ToString
                                ' Shows this child's real amount as a whole-number share of
                                ' pmt.totalReal. Example: 250 of 1000 gives "25 %". Skipped when
                                ' the amount is zero or the total is not positive, which also
                                ' avoids dividing by zero.
                                If Not TDec(dd1) = 0 Then
                                    If pmt.totalReal > 0 Then
                                        FlexGrid.SetData(fila, "desv_tipo", Format((100 * TDec(drwConcepto("imp_real"))) / pmt.totalReal, "0") & " %")
                                    End If
                                End If
                            Else
                                dd1 = drwConcepto("imp_real").ToString
                                ' The stored percentage is shown only for children with a non-zero
                                ' real amount.
                                If Not TDec(dd1) = 0 Then
                                    dd1 = drwConcepto("porcentaje").ToString
                                    FlexGrid.SetData(fila, "porcentaje", dd1)
                                End If
                            End If
                        End If

                    End If

                    ' A non-empty modificado value at or above num_cert marks both certified cells
                    ' with CustomStyle1. CInt throws if the value is not numeric.
                    dd1 = drwConcepto("modificado").ToString
                    If num_cert > 0 And Not dd1 = "" Then
                        idx_replica = CInt(dd1)
                        If idx_replica >= num_cert Then
                            FlexGrid.SetCellStyle(fila, c_cert, "CustomStyle1")
                            FlexGrid.SetCellStyle(fila, c_cert_cert, "CustomStyle1")
                        End If
                    End If

                    ' "@@" is tested first because such codes also contain "@". Every visible
                    ' column except column 0 gets the row style.
                    If cConcepto.Contains("@@") Then
                        For j = 1 To FlexGrid.Cols.Count - 1
                            If FlexGrid.Cols(j).Visible Then FlexGrid.SetCellStyle(fila, j, "CustomStyle4")
                        Next
                    ElseIf cConcepto.Contains("@") Then
                        For j = 1 To FlexGrid.Cols.Count - 1
                            If FlexGrid.Cols(j).Visible Then FlexGrid.SetCellStyle(fila, j, "CustomStyle12")
                        Next
                    End If

                    ' Super-users in price bases see importance by colour: "Alta" uses
                    ' CustomStyle2, "Media" CustomStyle3, and any other value leaves the style
                    ' unchanged.
                    If version_super_usuario And pmt.esBasePrecios Then
                        importancia = clConcepto.GetDataImportancia
                        If importancia = "Alta" Then
                            FlexGrid.SetCellStyle(fila, c_codigo, "CustomStyle2")
                            FlexGrid.SetCellStyle(fila, c_ud, "CustomStyle2")
                            FlexGrid.SetCellStyle(fila, c_textoCorto, "CustomStyle2")
                            FlexGrid.SetCellStyle(fila, c_resumen, "CustomStyle2")
                            FlexGrid.SetCellStyle(fila, c_info, "CustomStyle2")
                        ElseIf importancia = "Media" Then
                            FlexGrid.SetCellStyle(fila, c_codigo, "CustomStyle3")
                            FlexGrid.SetCellStyle(fila, c_ud, "CustomStyle3")
                            FlexGrid.SetCellStyle(fila, c_textoCorto, "CustomStyle3")
                            FlexGrid.SetCellStyle(fila, c_resumen, "CustomStyle3")
                            FlexGrid.SetCellStyle(fila, c_info, "CustomStyle3")

                        End If
                    End If

                    ' Cost-centre cells, only for codes without "@", show the ccN value and take
                    ' their style from cgN: 0 to 10 map to CustomStyle13 to CustomStyle23, and
                    ' other numbers leave the style unchanged. c_cc1 is reused as the scratch
                    ' value for all four columns.
                    If Not cConcepto.Contains("@") Then
                        For j = 1 To 4
                            idxCol = FlexGrid.Cols("cc" & j).Index
                            If FlexGrid.Cols(idxCol).Visible Then
                                c_cc1 = TInt(drwConcepto("cg" & j).ToString)

                                FlexGrid.SetData(fila, "cc" & j, drwConcepto("cc" & j).ToString)

                                Select Case c_cc1
                                    Case 0
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle13")
                                    Case 1
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle14")
                                    Case 2
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle15")
                                    Case 3
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle16")
                                    Case 4
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle17")
                                    Case 5
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle18")
                                    Case 6
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle19")
                                    Case 7
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle20")
                                    Case 8
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle21")
                                    Case 9
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle22")
                                    Case 10
                                        FlexGrid.SetCellStyle(fila, idxCol, "CustomStyle23")
                                End Select
                            End If

                        Next
                    End If
                    ' Notes come from the decomposition row (id_hijo), not from the child concept.
                    dd1 = pmt.Partida(id_hijo).GetDataString("notas")

                    Dim tiene_notas As Boolean = If(dd1 = "", False, True)


                    ' The position cell reflects attachments and notes: both give CustomStyle8,
                    ' attachments alone CustomStyle6, notes alone CustomStyle7, neither leaves it
                    ' unchanged.
                    If clConcepto.tieneAdjuntos Then
                        If tiene_notas Then
                            FlexGrid.SetCellStyle(fila, c_posicion, "CustomStyle8")
                        Else
                            FlexGrid.SetCellStyle(fila, c_posicion, "CustomStyle6")
                        End If
                    Else
                        If tiene_notas Then
                            FlexGrid.SetCellStyle(fila, c_posicion, "CustomStyle7")
                        End If
                    End If

                Else
                    FlexGrid.SetData(fila, "idx", 0)
                End If

                fila = fila + 1
                ' The concepts data set is saved and then cleared after each child, before the
                ' next concept is loaded.
                pmt.UpdateDataSet("Conceptos")
                pmt.ClearDataSet("Conceptos")
            Next

            ' Continues the numbering after the last child up to position fila_final - 1. Example:
            ' after a last position of 5, fila is 7 and positions 6 to 9 go on rows 7 to 10.
            For j = fila - 1 To fila_final - 1
                FlexGrid.SetData(fila, "idx", 0)
                FlexGrid.SetData(fila, "posicion", j)
                fila += 1
            Next

        End If

        If rellenar_vacios Then
            ' When filling the view, numbering continues up to position row_final, after whichever
            ' padding came before.
            For k = fila - 1 To row_final
                FlexGrid.SetData(fila, "idx", 0)
                FlexGrid.SetData(fila, "posicion", k)
                fila += 1
            Next
        End If


        ' Called only after every row is written, so it works on the final rows for fila_final.
        AtenuarEstilo(fila_final)

        FlexGrid.Refresh()

        cargando_datos = False

        ' Column widths are set after the data is loaded and cargando_datos is cleared.
        ConfigurarAnchoColumnas()

        FlexGrid.ScrollBars = ScrollBars.Both
        SetToolTip("BuscarTexto")

    End Sub
#End Region

End Class
