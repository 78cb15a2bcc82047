' Turns edits in a grid of measurement lines into changes to line objects and to the running total
' of the current budget item. Grid events set the shared state first: row_actual, col_actual,
' id_linea_actual and texto_anterior. FlexGrid_AfterEdit then passes the edited text to
' ActualizarCampo, which creates the line when the row has id 0 and writes the value or formula
' into the line. Next, ActualizarLineaActiva redraws that row from the stored line. Finally,
' ActualizarTotal recomputes the item's sum, refreshes the header cell and asks frmGrid1 to update
' the item row.
Imports System.Data.OleDb
Partial Public Class frmGridM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While this timer is enabled, FlexGrid_Click returns without opening the editor.
    ''' </summary>
    Friend WithEvents tmrEditOpen As System.Windows.Forms.Timer

#Region "VARIABLES"
    ''' <summary>
    ''' 0 marks a grid row with no stored line yet, so the next ActualizarCampo creates one.
    ''' FlexGrid_GotFocus sets -1 when the focused row is in the header area or the grid has at most
    ''' two rows.
    ''' </summary>
    Dim id_linea_actual As Long 'linea que se esta editando
    ''' <summary>
    ''' row_actual and col_actual address the cell being edited. texto_anterior is that cell's
    ''' display text, captured on focus, so unchanged edits can be skipped.
    ''' </summary>
    Dim row_actual As Integer, col_actual As Integer, texto_anterior As String
    ''' <summary>
    ''' seleccionando_filas blocks click-to-edit, editando_celda lets a double click revert the
    ''' editor, and click_out is set on focus and makes FlexGrid_Click return early.
    ''' </summary>
    Dim seleccionando_filas As Boolean, editando_celda As Boolean, click_out As Boolean
    ''' <summary>
    ''' insertando_fila_vacia is True only while AñadirRegistro inserts a row. pegando_datos stops
    ''' FlexGrid_AfterEdit from calling NuevoCambio.
    ''' </summary>
    Dim insertando_fila_vacia As Boolean, pegando_datos As Boolean
#End Region

#Region "FUNCIONES"

    ''' <summary>
    ''' Writes valor into the field named by column col_actual of line id_linea_actual, then
    ''' refreshes the row and the total. A rejected formula or value leaves the Select early, so
    ''' nothing is written, but the refresh still runs. Exceptions are logged through AddLogReload.
    ''' </summary>
    Public Sub ActualizarCampo(ByVal valor As String)
        Try
            ' Repeats the unchanged-text check so that callers other than FlexGrid_AfterEdit also
            ' skip no-op writes.
            If valor = texto_anterior Then Return

            ' CONTROL DE VERSION DE ESTUDIANTES
            If version_estudiantes Then
                Dim sql_count As String = "SELECT COUNT(*) AS total " & _
                                          "FROM LineasMedicion"
                Dim com_count As New OleDbCommand(sql_count, PMT.cnn)
                ' Counts all rows of the LineasMedicion table, not only this item's. Above 80 the
                ' edit is dropped and the row is redrawn from stored data, without updating the
                ' total.
                If CInt(com_count.ExecuteScalar) > 80 Then
                    MessageBox.Show("Ha llegado al número máximo de líneas de medición para la versión demostrativa." & vbCrLf & _
                                    "Si desea adquirir la versión completa seleccione la opción correspondiente" & vbCrLf & _
                                    "en el menú Ayuda o visite nuestra página web.", _
                                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ActualizarLineaActiva()
                    FlexGrid.Focus()
                    Exit Sub
                End If
            End If

            Dim idx_partida As Long = partida_actual.idx
            ' Re-fetches the item by its index so that later reads of LineasMedicion use the
            ' object PMT currently holds.
            partida_actual = PMT.Partida(idx_partida)

            ' si cambia el campo 'descripcion' de una nueva linea... crear linea vacia en la partida
            If id_linea_actual = 0 Then

                idx_partida = partida_actual.idx

                ' CONTROL DE VERSION DE ESTUDIANTES
                If version_estudiantes Then
                    ' This per-item limit is checked only when a new line would be created; edits
                    ' to existing lines pass.
                    If partida_actual.LineasMedicion.numeroLineas > 10 Then
                        MessageBox.Show("En la versión demostrativa no se pueden sobrepasar las " & 10 & " líneas de medición.", _
                                        "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ActualizarLineaActiva()
                        FlexGrid.Focus()
                        Exit Sub
                    End If
                End If

                ' Position row_actual - 1 uses the same offset as the 'posicion' value given to
                ' blank rows. The new idx is stored in the row so a later focus reloads it.
                id_linea_actual = PMT.CrearNuevaLineaM(idx_partida, row_actual - 1)
                FlexGrid.SetData(row_actual, "idx", id_linea_actual)
            End If

            Dim linea_actual As clsLineaM = PMT.LineaM(id_linea_actual)
            ' The column Name selects the field, and column names double as the line's field keys.
            Dim campo_actual As String = FlexGrid.Cols(col_actual).Name

            Select Case campo_actual
                Case "descripcion"
                    ' Commas and apostrophes become decimal points and |, \ and ~ are removed. For
                    ' example, "=2,5*b" becomes "=2.5*b".
                    Dim formula As String = valor.Replace(",", ".").Replace("'", ".")
                    formula = formula.Replace("|", "").Replace("\", "").Replace("~", "")

                    If formula Is Nothing Then formula = ""

                    'PRIMERO CHECKEAR SI ES FORMULA O TEXTO LIBRE
                    If formula.StartsWith("=") Then
                        formula = DarFormatoFormula(formula)
                        '-----------------------------------------------------
                        'extraer codigo formula
                        Dim codigo_formula As String = formula.Substring(1).TrimStart
                        Dim es_comando_formula As Boolean = False
                        Dim ud_fijo As Decimal = 0

                        ' Keywords are matched case-insensitively and rewritten in upper case
                        ' after "= ". For example, "=doble <X>" becomes "= DOBLE <X>", with
                        ' codigo_formula "<X>" and ud_fijo 2. IGUAL, DOBLE, TRIPLE and A DEDUCIR
                        ' set ud to 1, 2, 3 and -1. DE keeps ud_fijo 0, so ud stays editable.
                        If codigo_formula.ToUpper.StartsWith("IGUAL") Then
                            codigo_formula = codigo_formula.Substring(5).TrimStart
                            formula = "= IGUAL " & codigo_formula
                            es_comando_formula = True
                            ud_fijo = 1
                        ElseIf codigo_formula.ToUpper.StartsWith("DOBLE") Then
                            codigo_formula = codigo_formula.Substring(5).TrimStart
                            formula = "= DOBLE " & codigo_formula
                            es_comando_formula = True
                            ud_fijo = 2
                        ElseIf codigo_formula.ToUpper.StartsWith("TRIPLE") Then
                            codigo_formula = codigo_formula.Substring(6).TrimStart
                            formula = "= TRIPLE " & codigo_formula
                            es_comando_formula = True
                            ud_fijo = 3
                        ElseIf codigo_formula.ToUpper.StartsWith("A DEDUCIR") Then
                            codigo_formula = codigo_formula.Substring(9).TrimStart
                            formula = "= A DEDUCIR " & codigo_formula
                            es_comando_formula = True
                            ud_fijo = -1
                        ElseIf codigo_formula.ToUpper.StartsWith("DE") Then
                            codigo_formula = codigo_formula.Substring(2).TrimStart
                            formula = "= DE " & codigo_formula
                            es_comando_formula = True
                        Else
                            ' Text with no keyword is treated as an algebraic expression, and only
                            ' its prefix is normalized to "= ".
                            formula = "= " & codigo_formula
                        End If

                        '-----------------------------------------------------
                        If es_comando_formula Then
                            ' Angle-bracket references are upper-cased, then rejected if they loop
                            ' back to the current child concept's code or can resolve to more than
                            ' one value. Either rejection leaves the line unchanged.
                            If codigo_formula.Contains("<") Then
                                formula = CapitalizarCodigos(formula)
                                Dim codigo_concepto As String = concepto_hijo.GetDataCodigo ' para controlar referencia ciclica
                                If contieneReferenciaCiclica(codigo_formula, codigo_concepto, "REAL") Then
                                    MessageBox.Show("La referencia introducida no es válida (por ser cíclica)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Select
                                End If
                                If tieneVariasReferenciasPosibles(codigo_formula) Then
                                    MessageBox.Show("La referencia introducida no es válida (por tener varios valores posibles)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Select
                                End If
                            End If
                            ' The referenced value is rounded to decDS decimals.
                            Dim resultado As Decimal = RoundDec(EvaluarExpresionAlgebraica(codigo_formula, "REAL"), decDS)
                            ' error_en_expresion is set by EvaluarExpresionAlgebraica, so it must
                            ' be read right after that call.
                            If error_en_expresion Then
                                MessageBox.Show("La expresión es incorrecta, utilice el siguiente formato:" & vbCrLf & _
                                                "=[IGUAL|DOBLE|TRIPLE|A DEDUCIR|DE] <codigo_referencia>" & vbCrLf & _
                                                "(p.e. '= DOBLE <D02EP250>')", _
                                                "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                            If ud_fijo <> 0 Then linea_actual.SetDataDecimal("ud", ud_fijo)
                            linea_actual.SetDataDecimal("anchura", 0)
                            linea_actual.SetDataDecimal("altura", 0)
                            ' A reference line keeps its value only in longitud; anchura and
                            ' altura are zeroed.
                            linea_actual.SetDataDecimal("longitud", resultado)
                        Else
                            Dim formula_aux As String = codigo_formula
                            ' For validation, each of a, b, c, d and p is replaced by " 1 ". For
                            ' example, "a*b+p" becomes " 1 * 1 + 1 ", which evaluates to 3; here
                            ' evaluation serves to detect syntax errors through
                            ' error_en_expresion.
                            formula_aux = formula_aux.Replace("a", " 1 ").Replace("b", " 1 ").Replace("c", " 1 ").Replace("d", " 1 ").Replace("p", " 1 ")
                            formula_aux = formula_aux.Replace(",", ".")
                            If codigo_formula.Contains("<") Then
                                formula = CapitalizarCodigos(formula)
                                Dim codigo_concepto As String = concepto_hijo.GetDataCodigo ' para controlar referencia ciclica
                                ' The cyclic and ambiguity checks read formula_aux, the text after
                                ' the variable substitution.
                                If contieneReferenciaCiclica(formula_aux, codigo_concepto, "REAL") Then
                                    MessageBox.Show("La referencia introducida no es válida (por ser cíclica)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Select
                                End If
                                If tieneVariasReferenciasPosibles(formula_aux) Then
                                    MessageBox.Show("La referencia introducida no es válida (por tener varios valores posibles)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Select
                                End If
                            End If
                            Dim resultado As Decimal = EvaluarExpresionAlgebraica(formula_aux, "REAL")
                            If error_en_expresion Then
                                MessageBox.Show("La expresión algebraica no es válida" & vbCrLf & _
                                                      ControlChars.Tab & " operadores permitidos: ( ) + - * / ^" & vbCrLf & _
                                                      ControlChars.Tab & " variables permitidas: a(ud), b(longitud), c(anchura) d(altura)" & vbCrLf & _
                                                      ControlChars.Tab & " constantes permitidas: p(PI=3.1415926)", _
                                                      "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                            ' A measurement whose variable letter is absent is zeroed. For
                            ' example, "=a*b" clears anchura and altura but keeps ud and longitud.
                            If Not codigo_formula.Contains("a") Then linea_actual.SetDataDecimal("ud", 0)
                            If Not codigo_formula.Contains("b") Then linea_actual.SetDataDecimal("longitud", 0)
                            If Not codigo_formula.Contains("c") Then linea_actual.SetDataDecimal("anchura", 0)
                            If Not codigo_formula.Contains("d") Then linea_actual.SetDataDecimal("altura", 0)
                        End If
                        linea_actual.SetDataInteger("tipo", ETipoLinea.Formula)
                    Else
                        linea_actual.SetDataInteger("tipo", ETipoLinea.Normal)
                    End If

                    ' Runs only when no check above left the Select, and stores the normalized
                    ' text, keyword rewrites included.
                    linea_actual.SetDataString(campo_actual, formula)
                ' Whether a numeric field may change depends on the formula stored in the line's
                ' descripcion.
                Case "ud", "longitud", "altura", "anchura"
                    ' (20081231) cambio del tema decimales ud, resto
                    Dim resultado As Decimal
                    Dim formula As String
                    formula = linea_actual.GetDataString("descripcion")
                    If formula.StartsWith("=") Then
                        'extraer codigo formula
                        Dim codigo_formula As String = formula.Substring(1).TrimStart
                        ' These prefix tests are case-sensitive, which matches the upper-case form
                        ' written by the descripcion branch. Fixed references lock all four
                        ' fields, while DE lets only ud change.
                        If codigo_formula.StartsWith("IGUAL") Or codigo_formula.StartsWith("DOBLE") Or codigo_formula.StartsWith("TRIPLE") Or codigo_formula.StartsWith("A DEDUCIR") Then
                            MessageBox.Show("No puede modificar este campo en una referencia fija", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Select
                        End If
                        If codigo_formula.StartsWith("DE") Then
                            If campo_actual <> "ud" Then
                                MessageBox.Show("No puede modificar este campo en una referencia fija", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                        Else
                            ' In an algebraic formula, a field is editable only if its variable
                            ' appears, mirroring the zeroing done when the formula was entered.
                            If campo_actual = "ud" And Not codigo_formula.Contains("a") Then
                                MessageBox.Show("No puede modificar este campo, la fórmula no contiene la variable 'a'", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                            If campo_actual = "longitud" And Not codigo_formula.Contains("b") Then
                                MessageBox.Show("No puede modificar este campo, la fórmula no contiene la variable 'b'", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                            If campo_actual = "anchura" And Not codigo_formula.Contains("c") Then
                                MessageBox.Show("No puede modificar este campo, la fórmula no contiene la variable 'c'", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                            If campo_actual = "altura" And Not codigo_formula.Contains("d") Then
                                MessageBox.Show("No puede modificar este campo, la fórmula no contiene la variable 'd'", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                        End If
                    End If
                    ' TDec converts the typed text. ud is rounded to decDN decimals and the
                    ' dimensions to decDD.
                    If campo_actual = "ud" Then
                        resultado = RoundDec(TDec(valor), decDN)
                    Else
                        resultado = RoundDec(TDec(valor), decDD)
                    End If
                    linea_actual.SetDataDecimal(campo_actual, resultado)
            End Select

            ' Runs after every outcome of the Select, so a rejected value is replaced in the grid
            ' by the stored one.
            ActualizarLineaActiva()
            ActualizarTotal()
            FlexGrid.Focus()

        Catch ex As Exception
            AddLogReload("frmGridM", "ActualizarCampo", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds grid row row_actual from the stored line. The row is cleared first because only
    ''' non-zero values are written back, so zero fields show as empty cells.
    ''' </summary>
    Public Sub ActualizarLineaActiva()
        Try
            Dim r As Integer = row_actual
            FlexGrid.Rows(r).Clear(C1.Win.C1FlexGrid.ClearFlags.Content)
            If id_linea_actual = 0 Then
                ' la linea actual esta sin rellenar
                FlexGrid.SetData(r, "idx", 0)
                ' A blank row gets idx 0 and the row-minus-one position, as in AñadirRegistro.
                FlexGrid.SetData(r, "posicion", r - 1)
            Else
                Dim resultado As Decimal
                Dim linea_actual As clsLineaM = PMT.LineaM(id_linea_actual)
                FlexGrid.SetData(r, "idx", id_linea_actual)
                FlexGrid.SetData(r, "posicion", linea_actual.GetDataInteger("posicion"))

                Dim formula As String = linea_actual.GetDataString("descripcion")
                FlexGrid.SetData(r, "descripcion", formula)

                resultado = linea_actual.GetDataDecimal("ud")
                If resultado <> 0 Then FlexGrid.SetData(r, "ud", resultado)

                ' Sets the longitud column format to decDD decimals on every redraw.
                FlexGrid.Cols("longitud").Format = "N" & decDD
                resultado = linea_actual.GetDataDecimal("longitud")
                If resultado <> 0 Then FlexGrid.SetData(r, "longitud", resultado)

                resultado = linea_actual.GetDataDecimal("anchura")
                If resultado <> 0 Then FlexGrid.SetData(r, "anchura", resultado)

                resultado = linea_actual.GetDataDecimal("altura")
                If resultado <> 0 Then FlexGrid.SetData(r, "altura", resultado)

                resultado = linea_actual.GetParcial
                If resultado <> 0 Then FlexGrid.SetData(r, "parcial", resultado)
                ' The computed partial is written back into the line's "parcial" field, so the
                ' stored value matches what the row shows.
                linea_actual.SetDataDecimal("parcial", resultado)

                ' Formula rows get CustomStyle1, text rows whose partial is zero get CustomStyle2,
                ' and all others get CustomStyle3.
                If formula.StartsWith("=") Then
                    CambiarEstiloFila(r, "CustomStyle1")
                ElseIf resultado = 0 And formula <> "" Then
                    CambiarEstiloFila(r, "CustomStyle2")
                Else
                    CambiarEstiloFila(r, "CustomStyle3")
                End If

            End If


        Catch ex As Exception
            AddLogReload("frmGridM", "ActualizarLineaActiva", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sums the current item's lines, stores the sum as the item's cant_real, shows it in the
    ''' parcial header, and then asks frmGrid1 to refresh the item's price.
    ''' </summary>
    Public Sub ActualizarTotal()
        Try
            Dim cant_real As Decimal = partida_actual.LineasMedicion.GetSuma
            partida_actual.SetDataCantidad("cant_real", cant_real)

            Dim col As Integer = FlexGrid.Cols("parcial").Index
            ' The range spans header rows 0 and 1 of the parcial column; the text shows a label
            ' and the total with decDS decimals.
            Dim rango As C1.Win.C1FlexGrid.CellRange = FlexGrid.GetCellRange(0, col, 1, col)
            rango.Data = "Medición Real" & vbCrLf & Format(cant_real, "N" & decDS)

            ' actualizar precio total de la partida
            frmGrid1.ActualizarPartidaActiva()

            FlexGrid.Refresh()

        Catch ex As Exception
            AddLogReload("frmGridM", "ActualizarTotal", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Called from BeforeEdit when the last grid row is edited. Inserting at the current index
    ''' pushes the existing last row down, so the edit goes into a fresh row and a row stays below
    ''' it.
    ''' </summary>
    Private Sub AñadirRegistro()
        Try
            Dim r As Integer = FlexGrid.Row
            Dim c As Integer = FlexGrid.Col

            insertando_fila_vacia = True
            FlexGrid.Rows.Insert(r)
            insertando_fila_vacia = False

            ' id 0 makes the next ActualizarCampo create the stored line for this row.
            id_linea_actual = 0
            FlexGrid.Row = r
            FlexGrid.Col = c
            FlexGrid.Refresh()

            FlexGrid.Rows(r).Clear(C1.Win.C1FlexGrid.ClearFlags.Content)
            FlexGrid.SetData(r, "idx", 0)
            FlexGrid.SetData(r, "posicion", r - 1)

            ' The width is the last column's right edge plus 21 when a vertical scrollbar shows or
            ' the height exactly fits the rows. Otherwise it is the form width minus 15 when
            ' windows_vista is set, and minus 5 when not.
            If FlexGrid.ScrollBarsVisible = ScrollBars.Vertical Then
                FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
            ElseIf FlexGrid.Height = FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom + 3 Then
                FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
            ElseIf windows_vista Then
                FlexGrid.Width = Me.Width - 15
            Else
                FlexGrid.Width = Me.Width - 5
            End If

        Catch ex As Exception
            AddLogReload("frmGridM", "AñadirRegistro", ex.Message)
        End Try
    End Sub

#End Region

#Region "FLEXGRID"

    ''' <summary>
    ''' Reads the edited cell's display text, stops if it equals texto_anterior, records a change
    ''' unless data is being pasted, and hands the text to ActualizarCampo.
    ''' </summary>
    Private Sub FlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.AfterEdit
        Try
            Dim valor As String = FlexGrid.GetDataDisplay(row_actual, col_actual)

            If valor = texto_anterior Then Exit Sub 'no se ha modificado el valor

            ' The descripcion column is re-aligned left-center after every edit that changed the
            ' text.
            FlexGrid.Cols("descripcion").TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            If Not pegando_datos Then NuevoCambio("frmGridM")
            ActualizarCampo(FlexGrid.GetDataDisplay(row_actual, col_actual))

        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_AfterEdit", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Editing the last grid row first inserts a blank row through AñadirRegistro, so
    ''' id_linea_actual is 0 for this edit.
    ''' </summary>
    Private Sub FlexGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.BeforeEdit
        Try
            If FlexGrid.Row = FlexGrid.Rows.Count - 1 Then AñadirRegistro()
        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_BeforeEdit", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the editor only when the timer is off, click_out is not set, a single cell is
    ''' selected, its column allows editing, and rows are not being selected.
    ''' </summary>
    Private Sub FlexGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.Click
        Try
            If tmrEditOpen.Enabled Then Exit Sub
            If click_out Then Exit Sub
            If FlexGrid.Selection.r1 = FlexGrid.Selection.r2 And FlexGrid.Selection.c1 = FlexGrid.Selection.c2 Then
                If FlexGrid.Cols(FlexGrid.Col).AllowEditing Then
                    If Not seleccionando_filas Then FlexGrid.StartEditing()
                End If
            End If
        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' During an edit, a double click restores texto_anterior into the editor and finishes the
    ''' edit, so AfterEdit sees unchanged text and returns.
    ''' </summary>
    Private Sub FlexGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.DoubleClick
        Try
            If Not editando_celda Then Exit Sub
            FlexGrid.Editor.Text = texto_anterior
            FlexGrid.FinishEditing()
        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_DoubleClick", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the row's stored idx and the cell's current text when focus arrives. Rows 0 and 1, or
    ''' a grid with at most two rows, get -1 instead and keep the previous texto_anterior.
    ''' </summary>
    Private Sub FlexGrid_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.GotFocus
        Try
            click_out = True

            If row_actual > 1 And FlexGrid.Rows.Count > 2 Then
                id_linea_actual = FlexGrid.GetData(row_actual, "idx")
                texto_anterior = FlexGrid.GetDataDisplay(row_actual, col_actual)
            Else
                id_linea_actual = -1
            End If

        Catch ex As Exception
            AddLogReload("frmGridM", "FlexGrid_GotFocus", ex.Message)
        End Try
    End Sub

#End Region

End Class
