' Shows and edits one level of a budget decomposition in a FlexGrid, working as the second pane
' under frmGrid1. The current place is kept in the shared strings ruta_grid2 (concept ids joined
' by "/") and ruta_pos2 (the matching positions), and each navigation method extends, trims or
' swaps the last node of both before calling ActualizarVista to redraw. At route depth 2,
' previous/next is handed to frmGrid1 and going up closes this form. ActualizarCampo writes an
' edited cell back to pmt, building a new concept and partida for a blank row that AñadirRegistro
' inserted with id_linea_actual set to 0, and refreshes frmGrid1 when the parent price changes.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid2
    Inherits System.Windows.Forms.Form

    Friend WithEvents FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid

    ''' <summary>
    ''' Partida id of the row being edited; 0 marks a row added by AñadirRegistro that has no
    ''' partida yet, and ActualizarCampo fills it once it creates one.
    ''' </summary>
    Private id_linea_actual As Long
    ''' <summary>
    ''' ActualizarCampo reads row_actual, col_actual and texto_anterior as the cell under edit and
    ''' its text before the edit, which it writes back on every rejected input.
    ''' </summary>
    Private row_actual As Integer
    Private col_actual As Integer
    Private texto_anterior As String
    ''' <summary>
    ''' True only while AñadirRegistro runs Rows.Insert, so any handler the grid raises during that
    ''' insertion can tell it apart from a user action.
    ''' </summary>
    Private insertando_fila_vacia As Boolean
    ''' <summary>
    ''' Descends into the child concept of the selected row. Both routes grow by one node, e.g.
    ''' ruta_grid2 "1/5/" with hijo 12 becomes "1/5/12/", and the view is then rebuilt.
    ''' </summary>
    Public Sub BajarNivel()
        Try
            FlexGrid.FinishEditing()
            Dim lngHijo As Long
            Dim lngIDXHijo As Long = FlexGrid.GetData(FlexGrid.Row, "idx")
            ' An idx of 0 is a row whose partida has not been created yet, so there is no child to
            ' open.
            If lngIDXHijo = 0 Then Exit Sub 'no deja bajar, pq se esta editando una nueva lin de obra
            lngHijo = FlexGrid.GetData(FlexGrid.Row, "hijo")
            Dim concepto As clsConcepto = pmt.Concepto(lngHijo)
            If concepto.esPorcentaje Then Exit Sub 'no deja bajar en porcentajes
            frmMain.Cursor = Cursors.WaitCursor
            ruta_grid2 = ruta_grid2 & lngHijo.ToString & "/"
            ' The position is read from the partida of id_linea_actual, keeping ruta_pos2 the same
            ' length as ruta_grid2.
            Dim intHijoPos As Integer = pmt.Partida(id_linea_actual).GetDataPosicion 'se pide a la partida y no al nuevo concepto pq no funciona el control de posiciones
            ruta_pos2 = ruta_pos2 & intHijoPos & "/"
            ActualizarVista(2, 0)
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmGrid2.BajarNivel(" & ruta_grid2 & "): " & ex.Message)
            Try
                Me.Close()
            Catch
            End Try
            MessageBox.Show("Error realizando la visualización. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Goes one level up. At depth 2 this is the top level of this form, so it closes itself
    ''' together with frmGridM and frmGridC and returns to frmGrid1. Deeper, both routes lose their
    ''' last node and the row of the child just left is reselected.
    ''' </summary>
    Public Sub SubirNivel()
        Try
            FlexGrid.FinishEditing()
            ' Read before the routes are trimmed, because it is the position of the child being
            ' left.
            Dim intPosAux As Integer = GetLastNode(ruta_pos2)
            If GetProfRoute(ruta_grid2) = 2 Then

                ' The window state is restored first, before this form and the other grids close.
                If Me.WindowState = FormWindowState.Maximized Then Me.WindowState = FormWindowState.Normal
                If isOpen("frmGridM") Then frmGridM.Close()
                If isOpen("frmGridC") Then frmGridC.Close()
                Me.Close()
                frmGrid1.DeseleccionarFilas()
                frmGrid1.Focus()
                frmAA.ActualizarAdjuntos("")
            Else
                ruta_grid2 = GetLeftRoute(ruta_grid2)
                ruta_pos2 = GetLeftRoute(ruta_pos2)
                Dim col_codigo As Integer = FlexGrid.Cols.Item("codigo").Index
                ' Rows are one past their posicion, the same offset AñadirRegistro and
                ' CrearNuevaPartida use, so position 3 gives row 4, on the codigo column.
                ActualizarVista(intPosAux + 1, col_codigo)
            End If
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmGrid2.SubirNivel(" & ruta_grid2 & "): " & ex.Message)
            Try
                ' Unlike the other navigation methods, the fallback here is GoTo_Inicio rather
                ' than closing the form.
                GoTo_Inicio()
            Catch
            End Try
            MessageBox.Show("Error realizando la visualización. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Moves to the sibling before the current child, wrapping from the first to the last. At depth
    ''' 2 the step is delegated to frmGrid1, whose selected row and codigo column must be set before
    ''' VerAnteriorPartida runs.
    ''' </summary>
    Public Sub VerAnterior()
        Try
            FlexGrid.FinishEditing()
            If GetProfRoute(ruta_grid2) = 2 Then
                If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.Row).Selected = True
                frmGrid1.FlexGrid.Col = frmGrid1.FlexGrid.Cols.Item("codigo").Index
                frmGrid1.VerAnteriorPartida()
                FlexGrid.Focus()
            Else
                Dim intActual As Integer = GetLastNode(ruta_pos2) 'posicion de la partida dentro de la descomposicion
                Dim lngIDXPadre As Long = GetLastNode(GetLeftRoute(ruta_grid2))
                Dim concepto As clsDescomposicion = pmt.Concepto(lngIDXPadre).Descomposicion
                ' With a single child there is no sibling to move to.
                If concepto.numeroHijos = 1 Then Exit Sub
                Dim intHijoPos As Integer 'posicion actual que se recorre
                Dim blnEncontrada As Boolean
                Dim lngIDX As Long
                ' Siblings are scanned in data_view order; when the current position is the first
                ' row's, the last row is taken instead.
                If intActual = concepto.data_view.Item(0).Item("posicion") Then 'si es la primera partida saca el anterior del ultimo
                    lngIDX = concepto.data_view.Item(concepto.data_view.Count - 1).Item("idx")
                Else
                    Dim intContador As Integer = 0
                    blnEncontrada = False
                    ' Stops at the row whose posicion matches; e.g. positions 0,1,2 with current 1
                    ' stop at index 1 and the idx at index 0 is used.
                    While Not blnEncontrada And intContador < concepto.numeroHijos - 1
                        intHijoPos = concepto.data_view.Item(intContador).Item("posicion")
                        If intHijoPos = intActual Then
                            blnEncontrada = True
                        Else
                            intContador += 1
                        End If
                    End While
                    lngIDX = concepto.data_view.Item(intContador - 1).Item("idx")
                End If
                Dim objPartida As clsPartida = pmt.Partida(lngIDX)
                Dim lngHijo As Long = objPartida.GetDataLong("hijo")
                Dim intHijoPosFinal As Integer = objPartida.GetDataPosicion
                ' Only the last node of each route is replaced, so depth stays the same and
                ' ActualizarVista shows the sibling's decomposition.
                ruta_grid2 = GetLeftRoute(ruta_grid2) & lngHijo & "/"
                ruta_pos2 = GetLeftRoute(ruta_pos2) & intHijoPosFinal & "/"
                ActualizarVista(2, 0)
            End If
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmGrid2.VerAnterior(" & ruta_grid2 & "): " & ex.Message)
            Try
                Me.Close()
            Catch
            End Try
            MessageBox.Show("Error realizando la visualización. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of VerAnterior: moves to the next sibling, wrapping from the last to the first, and
    ''' hands the step to frmGrid1 at depth 2.
    ''' </summary>
    Public Sub VerSiguiente()
        Try
            FlexGrid.FinishEditing()
            If GetProfRoute(ruta_grid2) = 2 Then
                If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.Row).Selected = True
                frmGrid1.FlexGrid.Col = frmGrid1.FlexGrid.Cols.Item("codigo").Index
                frmGrid1.VerSiguientePartida()
                FlexGrid.Focus()
            Else
                Dim intActual As Integer = GetLastNode(ruta_pos2)
                Dim lngIDXPadre As Long = GetLastNode(GetLeftRoute(ruta_grid2))
                Dim concepto As clsDescomposicion = pmt.Concepto(lngIDXPadre).Descomposicion
                If concepto.numeroHijos = 1 Then Exit Sub
                Dim intHijoPos As Integer
                Dim intLast As Integer = concepto.data_view.Item(concepto.data_view.Count - 1).Item("posicion")
                Dim blnEncontrada As Boolean
                Dim lngIDX As Long 'como vamos buscando no nos interesa saber que posicion es, es el ldx del siguiente
                ' The last row of data_view stands for the last sibling; at that position the
                ' first row's idx is used.
                If intActual = intLast Then 'si es la ultima partida saca el primero
                    lngIDX = concepto.data_view.Item(0).Item("idx")
                Else
                    Dim intContador As Integer = 0
                    blnEncontrada = False
                    ' The counter moves past the match before the loop ends, so it already points
                    ' at the next row; e.g. positions 0,1,2 with current 1 end at index 2.
                    While Not blnEncontrada And intContador < concepto.numeroHijos - 1
                        intHijoPos = concepto.data_view.Item(intContador).Item("posicion")
                        If intHijoPos = intActual Then
                            blnEncontrada = True
                        End If
                        intContador += 1
                    End While
                    lngIDX = concepto.data_view.Item(intContador).Item("idx")
                End If
                Dim objPartida As clsPartida = pmt.Partida(lngIDX)
                Dim lngHijo As Long = objPartida.GetDataLong("hijo")
                Dim intHijoPosFinal As Integer = objPartida.GetDataPosicion
                ruta_grid2 = GetLeftRoute(ruta_grid2) & lngHijo & "/"
                ruta_pos2 = GetLeftRoute(ruta_pos2) & intHijoPosFinal & "/"
                ActualizarVista(2, 0)
            End If
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmGrid2.VerAnterior(" & ruta_grid2 & "): " & ex.Message)
            Try
                Me.Close()
            Catch
            End Try
            MessageBox.Show("Error realizando la visualización. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the new text of the cell at row_actual/col_actual into the model. Unchanged text is
    ''' ignored, every rejection puts texto_anterior back in the cell, and a successful numeric or
    ''' code edit redraws the grid and may refresh frmGrid1.
    ''' </summary>
    Public Sub ActualizarCampo(ByVal valor As String)
        If valor = texto_anterior Then Exit Sub
        Dim strCampo As String
        ''''version estudiante
        Dim lngActual As Long = GetLastNode(ruta_grid2)
        ' In this mode, once the Descomposiciones table holds more than 150 rows, no edit is
        ' stored and the view is redrawn to drop the typed value.
        If version_estudiantes Then
            Dim strSql As String = "SELECT COUNT(*) AS total FROM Descomposiciones"
            Dim objCMD As New OleDb.OleDbCommand(strSql, pmt.cnn)
            If CInt(objCMD.ExecuteScalar) > 150 Then
                MessageBox.Show("Ha llegado al número máximo de conceptos para la versión demostrativa." & vbNewLine &
                                "Si desea adquirir la versión completa seleccione la opción correspondiente" & vbNewLine &
                                "en el menú Ayuda o visite nuestra página web.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ActualizarVista(row_actual, col_actual)
                Exit Sub
            End If
        End If
        Dim strCodigo As String
        Dim concepto As clsConcepto
        Dim lngHijo As Long
        Dim p As clsPartida
        ' A blank row has no partida yet, so one is created here before the field is handled.
        If id_linea_actual = 0 Then 'caso de ser una fila nueva
            strCampo = FlexGrid.Cols(col_actual).Name
            ' For a new row only the code is checked before creating anything, so a bad code
            ' leaves no stray concept behind.
            If strCampo = "codigo" Then
                ' Normalises the code, e.g. " a,b/c " becomes "a.b_c"; then apostrophes become
                ' dots and |, \ and ~ are removed.
                strCodigo = valor.Trim.Replace(",", ".").Replace(" ", "_").Replace("/", "_")
                strCodigo = strCodigo.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")
                If strCodigo = "" Then
                    MessageBox.Show("Código no válido.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                    Exit Sub
                End If
                If strCodigo.Length > 20 Then
                    MessageBox.Show("El codigo no puede tener una extensión superior a 20 caracteres", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                    Exit Sub
                End If
                'comprobacion si el codigo introducido es igual al padre
                If strCodigo.ToUpper = pmt.Concepto(lngActual).GetDataCodigo.ToUpper Then
                    MessageBox.Show("Un concepto no puede contenerse a si mismo.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                    Exit Sub
                End If
            End If

            ' The new concept starts with esCap and conSC false, tipo "0" and uso 1, and its
            ' partida is placed at position row_actual - 1 under the concept at the end of
            ' ruta_grid2.
            lngHijo = pmt.CrearNuevoConcepto
            concepto = pmt.Concepto(lngHijo)
            concepto.SetDataBoolean("esCap", False)
            concepto.SetDataBoolean("conSC", False)
            concepto.SetDataString("tipo", "0")
            concepto.SetDataInteger("uso", 1)
            id_linea_actual = pmt.CrearNuevaPartida(lngActual, lngHijo, row_actual - 1)
            ' With idx written, later edits of this row take the existing-partida branch, and
            ' BajarNivel can open it.
            FlexGrid.SetData(row_actual, "idx", id_linea_actual) 'rellena el indice en la nueva linea
            p = pmt.Partida(id_linea_actual)
        Else
            p = pmt.Partida(id_linea_actual)
            lngHijo = p.GetDataLong("hijo")
            concepto = pmt.Concepto(lngHijo)
        End If
        ' After this point a new row runs through the same field handling as an existing one, so a
        ' code typed into a new row also goes through the rename below.
        strCampo = FlexGrid.Cols(col_actual).Name
        If strCampo = "ud" Then
            Dim strUd As String = valor.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")
            If strUd = Nothing Then strUd = ""
            ' Units longer than 3 characters after cleaning are rejected.
            If Len(strUd) > 3 Then
                MessageBox.Show("Las unidades no pueden tener una extensión superior a 3 caracteres", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                Exit Sub
            End If

            concepto.SetDataString(strCampo, strUd)
            FlexGrid.SetData(row_actual, col_actual, strUd)
        ElseIf strCampo = "textocorto" Then
            Dim strTexto As String = valor.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")
            If strTexto = Nothing Then strTexto = ""
            ' The short text is limited to 100 characters after cleaning.
            If Len(strTexto) > 100 Then
                MessageBox.Show("El texto introducido es demasiado largo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                Exit Sub
            End If

            concepto.SetDataString(strCampo, strTexto)
            FlexGrid.SetData(row_actual, col_actual, strTexto)
        Else
            'cargo el padre para luego comprobar si cambia su precio
            Dim lngPadre As Long = pmt.Partida(id_linea_actual).GetDataLong("padre")
            Dim padre As clsConcepto = pmt.Concepto(lngPadre)
            ' The parent price is kept from before the edit so the end of the method can tell
            ' whether frmGrid1 must be refreshed.
            Dim anteriorPadre As Decimal = padre.GetDataPrecio

            Dim valorDec As Decimal

            Select Case strCampo
                Case "codigo"
                    ' An empty code is never used to delete; the user is pointed to the Supr key
                    ' instead.
                    If valor = "" Then
                        MessageBox.Show("Para eliminar un registro seleccione la fila y pulse Supr.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                        Exit Sub
                    Else
                        strCodigo = valor.Trim.Replace(",", ".").Replace(" ", "_").Replace("/", "_")
                        strCodigo = strCodigo.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")
                    End If
                    If strCodigo = "" Then
                        MessageBox.Show("Código no válido.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                        Exit Sub
                    End If
                    If strCodigo.Length > 20 Then
                        MessageBox.Show("El codigo no puede tener una extensión superior a 20 caracteres", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                        Exit Sub
                    End If
                    'comprobacion si el codigo introducido es igual al padre
                    If strCodigo.ToUpper = pmt.Concepto(lngActual).GetDataCodigo.ToUpper Then
                        MessageBox.Show("Un concepto no puede contenerse a si mismo.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                        Exit Sub
                    End If
                    'pasar mayusc excepto partes "/"
                    If strCodigo.Length < 7 Then ' si tiene menos de 7 es que es nomenclatura normal o tmp
                        strCodigo = strCodigo.ToUpper
                    Else
                        Dim strL6 As String = strCodigo.Substring(0, 6).ToUpper
                        If pmt.ExisteConcepto(strL6) Then
                            Dim c As clsConcepto = pmt.Concepto(strL6)
                            If c.esParametrico Then
                                strCodigo = strL6 & strCodigo.Substring(6).ToLower
                            Else
                                strCodigo = strCodigo.ToUpper
                            End If
                        ElseIf db_pmt.ExisteConcepto(strL6) Then
                            Dim c As clsConcepto = db_pmt.Concepto(strL6)
                            If c.esParametrico Then
                                strCodigo = strL6 & strCodigo.Substring(6).ToLower
                            Else
                                strCodigo = strCodigo.ToUpper
                            End If
                        Else
                            strCodigo = strCodigo.ToUpper
                        End If
                    End If

                    Dim intPos As Integer = p.GetDataPosicion
                    Dim viejoCodigo As String = concepto.GetDataCodigo()

                    ' A change in case only rewrites the stored code and returns without a redraw
                    ' or parent check.
                    If strCodigo.ToUpper = viejoCodigo.ToUpper Then
                        concepto.SetDataString(strCampo, strCodigo)
                        Exit Sub
                    Else
                        frmMain.Cursor = Cursors.WaitCursor
                        ' Any other code goes through SetCodigoHijo with the old and new codes for
                        ' this partida.
                        pmt.SetCodigoHijo(id_linea_actual, viejoCodigo, strCodigo)
                        frmMain.Cursor = Cursors.Default
                    End If

                Case "precio"
                    ' A percentage concept that already shows a value cannot be repriced here.
                    If concepto.esPorcentaje And texto_anterior <> "" Then
                        FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                        MessageBox.Show("Para modificar el valor de los porcentajes debe ir al " & vbNewLine &
                                        "apartado 'Configuración del presupuesto' en el menú 'Archivo'.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' Concepts with uso over 100 ask for confirmation first, because the price
                    ' change spreads to all those descomposiciones.
                    If concepto.GetDataInteger("uso") > 100 Then
                        If MessageBox.Show("El concepto a modificar aparece en gran número de descomposiciones." & vbNewLine &
                                           "Si cambia su precio el proceso tardará unos segundos. ¿Desea continuar?",
                                           "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                            Exit Sub
                        End If
                    End If
                    If concepto.Descomposicion.numeroHijos > 0 Then
                        If MessageBox.Show("Al modificar directamente el precio de una partida se elimina su descomposición, ¿desea continuar?",
                            "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                            Exit Sub
                        End If
                        ' A concept with children is rounded with decDEC and loses its
                        ' decomposition; one without children uses decDES.
                        valorDec = RoundDec(TDec(valor), decDEC)
                    Else
                        valorDec = RoundDec(TDec(valor), decDES)
                    End If
                    ' When isOverFlow reports true nothing is stored, and the redraw below still
                    ' runs.
                    If Not isOverFlow(valorDec) Then
                        frmMain.Cursor = Cursors.WaitCursor
                        If concepto.Descomposicion.numeroHijos > 0 Then concepto.Descomposicion.Eliminar()
                        concepto.SetPrecio(valorDec)
                        ' The new price is pushed to every place the concept appears through
                        ' ActualizarIncidenciasConceptoPC.
                        pmt.ActualizarIncidenciasConceptoPC(lngHijo, valorDec)
                        frmMain.Cursor = Cursors.Default
                    End If

                Case "cant_real"
                    ' Quantities are rounded with decDRS, and a percentage's quantity cannot be
                    ' changed here.
                    valorDec = RoundDec(TDec(valor), decDRS)
                    If concepto.esPorcentaje Then
                        FlexGrid.SetData(row_actual, strCampo, texto_anterior)
                        MessageBox.Show("Para modificar el valor de los porcentajes debe ir al " & vbNewLine &
                                                    "apartado 'Configuración del presupuesto' en el menú 'Archivo'.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    If Not isOverFlow(valorDec) Then
                        frmMain.Cursor = Cursors.WaitCursor
                        p.SetDataCantidad(strCampo, valorDec)
                        frmMain.Cursor = Cursors.Default
                    End If
            End Select
            ActualizarVista(row_actual, col_actual)
            If id_linea_actual > 0 Then
                'compruebo si han cambiado el precio del padre  
                'si han cambiado actualizo la linea del padre
                Dim nuevoPadre As clsConcepto = pmt.Concepto(pmt.Partida(id_linea_actual).GetDataLong("padre"))
                Dim nuevoPrecioPadre As Decimal = nuevoPadre.GetDataPrecio
                If anteriorPadre <> nuevoPrecioPadre Then frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
            End If

            FlexGrid.Focus()
        End If
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Inserts an empty row above the current one and leaves the cursor on it, with idx 0 and
    ''' posicion row - 1, so the next ActualizarCampo on it creates the concept and partida.
    ''' </summary>
    Private Sub AñadirRegistro()
        Dim fila As Integer
        Dim columna As Integer
        fila = FlexGrid.Row
        columna = FlexGrid.Col

        insertando_fila_vacia = True
        FlexGrid.Rows.Insert(fila)
        insertando_fila_vacia = False
        id_linea_actual = 0
        ' Row and column are set again after the insertion so editing continues on the new row.
        FlexGrid.Row = fila
        FlexGrid.Col = columna

        FlexGrid.Refresh()
        ' Clearing the style drops any formatting the inserted row picked up, so it is drawn as a
        ' plain row.
        FlexGrid.Rows(fila).Clear(ClearFlags.Style)
        FlexGrid.SetData(fila, "idx", 0)
        FlexGrid.SetData(fila, "posicion", fila - 1) 'necesario para controlar si añaden filas o no, saber donde se esta
        ' With a vertical scrollbar, or when the height exactly fits the last row, the width fits
        ' the last column's right edge plus 21; otherwise it follows the form width minus 15 or 5
        ' depending on windows_vista.
        If FlexGrid.ScrollBarsVisible = ScrollBars.Vertical Then
            FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
        ElseIf FlexGrid.Height = FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom + 3 Then
            FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
        Else
            If windows_vista Then
                FlexGrid.Width = Me.Width - 15
            Else
                FlexGrid.Width = Me.Width - 5
            End If
        End If
    End Sub

End Class
