' Edits to a certification-line grid are turned into stored line data, and the grid row and totals
' are then redrawn from that data. Grid events drive the flow. GotFocus records the line id and
' the earlier text of the current cell, BeforeEdit inserts a blank row when the last row is
' edited, and AfterEdit records an undo step and passes the new text to ActualizarCampo.
' ActualizarCampo checks the value and writes it to the line object, creating the line first when
' its id is 0, then calls ActualizarLineaActiva to rebuild the row and ActualizarTotal to refresh
' the summed quantity. The shared fields row_actual, col_actual, id_linea_actual and
' texto_anterior must describe the edited cell before ActualizarCampo runs.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGridC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enabled by FlexGrid_GotFocus; while it is enabled, FlexGrid_Click does not open the cell
    ''' editor.
    ''' </summary>
    Friend WithEvents tmrEditOpen As System.Windows.Forms.Timer

    ''' <summary>
    ''' Id of the line shown in the current row. 0 marks a row with no stored line yet, which
    ''' ActualizarCampo creates on the first saved value. GotFocus sets -1 when the current row is
    ''' one of rows 0 and 1 or the grid has at most two rows.
    ''' </summary>
    Private id_linea_actual As Long

    ''' <summary>
    ''' Cell that ActualizarCampo and ActualizarLineaActiva act on. Rows 0 and 1 form the header,
    ''' whose parcial cell ActualizarTotal fills.
    ''' </summary>
    Private row_actual As Integer
    Private col_actual As Integer

    ''' <summary>
    ''' Display text of the cell before editing; an edit whose text equals it counts as no change
    ''' and nothing is saved.
    ''' </summary>
    Private texto_anterior As String
    Private seleccionando_filas As Boolean
    Private editando_celda As Boolean
    Private click_out As Boolean
    ''' <summary>
    ''' True only while AñadirRegistro runs the row insert.
    ''' </summary>
    Private insertando_fila_vacia As Boolean
    ''' <summary>
    ''' When true, FlexGrid_AfterEdit skips recording an undo step before saving.
    ''' </summary>
    Private pegando_datos As Boolean

    ''' <summary>
    ''' Saves valor into the column col_actual of line id_linea_actual, then redraws the row and the
    ''' total. A refused input shows a message and leaves through Exit Sub or Exit Select without
    ''' marking the line. Those paths still reach ActualizarLineaActiva, so the row shows the stored
    ''' values again instead of the typed text.
    ''' </summary>
    Public Sub ActualizarCampo(ByVal valor As String)
        Try
            ' Replaces partida_actual with the object pmt returns for the same idx before the line
            ' count and sums below use it.
            partida_actual = pmt.Partida(partida_actual.idx)
            If valor = texto_anterior Then
                Exit Sub
            End If

            ' In the student version the whole LineasCertificacion table is capped: once it holds
            ' more than 80 rows, no value is saved.
            If version_estudiantes Then
                Dim sql As String

                sql = "SELECT COUNT(*) AS total FROM LineasCertificacion"
                Dim cmdCount As New OleDb.OleDbCommand(sql, pmt.cnn)

                If CInt(cmdCount.ExecuteScalar) > 80 Then
                    MessageBox.Show("Ha llegado al número máximo de líneas de certificación para la versión demostrativa." & vbNewLine & _
                                    "Si desea adquirir la versión completa seleccione la opción correspondiente" & vbNewLine & _
                                    "en el menú Ayuda o visite nuestra página web.",
                                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ActualizarLineaActiva()
                    FlexGrid.Focus()
                    Exit Sub
                End If
            End If

            'el siguiente bloque muestra un MessageBox con el mensaje de advertencia en la primera certificación.
            If num_cert > 0 And Not sesion_certificada Then
                ' While a certification is open, the warning is asked once per session. OK sets
                ' sesion_certificada so later edits skip it; Cancel restores the row and saves
                ' nothing.
                If MessageBox.Show(pmt.textoAdvertenciaCertificar(), "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                    ActualizarLineaActiva()
                    FlexGrid.Focus()
                    Exit Sub
                Else
                    sesion_certificada = True
                End If
            End If

            ' A row with id 0 has no stored line, so one is created at position row_actual - 1.
            ' For example, row 2, the first row under the two header rows, gets position 1. The
            ' new id goes into the row's idx cell so later edits update that line.
            If id_linea_actual = 0 Then 'el registro es nuevo y se guarda en la base de datos.
                Dim pos As Long = partida_actual.GetDataLong("idx")

                If version_estudiantes Then
                    ' In the student version a partida cannot gain a new line once it already
                    ' holds more than 10 lines.
                    If partida_actual.LineasCertificacion.numeroLineas() > 10 Then
                        MessageBox.Show("En la versión demostrativa no se pueden sobrepasar las " & 10 & " líneas de certificación.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ActualizarLineaActiva()
                        FlexGrid.Focus()
                        Exit Sub
                    End If
                End If

                id_linea_actual = pmt.CrearNuevaLineaC(pos, row_actual - 1)
                FlexGrid.SetData(row_actual, "idx", id_linea_actual)
            End If

            Dim l As clsLineaC = pmt.LineaC(id_linea_actual)

            ' The column name picks which field of the line is written; any other column leaves
            ' guardado False, so the line is not marked.
            Dim nombre_col As String = FlexGrid.Cols(col_actual).Name
            Dim guardado As Boolean = False
            Select Case nombre_col
                Case "descripcion"
                    ' Commas and apostrophes become dots, and the characters | \ ~ are dropped,
                    ' before the text is parsed or stored.
                    Dim s As String = valor.Replace(",", ".").Replace("'", ".")

                    s = s.Replace("|", "").Replace("\", "").Replace("~", "")

                    If s Is Nothing Then
                        s = ""
                    End If
                    ' Text starting with = is a reference or a formula. The keyword after = is
                    ' matched without regard to case and rewritten in upper case with single
                    ' spaces, so the numeric-column checks below can test the stored text with a
                    ' plain StartsWith.
                    If s.StartsWith("=") Then 'se introduce una referencia
                        s = DarFormatoFormula(s)
                        Dim ref As String
                        Dim aux As String = s.Substring(1).TrimStart

                        Dim referencia_fija As Boolean = False
                        Dim ud_fija As Decimal = 0
                        ' For example, if aux is 'doble <X>' it becomes '<X>', s becomes '= DOBLE
                        ' <X>' and ud_fija becomes 2; A DEDUCIR gives -1.
                        If aux.ToUpper.StartsWith("IGUAL") Then
                            aux = aux.Substring(5).TrimStart
                            s = "= IGUAL " & aux
                            referencia_fija = True
                            ud_fija = 1
                        ElseIf aux.ToUpper.StartsWith("DOBLE") Then
                            aux = aux.Substring(5).TrimStart
                            s = "= DOBLE " & aux
                            referencia_fija = True
                            ud_fija = 2
                        ElseIf aux.ToUpper.StartsWith("TRIPLE") Then
                            aux = aux.Substring(6).TrimStart
                            s = "= TRIPLE " & aux
                            referencia_fija = True
                            ud_fija = 3
                        ElseIf aux.ToUpper.StartsWith("A DEDUCIR") Then
                            aux = aux.Substring(9).TrimStart
                            s = "= A DEDUCIR " & aux
                            referencia_fija = True
                            ud_fija = -1
                        ElseIf aux.ToUpper.StartsWith("DE") Then
                            aux = aux.Substring(2).TrimStart
                            s = "= DE " & aux
                            referencia_fija = True
                        Else
                            s = "= " & aux
                        End If

                        ' A fixed reference evaluates aux to one quantity, stored as longitud.
                        ' anchura and altura are zeroed, and ud is set to the keyword's factor
                        ' when it has one.
                        If referencia_fija Then
                            'la referencia es una cantidad numérica
                            If aux.Contains("<") Then
                                s = CapitalizarCodigos(s)
                                Dim codigo_actual As String = concepto_hijo.GetDataCodigo()

                                If contieneReferenciaCiclica(aux, codigo_actual, "CERT") Then
                                    MessageBox.Show("La referencia introducida no es válida (por ser cíclica)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Select
                                End If

                                If tieneVariasReferenciasPosibles(aux) Then
                                    MessageBox.Show("La referencia introducida no es válida (por tener varios valores posibles)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Select
                                End If
                            End If

                            ' The result is rounded to decDS decimals. error_en_expresion, set by
                            ' the evaluator, decides whether the value is used or the input is
                            ' refused.
                            Dim importe As Decimal = RoundDec(EvaluarExpresionAlgebraica(aux, "CERT"), decDS)
                            If error_en_expresion Then
                                MessageBox.Show("La expresión es incorrecta, utilice el siguiente formato:" & vbNewLine & _
                                                "=[IGUAL|DOBLE|TRIPLE|A DEDUCIR|DE] <codigo_referencia>" & vbNewLine & _
                                                "(p.e. '= DOBLE <D02EP250>')", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            Else
                                If ud_fija <> 0 Then l.SetDataDecimal("ud", ud_fija)
                                l.SetDataDecimal("anchura", 0)
                                l.SetDataDecimal("altura", 0)
                                l.SetDataDecimal("longitud", importe)
                            End If

                        Else
                            'la referencia es una fórmula algebraica
                            'obtenemos las variables a,b,c y d de la expresión
                            ref = aux
                            ' To check a formula, each of the variables a, b, c, d and the
                            ' constant p is replaced by 1 and the result is evaluated. The value
                            ' is discarded and only error_en_expresion matters; for example,
                            ' 'a*b/2' is tested as ' 1 * 1 /2'.
                            ref = ref.Replace("a", " 1 ")
                            ref = ref.Replace("b", " 1 ")
                            ref = ref.Replace("c", " 1 ")
                            ref = ref.Replace("d", " 1 ")
                            ref = ref.Replace("p", " 1 ")
                            ref = ref.Replace(",", ".")
                            If aux.Contains("<") Then
                                s = CapitalizarCodigos(s)
                                Dim codigo_actual As String = concepto_hijo.GetDataCodigo
                                If contieneReferenciaCiclica(ref, codigo_actual, "CERT") Then
                                    MessageBox.Show("La referencia introducida no es válida (por ser cíclica)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Select
                                End If
                                If tieneVariasReferenciasPosibles(ref) Then
                                    MessageBox.Show("La referencia introducida no es válida (por tener varios valores posibles)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Select
                                End If
                            End If
                            Dim res As Decimal = EvaluarExpresionAlgebraica(ref, "CERT")
                            If error_en_expresion Then
                                MessageBox.Show("La expresión algebraica no es válida" & vbNewLine & _
                                                vbTab & " operadores permitidos: ( ) + - * / ^" & vbNewLine & _
                                                vbTab & " variables permitidas: a(ud), b(longitud), c(anchura) d(altura)" & vbNewLine & _
                                                vbTab & " constantes permitidas: p(PI=3.1415926)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Select
                            End If
                            ' A field whose variable is missing from the formula is set to 0; for
                            ' example, 'a*b' zeroes anchura and altura and keeps ud and longitud.
                            If Not aux.Contains("a") Then
                                l.SetDataDecimal("ud", 0)
                            End If
                            If Not aux.Contains("b") Then
                                l.SetDataDecimal("longitud", 0)
                            End If
                            If Not aux.Contains("c") Then
                                l.SetDataDecimal("anchura", 0)
                            End If
                            If Not aux.Contains("d") Then
                                l.SetDataDecimal("altura", 0)
                            End If
                        End If
                        ' Formula lines get type Formula and style CustomStyle1 here;
                        ' ActualizarLineaActiva may change the style again once parcial is known.
                        l.SetDataInteger("tipo", ETipoLinea.Formula)
                        CambiarEstiloFila(row_actual, "CustomStyle1")
                    Else
                        l.SetDataInteger("tipo", ETipoLinea.Normal)
                        CambiarEstiloFila(row_actual, "Normal")
                    End If

                    ' Reached only when every check passed; an Exit Select above leaves the
                    ' description unchanged and guardado False.
                    l.SetDataString(nombre_col, s)
                    guardado = True
                ' A numeric column is refused when the description fixes it. IGUAL, DOBLE, TRIPLE
                ' and A DEDUCIR lock all four columns, and DE locks all but ud. A formula locks
                ' each column whose variable it lacks: a for ud, b for longitud, c for anchura, d
                ' for altura.
                Case "ud", "longitud", "altura", "anchura"
                    Dim dec As Decimal
                    Dim ref As String = l.GetDataString("descripcion")

                    If ref.StartsWith("=") Then
                        Dim s As String = ref.Substring(1).TrimStart
                        If s.StartsWith("IGUAL") Or s.StartsWith("DOBLE") Or s.StartsWith("TRIPLE") Or s.StartsWith("A DEDUCIR") Then
                            MessageBox.Show("No puede modificar este campo en una referencia fija", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Select
                        ElseIf s.StartsWith("DE") Then
                            If nombre_col <> "ud" Then
                                MessageBox.Show("No puede modificar este campo en una referencia fija", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                        Else
                            If nombre_col = "ud" And Not s.Contains("a") Then
                                MessageBox.Show("No puede modificar este campo, la fórmula no contiene la variable 'a'", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                            If nombre_col = "longitud" And Not s.Contains("b") Then
                                MessageBox.Show("No puede modificar este campo, la fórmula no contiene la variable 'b'", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                            If nombre_col = "anchura" And Not s.Contains("c") Then
                                MessageBox.Show("No puede modificar este campo, la fórmula no contiene la variable 'c'", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                            If nombre_col = "altura" And Not s.Contains("d") Then
                                MessageBox.Show("No puede modificar este campo, la fórmula no contiene la variable 'd'", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                        End If
                    End If

                    ' TDec turns the typed text into a Decimal; ud is rounded to decDN decimals
                    ' and the three measures to decDD.
                    If nombre_col = "ud" Then
                        dec = RoundDec(TDec(valor), decDN)
                    Else
                        dec = RoundDec(TDec(valor), decDD)
                    End If

                    l.SetDataDecimal(nombre_col, dec)
                    guardado = True
            End Select

            ' When a value was saved and no certification is open the line is marked ACTUALIZADO;
            ' otherwise a saved line is stamped with the current certification number.
            If guardado And num_cert = 0 Then
                SetToolTip("Certificar")
                l.SetDataInteger("modificado", STATE.ACTUALIZADO)
            ElseIf guardado Then
                l.SetDataInteger("modificado", num_cert)
            End If

            ' The row is rebuilt from the stored line even when nothing was saved, so a refused
            ' value disappears from the grid.
            ActualizarLineaActiva()

            ActualizarTotal()
            FlexGrid.Focus()
        Catch ex As Exception
            ' Any exception is logged through AddLogReload with the form and method names, and the
            ' method ends without rethrowing.
            AddLogReload("frmGridC", "ActualizarCampo", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws row_actual from the stored line id_linea_actual. The row is cleared and zero numbers
    ''' are left blank, and parcial is recomputed with GetParcial and written back to the line. The
    ''' style depends on whether the description starts with = and whether parcial is non-zero:
    ''' CustomStyle3 for a formula with parcial, CustomStyle1 for one without, CustomStyle2 for a
    ''' plain line with parcial, Normal otherwise.
    ''' </summary>
    Public Sub ActualizarLineaActiva()
        Try
            Dim row_as_of_now As Integer = row_actual

            FlexGrid.Rows(row_as_of_now).Clear(ClearFlags.Content)

            ' A row with no stored line stays blank apart from idx 0 and the position row - 1.
            If id_linea_actual = 0 Then 'la línea es nueva no tiene idx
                FlexGrid.SetData(row_as_of_now, "idx", 0)
                FlexGrid.SetData(row_as_of_now, "posicion", row_as_of_now - 1)
                Exit Sub
            End If

            Dim l As clsLineaC = pmt.LineaC(id_linea_actual)

            FlexGrid.SetData(row_as_of_now, "idx", id_linea_actual)
            FlexGrid.SetData(row_as_of_now, "posicion", l.GetDataPosicion())

            Dim descripcion As String = l.GetDataString("descripcion")
            FlexGrid.SetData(row_as_of_now, "descripcion", descripcion)

            Dim decimal_value As Decimal

            decimal_value = l.GetDataDecimal("ud")
            If decimal_value <> 0 Then
                FlexGrid.SetData(row_as_of_now, "ud", decimal_value)
            End If

            decimal_value = l.GetDataDecimal("longitud")
            If decimal_value <> 0 Then
                FlexGrid.SetData(row_as_of_now, "longitud", decimal_value)
            End If

            decimal_value = l.GetDataDecimal("anchura")
            If decimal_value <> 0 Then
                FlexGrid.SetData(row_as_of_now, "anchura", decimal_value)
            End If

            decimal_value = l.GetDataDecimal("altura")
            If decimal_value <> 0 Then
                FlexGrid.SetData(row_as_of_now, "altura", decimal_value)
            End If

            ' parcial is written back to the line as well as shown, so the stored value follows
            ' the current dimensions.
            Dim parcial As Decimal = l.GetParcial()
            l.SetDataDecimal("parcial", parcial)
            If parcial <> 0 Then
                FlexGrid.SetData(row_as_of_now, "parcial", parcial)
            End If

            If descripcion.StartsWith("=") Then
                If parcial <> 0 Then
                    CambiarEstiloFila(row_actual, "CustomStyle3")
                Else
                    CambiarEstiloFila(row_actual, "CustomStyle1")
                End If
            Else
                If parcial <> 0 Then
                    CambiarEstiloFila(row_actual, "CustomStyle2")
                Else
                    CambiarEstiloFila(row_actual, "Normal")
                End If
            End If
        Catch ex As Exception
            AddLogReload("frmGridC", "ActualizarLineaActiva", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sums the partida's certification lines, stores the sum as cant_cert and shows it in the
    ''' header cell spanning rows 0 and 1 of the parcial column. For example, with decDS 2 a sum of
    ''' 12.5 shows 'Cantidad Cert.' and then 12.50 on a new line, in the current culture's number
    ''' format. frmGrid1 then redraws its active partida.
    ''' </summary>
    Public Sub ActualizarTotal()
        Try
            Dim cantidad_cert = partida_actual.LineasCertificacion.GetSuma()
            partida_actual.SetDataCantidad("cant_cert", cantidad_cert)

            Dim parcial_index As Integer = FlexGrid.Cols("parcial").Index
            Dim rango As CellRange = FlexGrid.GetCellRange(0, parcial_index, 1, parcial_index)
            rango.Data = "Cantidad Cert." + vbNewLine + Format(cantidad_cert, "N" & decDS)

            frmGrid1.ActualizarPartidaActiva()

            FlexGrid.Refresh()
        Catch ex As Exception
            AddLogReload("frmGridC", "ActualizarTotal", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a blank row at the current index, pushing the current row down, and resets
    ''' id_linea_actual to 0 so the next saved value creates a new line. The grid width is then
    ''' recomputed. With a vertical scroll bar, or when the grid height equals the last row's bottom
    ''' plus 3, the width becomes the last column's right edge plus 21. Otherwise it is the form
    ''' width minus 15 under windows_vista, or minus 5.
    ''' </summary>
    Private Sub AñadirRegistro()
        Try
            Dim current_row As Integer = FlexGrid.Row
            Dim current_col As Integer = FlexGrid.Col

            insertando_fila_vacia = True
            FlexGrid.Rows.Insert(current_row)
            insertando_fila_vacia = False
            id_linea_actual = 0

            ' Row and Col are set again after the insert so the cursor sits on the new blank row
            ' in the same column.
            FlexGrid.Row = current_row
            FlexGrid.Col = current_col

            FlexGrid.Refresh()

            FlexGrid.Rows(current_row).Clear(ClearFlags.Content)
            FlexGrid.SetData(current_row, "idx", 0)
            FlexGrid.SetData(current_row, "posicion", current_row - 1)

            If FlexGrid.ScrollBarsVisible = ScrollBars.Vertical Then
                FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
            Else
                If FlexGrid.Height = FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom + 3 Then
                    FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
                Else
                    If windows_vista Then
                        FlexGrid.Width = Me.Width - 15
                    Else
                        FlexGrid.Width = Me.Width - 5
                    End If
                End If
            End If
        Catch ex As Exception
            AddLogReload("frmGridC", "AñadirRegistro", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after a cell edit. Unchanged text stops here; otherwise an undo step is recorded unless
    ''' pegando_datos is set, and ActualizarCampo saves the displayed value.
    ''' </summary>
    Private Sub FlexGrid_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.AfterEdit
        Try
            Dim val As String = FlexGrid.GetDataDisplay(row_actual, col_actual)

            'si el valor actual el igual que el anterior, no ha habido cambios y no hay que actualizar.
            If val = texto_anterior Then
                Exit Sub
            End If

            FlexGrid.Cols("descripcion").TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            'los cambios en los registros de la tabla Memoria se deshacen con la ventana frmUndo
            If Not pegando_datos Then
                NuevoCambio("frmGridC")
            End If

            ActualizarCampo(FlexGrid.GetDataDisplay(row_actual, col_actual))
        Catch ex As Exception
            AddLogReload("frmGridC", "FlexGrid_AfterEdit", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Editing the last row first inserts a blank row at its index, so the edit goes into a new
    ''' line and the former last row stays below it.
    ''' </summary>
    Private Sub FlexGrid_BeforeEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.BeforeEdit
        Try
            If FlexGrid.Row = FlexGrid.Rows.Count - 1 Then
                AñadirRegistro()
            End If
        Catch ex As Exception
            AddLogReload("frmGridC", "FlexGrid_BeforeEdit", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A click opens the editor only when a single cell is selected and its column allows editing.
    ''' It also needs tmrEditOpen to be off, click_out to be false and no row selection to be under
    ''' way.
    ''' </summary>
    Private Sub FlexGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.Click
        Try
            If Not tmrEditOpen.Enabled And Not click_out Then
                'solo abre el editDropDown si se ha clicado sobre el
                'mismo elemento varias veces y las columnas son editables.
                If FlexGrid.Selection.r1 = FlexGrid.Selection.r2 And _
                    FlexGrid.Selection.c1 = FlexGrid.Selection.c2 Then
                    If FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
                        If Not seleccionando_filas Then
                            FlexGrid.StartEditing() 'solo abre editor si no está seleccionando filas
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddLogReload("frmGridC", "FlexGrid_Click", ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.DoubleClick
        Try
            If editando_celda Then
                ' The editor text is reset to texto_anterior before finishing, so AfterEdit sees
                ' no change and nothing is saved.
                FlexGrid.Editor.Text = (texto_anterior) 'restablece el valor antiguo (evita que se guarde el valor último introducido por error)
                FlexGrid.FinishEditing() 'el segundo click sale del modo edición
            End If
        Catch ex As Exception
            AddLogReload("frmGridC", "FlexGrid_DoubleClick", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On focus, the current row's idx and display text are captured for ActualizarCampo and
    ''' AfterEdit; rows 0 and 1, or a grid with at most two rows, give -1 instead. tmrEditOpen is
    ''' enabled in both cases, which keeps FlexGrid_Click from opening the editor while the timer
    ''' stays enabled.
    ''' </summary>
    Private Sub FlexGrid_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.GotFocus
        Try
            If row_actual > 1 And FlexGrid.Rows.Count > 2 Then
                id_linea_actual = FlexGrid.GetData(row_actual, "idx")
                texto_anterior = FlexGrid.GetDataDisplay(row_actual, col_actual)
            Else
                id_linea_actual = -1
            End If
            tmrEditOpen.Enabled = True
        Catch ex As Exception
            AddLogReload("frmGridC", "FlexGrid_GotFocus", ex.Message)
        End Try
    End Sub

End Class
