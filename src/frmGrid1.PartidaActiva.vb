' Keeps the rows of the form's FlexGrid in step with the partida and concepto objects held by pmt,
' and enforces the demo-version record limits. ActualizarPartidaActiva rebuilds the key columns of
' the current row and then hands off to ActualizarPartidasConcepto, which rewrites every data row
' whose "hijo" column points to the same concepto. ActualizarPartidaConReferencia instead rewrites
' rows by partida id. All of them walk rows 2 through Rows.Count - 2, the same range
' SeleccionarTodo selects. The click_out flag is shared: ActualizarPartidaActiva sets it and the
' tmrEditOpen tick clears it.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts every row of the Conceptos table through pmt.cnn, which must be open for
    ''' ExecuteScalar. Above 3 rows, or above 9 by pmt.TotalPartidas, it clicks the main menu's
    ''' undo, calls NuevoCambio("frmGrid1"), clicks undo again, re-enables the grid and warns the
    ''' user. Each branch exits, so only the first limit reached is reported: with 4 Conceptos rows
    ''' the first branch fires and TotalPartidas is never checked.
    ''' </summary>
    Private Sub ComprobarMaximoRegistros()
        'Si SIN LICENCIA comprobar que no haya mas de 3 capítulos 
        Dim sql = "SELECT COUNT(*) AS total FROM Conceptos"
        Dim oCmd As New OleDb.OleDbCommand(sql, pmt.cnn)
        If CInt(oCmd.ExecuteScalar) > 3 Then
            frmMain.mnuEditUndo.PerformClick()
            NuevoCambio("frmGrid1")
            frmMain.mnuEditUndo.PerformClick()
            FlexGrid.Enabled = True
            MessageBox.Show("Ha llegado al número máximo de capítulos para la versión demostrativa." + vbCrLf + "Si desea adquirir la versión completa seleccione la opción correspondiente" + vbCrLf + "en el menú Ayuda o visite nuestra página web.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            FlexGrid.Focus()
            Exit Sub
        End If
        'Si SIN LICENCIA comprobar que no haya mas de 9 conceptos en total
        If pmt.TotalPartidas > 9 Then
            frmMain.mnuEditUndo.PerformClick()
            NuevoCambio("frmGrid1")
            frmMain.mnuEditUndo.PerformClick()
            FlexGrid.Enabled = True
            MessageBox.Show("Ha llegado al número máximo de conceptos para la versión demostrativa." + vbCrLf + "Si desea adquirir la versión completa seleccione la opción correspondiente" + vbCrLf + "en el menú Ayuda o visite nuestra página web.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            FlexGrid.Focus()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' One-shot: the timer disables itself on its first tick, so this runs once each time it is
    ''' enabled. Focus goes to an open frmGridM first, then to frmGridC, and only when neither is
    ''' open to this form's grid.
    ''' </summary>
    Private Sub tmrDoubleClick_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDoubleClick.Tick
        tmrDoubleClick.Enabled = False

        'Si hay alguna ventana del Grid de presupuesto o certificacion abierta
        If isOpen("frmGridM") Then
            frmGridM.Focus()
            Exit Sub
        End If
        If isOpen("frmGridC") Then
            frmGridC.Focus()
            Exit Sub
        End If

        FlexGrid.Focus()
    End Sub
    ''' <summary>
    ''' Rebuilds the row under the cursor from its "idx" column. A zero idx marks a row with no
    ''' partida: it keeps idx 0 and gets posicion row - 1, so row 2 shows 1 and row 5 shows 4.
    ''' Otherwise idx, posicion and hijo are written back and ActualizarPartidasConcepto fills the
    ''' remaining columns. That method finds this row because "hijo" is set just before the call,
    ''' and it also refreshes every other row that uses the same concepto.
    ''' </summary>
    Sub ActualizarPartidaActiva()
        Dim id_partida As Long
        Dim id_concepto As Long, miConcepto As clsConcepto

        Dim row As Integer
        row = FlexGrid.Row
        ' idx must be read before the clear below wipes the row's content.
        id_partida = FlexGrid.GetData(row, "idx")
        FlexGrid.Rows(row).Clear(ClearFlags.Content)
        If id_partida = 0 Then
            FlexGrid.SetData(row, "idx", 0)
            FlexGrid.SetData(row, "posicion", row - 1)
            Exit Sub
        End If
        ' The partida supplies both its position and the concepto id stored in its "hijo" field.
        With pmt.Partida(id_partida)
            id_concepto = .GetDataLong("hijo")
            FlexGrid.Rows(row).Clear(ClearFlags.Content)
            FlexGrid.SetData(row, "idx", id_partida)
            miConcepto = pmt.Concepto(id_concepto)
            Dim posicion As Integer = .GetDataPosicion
            FlexGrid.SetData(row, "posicion", posicion)
            FlexGrid.SetData(row, "hijo", id_concepto)
            ActualizarPartidasConcepto(id_concepto)
            ' click_out is set here and cleared again by tmrEditOpen_Tick.
            click_out = True
            FlexGrid.Focus()
        End With
    End Sub
    ''' <summary>
    ''' Rewrites every data row whose "hijo" equals id_concepto, so a change to one concepto shows
    ''' on all partidas that use it. Each matching row is cleared and refilled: codigo, ud and the
    ''' texts come from the concepto, while quantities and amounts come from that row's own partida.
    ''' Zero values are simply not written, so the cleared cell stays blank.
    ''' </summary>
    Sub ActualizarPartidasConcepto(ByVal id_concepto As Long)
        Dim newcant_real As Decimal, newcant_tipo As Decimal, newcant_cert As Decimal
        Dim newcodigo As String
        Dim newcol_cant_cert As Integer
        Dim newcol_imp_cert As Integer
        Dim newcol_desv_tipo As String

        Dim miConcepto As clsConcepto
        miConcepto = pmt.Concepto(id_concepto)
        ' Rows 0 and 1 and the last row are never touched. ActualizarPartidaConReferencia and
        ' SeleccionarTodo use the same bounds.
        Dim desde As Integer = 2
        Dim hasta As Integer = FlexGrid.Rows.Count - 2

        Dim newcondiciones As String, newformula As String
        Dim uso As clsConcepto.Uso
        Dim newrow As Integer
        Dim modo_grid As String
        Dim id_partida As Long, id_partida_con_referencia As Long
        Dim pos As Integer

        Dim newimp_tipo As Decimal, newimp_real As Decimal, newimp_cert As Decimal
        Dim miPartida As clsPartida
        Dim porcentaje As String
        Dim newprecio2 As Decimal
        Dim i_prec As Integer

        For newrow = desde To hasta
            id_partida = FlexGrid.GetData(newrow, "idx")
            ' Rows with idx 0 hold no partida and are skipped.
            If id_partida > 0 Then
                id_partida_con_referencia = FlexGrid.GetData(newrow, "hijo")
                If id_partida_con_referencia = id_concepto Then
                    FlexGrid.Rows(newrow).Clear(ClearFlags.Content)
                    FlexGrid.SetData(newrow, "idx", id_partida)

                    miPartida = pmt.Partida(id_partida)
                    pos = miPartida.GetDataPosicion
                    FlexGrid.SetData(newrow, "posicion", pos)

                    FlexGrid.SetData(newrow, "hijo", id_partida_con_referencia)

                    newcodigo = miConcepto.GetDataCodigo
                    FlexGrid.SetData(newrow, "codigo", newcodigo)
                    FlexGrid.SetData(newrow, "ud", miConcepto.GetDataUnidades)
                    FlexGrid.SetData(newrow, "textocorto", miConcepto.GetDataTextoCorto)
                    FlexGrid.SetData(newrow, "resumen", miConcepto.GetDataString("resumen"))
                    FlexGrid.SetData(newrow, "info", miConcepto.GetDataString("info"))

                    newcant_tipo = miPartida.GetDataDecimal("cant_tipo")
                    newcant_real = miPartida.GetDataDecimal("cant_real")
                    newcant_cert = miPartida.GetDataDecimal("cant_cert")
                    If newcant_tipo <> 0 Then FlexGrid.SetData(newrow, "cant_tipo", newcant_tipo)
                    If newcant_real <> 0 Then FlexGrid.SetData(newrow, "cant_real", newcant_real)
                    If newcant_cert <> 0 Then FlexGrid.SetData(newrow, "cant_cert", newcant_cert)

                    Dim newprecio As Decimal = miConcepto.GetDataPrecio
                    If newprecio <> 0 Then
                        FlexGrid.SetData(newrow, "precio", newprecio)
                        ' precio2 is the price with the indirect-cost percentage added, rounded to
                        ' decDUO decimals: precio 100 with costes_indirectos 5 gives 100 * 1.05 =
                        ' 105. It stays blank when precio is zero, when costes_indirectos is zero,
                        ' or when the rounded result is zero.
                        If costes_indirectos <> 0 Then
                            newprecio2 = RoundDec(newprecio * (1 + costes_indirectos / 100), decDUO)
                            If newprecio2 <> 0 Then FlexGrid.SetData(newrow, "precio2", newprecio2)
                        End If
                    End If

                    newimp_tipo = miPartida.GetDataDecimal("imp_tipo")
                    newimp_real = miPartida.GetDataDecimal("imp_real")
                    newimp_cert = miPartida.GetDataDecimal("imp_cert")
                    If newimp_tipo <> 0 Then FlexGrid.SetData(newrow, "imp_tipo", newimp_tipo)
                    If newimp_real <> 0 Then FlexGrid.SetData(newrow, "imp_real", newimp_real)
                    If newimp_cert <> 0 Then FlexGrid.SetData(newrow, "imp_cert", newimp_cert)

                    'actualizar el estilo de las columnas de la certificacion?
                    If num_cert > 0 Then
                        newcol_cant_cert = FlexGrid.Cols("cant_cert").Index
                        newcol_imp_cert = FlexGrid.Cols("imp_cert").Index
                        ' A partida counts as changed in the current certification when its
                        ' "modificado" number is at least num_cert. With num_cert 3, modificado 3
                        ' or 4 marks both certification cells with CustomStyle1, while modificado
                        ' 2 does not.
                        If miPartida.GetDataInteger("modificado") >= num_cert Then 'cert modificada
                            FlexGrid.SetCellStyle(newrow, newcol_cant_cert, "CustomStyle1")
                            FlexGrid.SetCellStyle(newrow, newcol_imp_cert, "CustomStyle1")
                        End If
                    End If

                    ' The display mode comes from the user's settings through GetSetting. At the
                    ' root path "/" the Resumen key is read with default "Presupuesto"; elsewhere
                    ' the Partidas key is read with default "Certificado".
                    If ruta_grid1 = "/" Then
                        modo_grid = GetSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Presupuesto")
                    Else
                        modo_grid = GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado")
                    End If
                    ' Only one extra column group is filled, in priority order: a developer build
                    ' shows condiciones and formula, a price base shows uso, and only otherwise
                    ' does modo_grid decide.
                    If version_desarrolladores Then
                        newcondiciones = miPartida.GetDataString("condiciones")
                        FlexGrid.SetData(newrow, "condiciones", newcondiciones)
                        newformula = miPartida.GetDataString("formula")
                        FlexGrid.SetData(newrow, "formula", newformula)
                    ElseIf pmt.esBasePrecios Then
                        ' In a price base, the uso column shows "-" for the baseprecios value and
                        ' uso - 1 for any other value.
                        uso = miConcepto.GetDataInteger("uso")
                        If uso = clsConcepto.Uso.baseprecios Then
                            FlexGrid.SetData(newrow, "uso", "-")
                        Else
                            FlexGrid.SetData(newrow, "uso", uso - 1)
                        End If
                    Else
                        If modo_grid = "Tipo" Then
                            newcol_desv_tipo = miPartida.GetDataString("desv_tipo")
                            FlexGrid.SetData(newrow, "desv_tipo", newcol_desv_tipo)
                        ElseIf modo_grid = "Presupuesto" Then
                            If newimp_real <> 0 Then
                                FlexGrid.SetData(newrow, "desv_tipo", Format((100 * newimp_real) / pmt.totalReal, "0") & " %")
                            End If
                        Else
                            porcentaje = miPartida.GetDataString("porcentaje")
                            FlexGrid.SetData(newrow, "porcentaje", porcentaje)
                        End If
                    End If

                    ' Copies the four partida strings cc1 to cc4 into the columns of the same
                    ' names.
                    For i_prec = 1 To 4
                        FlexGrid.SetData(newrow, "cc" & i_prec, miPartida.GetDataString("cc" & i_prec))
                    Next
                End If
            End If
        Next
        FlexGrid.Refresh()
        ' Column captions are refreshed once all rows are rewritten;
        ' ActualizarPartidaConReferencia does not do this.
        ActualizarCaptionColumns()
    End Sub
    ''' <summary>
    ''' Rewrites only the rows whose "idx" equals the given partida id, and looks up the concepto
    ''' through that partida's "hijo". Unlike ActualizarPartidasConcepto, it writes DBNull into zero
    ''' quantity and price cells. It also skips precio2, the developer and price-base columns, and
    ''' cc1 to cc4, and it computes the percentage only when pmt.totalReal is non-zero.
    ''' </summary>
    Sub ActualizarPartidaConReferencia(ByVal id_partida_con_referencia As Long)
        Dim id_concepto As Long, miConcepto As clsConcepto = pmt.Concepto(id_concepto)
        Dim newcant_real As Decimal, newcant_tipo As Decimal, newcant_cert As Decimal
        Dim newimp_tipo As Decimal, newimp_real As Decimal, newimp_cert As Decimal
        Dim miPartida As clsPartida
        Dim newcodigo As String
        Dim newcol_cant_cert As Integer
        Dim newcol_imp_cert As Integer
        Dim newcol_desv_tipo As String
        Dim modo_grid As String

        Dim desde As Integer = 2
        Dim hasta As Integer = FlexGrid.Rows.Count - 2

        Dim porcentaje As String
        Dim id_partida As Long
        Dim pos As Integer
        Dim newrow As Integer
        Dim precio As Decimal

        For newrow = desde To hasta
            id_partida = FlexGrid.GetData(newrow, "idx")
            If id_partida = id_partida_con_referencia Then
                FlexGrid.Rows(newrow).Clear(ClearFlags.Content)
                FlexGrid.SetData(newrow, "idx", id_partida)

                miPartida = pmt.Partida(id_partida)
                pos = miPartida.GetDataPosicion
                id_concepto = miPartida.GetDataLong("hijo")

                miConcepto = pmt.Concepto(id_concepto)

                FlexGrid.SetData(newrow, "posicion", pos)
                FlexGrid.SetData(newrow, "hijo", id_concepto)
                newcodigo = miConcepto.GetDataCodigo
                FlexGrid.SetData(newrow, "codigo", newcodigo)
                FlexGrid.SetData(newrow, "ud", miConcepto.GetDataUnidades)
                FlexGrid.SetData(newrow, "textocorto", miConcepto.GetDataTextoCorto)
                FlexGrid.SetData(newrow, "resumen", miConcepto.GetDataString("resumen"))
                FlexGrid.SetData(newrow, "info", miConcepto.GetDataString("info"))

                newcant_tipo = miPartida.GetDataDecimal("cant_tipo")
                newcant_real = miPartida.GetDataDecimal("cant_real")
                newcant_cert = miPartida.GetDataDecimal("cant_cert")
                ' Zero quantities are written as DBNull so the cell shows empty rather than 0.
                If newcant_tipo = 0 Then
                    FlexGrid.SetData(newrow, "cant_tipo", DBNull.Value)
                Else
                    FlexGrid.SetData(newrow, "cant_tipo", newcant_tipo)
                End If
                If newcant_real = 0 Then
                    FlexGrid.SetData(newrow, "cant_real", DBNull.Value)
                Else
                    FlexGrid.SetData(newrow, "cant_real", newcant_real)
                End If
                If newcant_cert = 0 Then
                    FlexGrid.SetData(newrow, "cant_cert", DBNull.Value)
                Else
                    FlexGrid.SetData(newrow, "cant_cert", newcant_cert)
                End If

                precio = miConcepto.GetDataPrecio
                If precio = 0 Then
                    FlexGrid.SetData(newrow, "precio", DBNull.Value)
                Else
                    FlexGrid.SetData(newrow, "precio", precio)
                End If

                newcant_tipo = miPartida.GetDataDecimal("cant_tipo")
                newcant_real = miPartida.GetDataDecimal("cant_real")
                newcant_cert = miPartida.GetDataDecimal("cant_cert")
                If newcant_tipo <> 0 Then FlexGrid.SetData(newrow, "cant_tipo", newcant_tipo)
                If newcant_real <> 0 Then FlexGrid.SetData(newrow, "cant_real", newcant_real)
                If newcant_cert <> 0 Then FlexGrid.SetData(newrow, "cant_cert", newcant_cert)

                precio = miConcepto.GetDataPrecio
                If precio <> 0 Then FlexGrid.SetData(newrow, "precio", precio)

                newimp_tipo = miPartida.GetDataDecimal("imp_tipo")
                newimp_real = miPartida.GetDataDecimal("imp_real")
                newimp_cert = miPartida.GetDataDecimal("imp_cert")
                If newimp_tipo <> 0 Then FlexGrid.SetData(newrow, "imp_tipo", newimp_tipo)
                If newimp_real <> 0 Then FlexGrid.SetData(newrow, "imp_real", newimp_real)
                If newimp_cert <> 0 Then FlexGrid.SetData(newrow, "imp_cert", newimp_cert)
                'actualizar el estilo de las columnas de la certificacion?
                If num_cert > 0 Then
                    newcol_cant_cert = FlexGrid.Cols("cant_cert").Index
                    newcol_imp_cert = FlexGrid.Cols("imp_cert").Index
                    If miPartida.GetDataInteger("modificado") >= num_cert Then 'cert modificada
                        FlexGrid.SetCellStyle(newrow, newcol_cant_cert, "CustomStyle1")
                        FlexGrid.SetCellStyle(newrow, newcol_imp_cert, "CustomStyle1")
                    End If
                End If

                ' Same settings lookup as in ActualizarPartidasConcepto, but here modo_grid picks
                ' the column regardless of version_desarrolladores or pmt.esBasePrecios.
                If ruta_grid1 = "/" Then
                    modo_grid = GetSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Presupuesto")
                Else
                    modo_grid = GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado")
                End If

                If modo_grid = "Tipo" Then
                    newcol_desv_tipo = miPartida.GetDataString("desv_tipo")
                    FlexGrid.SetData(newrow, "desv_tipo", newcol_desv_tipo)
                ElseIf modo_grid = "Presupuesto" Then
                    ' The division runs only with a non-zero total, so an empty budget leaves
                    ' desv_tipo blank.
                    If pmt.totalReal <> 0 Then
                        FlexGrid.SetData(newrow, "desv_tipo", Format((100 * newimp_real) / pmt.totalReal, "0") & " %")
                    End If
                Else
                    porcentaje = miPartida.GetDataString("porcentaje")
                    FlexGrid.SetData(newrow, "porcentaje", porcentaje)
                End If

            End If
        Next
        FlexGrid.Refresh()
    End Sub
    ''' <summary>
    ''' Ends the edit-open window: it disables the one-shot timer and clears the click_out flag that
    ''' ActualizarPartidaActiva sets to True.
    ''' </summary>
    Private Sub tmrEditOpen_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrEditOpen.Tick
        tmrEditOpen.Enabled = False
        click_out = False
    End Sub

    ''' <summary>
    ''' Selects every data row from row 2 to the second-last, the same range the update methods
    ''' scan. It only sets Selected to True, so rows outside that range keep whatever selection they
    ''' had.
    ''' </summary>
    Public Sub SeleccionarTodo()
        Dim i As Integer
        For i = 2 To FlexGrid.Rows.Count - 2
            FlexGrid.Rows(i).Selected = True
        Next i
    End Sub

End Class
