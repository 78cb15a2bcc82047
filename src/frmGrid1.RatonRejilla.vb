' Handles mouse, cursor and edit events of the main grid and adds editor helpers that prefill a
' cell from the row above. Hovering shows tooltips, either the cc legend on row 1 or percentages
' worked out from each row's imp_real, imp_tipo and imp_cert. RowColChange keeps row_actual,
' col_actual and texto_anterior current, swaps the highlight style and sends the selected line's
' code, text and notes to the status bar and the other open forms. StartEdit sets editando_celda,
' and CogerTextoSuperior and SiguienteCodigo check that flag after StartEditing to decide whether
' to fill the editor. Rows 0 and 1 are treated as headers and the last row as a blank entry row;
' data rows have posicion = row - 1.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports System.Drawing

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form
#Region ""

#End Region

    ''' <summary>
    ''' Builds at most one tooltip per hover. Each lookup sits in a Try with an empty Catch, so
    ''' missing data or a failed division, such as a zero imp_real, simply shows nothing.
    ''' </summary>
    Private Sub FlexGrid_MouseHoverCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.MouseHoverCell
        Dim columna As Integer
        Dim cadena As String
        Dim fila As Integer
        Dim imp_cert As Decimal
        Dim imp_real As Decimal
        Dim imp_tipo As Decimal
        Dim porcent As Decimal
        Dim clase_cifras As String

        ' No hover tooltips are shown while frmReportIP is open.
        If isOpen("frmReportIP") Then Exit Sub

        'El tooltip
        Me.ToolTip1.Hide(Me)

        fila = Me.FlexGrid.MouseRow

        'Posicion columna leyenda cc
        If fila > 0 And fila < 2 Then
            ' On header row 1 the grid's own cell labels are turned off so they don't overlap the
            ' legend tooltip. On every other row they are turned back on.
            Me.FlexGrid.ShowCellLabels = False
            columna = Me.FlexGrid.Cols("cc1").Index
            ' Covers four columns, from cc1 to cc1 + 3. For example, with cc1 at index 10, columns
            ' 10 to 13 show the legend.
            If Me.FlexGrid.MouseCol >= columna And Me.FlexGrid.MouseCol <= columna + 3 Then
                Try
                    ' The legend comes from the document's stored settings. An empty result, which
                    ' is also the default, means no tooltip.
                    cadena = pmt.GetOtrosDatos("conf_leyendaCC", "")
                    If cadena <> "" Then
                        Me.ToolTip1.Show(cadena, Me, Me.FlexGrid.Cols("cc1").Left, 100)
                    End If
                Catch ex As Exception
                End Try
            End If
        Else
            Me.FlexGrid.ShowCellLabels = True
        End If

        columna = Me.FlexGrid.Cols("posicion").Index
        If isTryUser And Me.FlexGrid.MouseCol = columna Then
            Try
                cadena = CStr(Me.FlexGrid.GetData(Me.FlexGrid.MouseRow, "hijo"))
                ' Shows the row's hijo value next to the posicion column, only when isTryUser is
                ' set. The vertical position is taken from the row offset by TopRow.
                Me.ToolTip1.Show(cadena, Me, Me.FlexGrid.Cols(columna).Left + 20, Me.FlexGrid.Rows(fila - Me.FlexGrid.TopRow).Top + 50)
            Catch ex As Exception
            End Try
        End If

        columna = Me.FlexGrid.Cols("textocorto").Index
        If isTryUser And Me.FlexGrid.MouseCol = columna Then
            Try

            Catch ex As Exception
            End Try
        End If

        columna = Me.FlexGrid.Cols("desv_tipo").Index
        If Me.FlexGrid.MouseCol = columna Then
            ' Only data rows qualify, so the two header rows and the trailing blank entry row are
            ' skipped.
            If fila > 1 And fila < Me.FlexGrid.Rows.Count - 1 Then
                Try
                    imp_real = Me.FlexGrid.GetData(fila, "imp_real")

                    ' The meaning of the percentage depends on a per-user setting. At the root
                    ' path "/" it defaults to "Presupuesto", and inside a chapter it defaults to
                    ' "Certificado".
                    If ruta_grid1 = "/" Then
                        clase_cifras = GetSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Presupuesto")
                    Else
                        clase_cifras = GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado")
                    End If

                    If clase_cifras = "Presupuesto" Then
                        ' This is the row's share of the whole budget. For example, imp_real 250
                        ' against a totalReal of 1000 gives 25.
                        porcent = 100 * imp_real / pmt.totalReal()
                    Else
                        imp_tipo = Me.FlexGrid.GetData(fila, "imp_tipo")
                        ' This is the deviation of the real amount from the standard one. For
                        ' example, imp_tipo 90 and imp_real 100 give 100 * (1 - 0.9) = 10.
                        porcent = 100 * (1 - imp_tipo / imp_real)
                    End If

                    porcent = RoundDec(porcent, 2)
                    cadena = porcent.ToString & " %"
                    Me.ToolTip1.Show(cadena, Me, Me.FlexGrid.Cols(columna).Left + 20, Me.FlexGrid.Rows(fila).Top + 50)
                Catch ex As Exception
                End Try
            End If
        Else
            columna = Me.FlexGrid.Cols("porcentaje").Index
            If Me.FlexGrid.MouseCol = columna Then
                Me.FlexGrid.ShowCellLabels = False
                If fila > 1 And fila < Me.FlexGrid.Rows.Count - 1 Then
                    Try
                        imp_real = Me.FlexGrid.GetData(fila, "imp_real")
                        imp_cert = Me.FlexGrid.GetData(fila, "imp_cert")
                        ' This is the share of the real amount already certified. For example,
                        ' imp_cert 30 of imp_real 120 gives 25.
                        porcent = 100 * imp_cert / imp_real
                        porcent = RoundDec(porcent, 2)
                        cadena = porcent.ToString & " %"
                        Me.ToolTip1.Show(cadena, Me, Me.FlexGrid.Cols(columna).Left + 20, Me.FlexGrid.Rows(fila).Top + 50)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Extends or shrinks the row selection while a drag is active, that is, while
    ''' seleccionando_filas is true. MouseUp clears that flag.
    ''' </summary>
    Private Sub FlexGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseMove
        Dim i As Integer
        Dim rangpos As CellRange

        If seleccionando_filas Then
            fila_add = Me.FlexGrid.MouseRow
            ' MouseRow is -1 when the pointer is outside the rows, so nothing changes.
            If fila_add = -1 Then Exit Sub
            If fila_add <> fila_sel Then
                ' Moving back onto a row that is already selected deselects the previous row,
                ' which shrinks the selection. Moving onto an unselected row adds it.
                If Me.FlexGrid.Rows(fila_add).Selected Then
                    Me.FlexGrid.Rows(fila_sel).Selected = False
                Else
                    Me.FlexGrid.Rows(fila_add).Selected = True
                End If
                fila_sel = fila_add
            End If

            ' Marks every row inside the grid's current Selection range as selected, so rows the
            ' pointer skipped over during a fast drag are not left out.
            For i = 0 To Me.FlexGrid.Rows.Count - 1
                rangpos = Me.FlexGrid.Selection
                If rangpos.ContainsRow(i) Then
                    Me.FlexGrid.Rows(i).Selected = True
                End If
            Next
        End If

    End Sub

    Private Sub FlexGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseUp
        Dim sForm As String
        Dim ex As Exception

        sForm = ""
        ' Ends any drag-selection that MouseMove was extending.
        Me.seleccionando_filas = False

        Try
            ' ActiveMdiChild can be Nothing, which makes reading Name throw, so the form name
            ' falls back to "".
            sForm = frmMain.ActiveMdiChild.Name
        Catch ex
            sForm = ""
        End Try

        If sForm <> "frmGrid1" Then Me.Focus()
        ' After the form takes focus, the text and notes windows get focus again if they are open,
        ' so they stay in front.
        If isOpen("frmLongText") Then frmLongText.Focus()
        If isOpen("frmNotes") Then frmNotes.Focus()

    End Sub

    Private Sub FlexGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.RowColChange
        Dim sCodigo As String
        Dim c As clsConcepto
        Dim id_concepto As Long
        Dim sNotas As String
        Dim pt As clsPartida
        Dim sResumen As String

        Try
            ' Exits while data is loading or a blank row is being inserted, so that programmatic
            ' cursor moves don't reload the side panels.
            If cargando_datos Or insertando_fila_vacia Then Exit Sub

            ' Header rows 0 and 1 never become the current line.
            If Me.row_actual < 2 Then
                Exit Sub
            End If

            ' Pushes the cursor back to the last column used, so it never rests on posicion or any
            ' column to its left.
            If Me.FlexGrid.Col <= Me.FlexGrid.Cols("posicion").Index Then Me.FlexGrid.Col = Me.col_actual

            cambio_capitulo = False

            ' A negative Row is undone by restoring the last valid row.
            If Me.FlexGrid.Row < 0 Then
                Me.FlexGrid.Row = row_actual
                Exit Sub
            End If

            ' The last row is the blank entry row. It has no line id and no previous text to
            ' compare with.
            If Me.FlexGrid.Row = Me.FlexGrid.Rows.Count - 1 Then
                Me.id_linea_actual = 0
                Me.texto_anterior = ""
                Exit Sub
            End If

            If Me.FlexGrid.Row <> row_actual Then

                'Quitar el formato a la linea anterior
                RestaurarEstilo(Me.row_actual)
                Me.fila_anterior = Me.row_actual
                ' Starts tmrNewRow after fila_anterior records the row being left.
                Me.tmrNewRow.Enabled = True

                'Cambio de nueva fila
                row_actual = Me.FlexGrid.Row

                'Poner el formato a la fila actual
                If Me.row_actual > 1 Then
                    AtenuarEstilo(Me.row_actual)
                End If

                If Me.row_actual > 1 And Me.FlexGrid.Rows.Count > 2 Then
                    ' The line id comes from the hidden idx column. It is -1 when the grid holds
                    ' no data rows.
                    Me.id_linea_actual = Me.FlexGrid.GetData(row_actual, "idx")
                Else
                    Me.id_linea_actual = -1
                End If

                ' A positive id loads the line (partida) and its child concept (hijo). From them
                ' it fills the status bar and the notes box, and it sets id_textolargo for the
                ' long-text window.
                If Me.id_linea_actual > 0 Then
                    pt = pmt.Partida(id_linea_actual)
                    id_concepto = Me.FlexGrid.GetData(row_actual, "hijo")
                    c = pmt.Concepto(id_concepto)
                    sCodigo = c.GetDataCodigo
                    sResumen = c.GetDataTextoLargo()
                    sNotas = pt.GetDataString("notas")
                    id_textolargo = id_concepto

                    frmAA.tbObservaciones.Text = sNotas
                    frmMain.ActualizarBarraEstado(sCodigo, sResumen)
                Else
                    id_textolargo = 0
                    frmMain.ActualizarBarraEstado("", "")
                    frmAA.tbObservaciones.Text = ""
                End If

                ' Each dependent window is refreshed only if it is open, so closed forms are never
                ' created just to be updated.
                If isOpen("frmLongText") Then frmLongText.CargarTexto()
                If isOpen("frmNotes") Then frmNotes.CargarTexto()
                frmAA.ActualizarAdjuntos("")

                If isOpen("frmGrid2") Then Me.ActualizarDescomposicion()
                If isOpen("frmGridM") Then Me.ActualizarLineasMedicion()
                If isOpen("frmGridC") Then Me.ActualizarLineasCertificacion()

                Me.FlexGrid.Focus()

            End If

            Me.col_actual = Me.FlexGrid.Col
            ' Stores the displayed text of the new cell before any editing begins.
            Me.texto_anterior = Me.FlexGrid.GetDataDisplay(row_actual, col_actual)
            Me.tmrEditOpen.Enabled = True
        Catch ex As Exception
            AddLog("frmGrid1.FlexGrid_RowColChange: " & ex.Message)
            MessageBox.Show("Error seleccionando la fila. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Starts by assuming the edit goes ahead and disables cut, copy and paste during it. Each
    ''' rejected case cancels the edit, sets editando_celda back to False and explains why.
    ''' </summary>
    Private Sub FlexGrid_StartEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles FlexGrid.StartEdit
        Dim strCodigo As String

        Me.editando_celda = True
        frmMain.mnuEditCut.Enabled = False
        frmMain.mnuEditCopy.Enabled = False
        frmMain.mnuEditPaste.Enabled = False
        strCodigo = Me.FlexGrid.GetDataDisplay(Me.FlexGrid.Row, FlexGrid.Cols("codigo").Index)

        ' Any column to the right of codigo needs a code on the row first.
        If Me.col_actual > FlexGrid.Cols("codigo").Index And strCodigo = "" Then
            e.Cancel = True
            Me.editando_celda = False
            Me.FlexGrid.FinishEditing()
            MessageBox.Show("Debe indicar primero un código.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' desv_tipo is never edited directly. It follows from the real measurement.
            If Me.col_actual = FlexGrid.Cols("desv_tipo").Index Then
                e.Cancel = True
                Me.editando_celda = False
                Me.FlexGrid.FinishEditing()
                MessageBox.Show("La desviación tipo no puede modificarse directamente, haga el cambio en la medición real.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ' In a price-base document the three quantity columns cant_tipo, cant_real and
                ' cant_cert are locked.
                If pmt.esBasePrecios Then
                    If Me.col_actual = FlexGrid.Cols("cant_tipo").Index Or Me.col_actual = FlexGrid.Cols("cant_real").Index Or Me.col_actual = FlexGrid.Cols("cant_cert").Index Then
                        e.Cancel = True
                        Me.editando_celda = False
                        Me.FlexGrid.FinishEditing()
                        MessageBox.Show("Al editar una base de precios no puede modificar las mediciones.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor prefilled with the value "above" the current cell, and it does nothing in
    ''' read-only columns.
    ''' </summary>
    Public Sub CogerTextoSuperior()
        Dim c As clsConcepto
        Dim fil As Integer
        Dim hijo As Long
        Dim posicion As Integer
        Dim cadena As String

        If Me.FlexGrid.Cols(Me.FlexGrid.Col).AllowEditing = False Then Exit Sub

        posicion = Me.FlexGrid.GetData(Me.FlexGrid.Row, "posicion")

        ' A row with posicion 0 takes its value from Rows.Count - 2, the last data row above the
        ' blank entry row.
        If posicion = 0 Then
            fil = Me.FlexGrid.Rows.Count - 2
            cadena = Me.FlexGrid.GetDataDisplay(fil, Me.FlexGrid.Col)

        ElseIf posicion = 1 And ruta_grid1 <> "/" Then
            hijo = GetLastNode(ruta_grid1)
            c = pmt.Concepto(hijo)
            If col_actual = Me.FlexGrid.Cols("codigo").Index Then
                cadena = c.GetDataCodigo
            ElseIf col_actual = Me.FlexGrid.Cols("ud").Index Then
                cadena = c.GetDataUnidades
            ElseIf col_actual = Me.FlexGrid.Cols("textocorto").Index Then
                cadena = c.GetDataTextoCorto
            ElseIf col_actual = Me.FlexGrid.Cols("resumen").Index Then
                cadena = c.GetDataString("resumen")
            Else
                cadena = ""
            End If

        ElseIf posicion > 1 Then
            cadena = Me.FlexGrid.GetDataDisplay(Me.FlexGrid.Row - 1, Me.FlexGrid.Col)
        Else
            cadena = ""
        End If

        ' The editor is filled only if StartEdit did not cancel, which it signals through
        ' editando_celda.
        Me.FlexGrid.StartEditing()
        If editando_celda Then
            Me.FlexGrid.Editor.Text = cadena
            ' Moves the caret to the end of the inserted text.
            SendKeys.Send("{End}")
        End If
    End Sub

    ''' <summary>
    ''' Proposes the next code after the one "above", taken the same way as in CogerTextoSuperior.
    ''' It gives up silently when no next value can be formed.
    ''' </summary>
    Public Sub SiguienteCodigo()
        Dim c As clsConcepto
        Dim n_capi As Integer
        Dim hijo As Long
        Dim cadena As String
        Dim sCod As String
        Dim posicion As Integer
        Dim carac As String
        Dim valor As String
        Dim num As Integer

        If col_actual <> FlexGrid.Cols("codigo").Index Then
            MessageBox.Show("Situese primero en la columna Código", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If Me.FlexGrid.Cols(Me.FlexGrid.Col).AllowEditing = False Then Exit Sub

        posicion = Me.FlexGrid.GetData(Me.FlexGrid.Row, "posicion")
        If posicion = 0 Then
            n_capi = Me.FlexGrid.Rows.Count - 2
            carac = Me.FlexGrid.GetDataDisplay(n_capi, Me.FlexGrid.Col)
        ElseIf posicion = 1 And ruta_grid1 <> "/" Then
            hijo = GetLastNode(ruta_grid1)
            c = pmt.Concepto(hijo)
            valor = c.GetDataCodigo
            ' A dotted parent code gets a ".00" level added, so the first child becomes, for
            ' example, "03.1" then "03.1.00" and finally "03.1.01".
            If valor.Contains(".") Then
                carac = valor & ".00"
            Else
                carac = valor
            End If
        ElseIf posicion > 1 Then
            carac = Me.FlexGrid.GetDataDisplay(Me.FlexGrid.Row - 1, Me.FlexGrid.Col)
        Else
            Exit Sub
        End If

        If carac = "" Then Exit Sub

        ' For a dotted code only the last segment is increased, and it keeps its width. "01.02.07"
        ' becomes "01.02.08". A segment that overflows grows longer, so "2.99" becomes "2.100".
        If carac.Contains(".") Then
            cadena = carac
            sCod = ""
            While cadena.Contains(".")
                sCod = sCod & cadena.Substring(0, cadena.IndexOf(".") + 1)
                cadena = cadena.Substring(cadena.IndexOf(".") + 1)
            End While
            If cadena = "" Then Exit Sub
            If Not IsNumeric(cadena) Then Exit Sub
            sCod = sCod & ((CInt(cadena) + 1).ToString).PadLeft(cadena.Length, "0"c)
        Else
            If posicion = 1 Then
                ' Under a plain parent code, a one-character code or the line view adds "01" ("3"
                ' gives "301"). Otherwise "A" is added ("03" gives "03A").
                If carac.Length = 1 Or Me.vista_partidas Then
                    sCod = carac & "01"
                Else
                    sCod = carac & "A"
                End If
            Else
                valor = carac(carac.Length - 1)
                If IsNumeric(valor) Then
                    If carac.Length > 1 Then
                        cadena = carac(carac.Length - 2)
                        If IsNumeric(cadena) Then
                            ' When the code ends in two digits, those two are increased as a
                            ' number: "A12" gives "A13". Reaching 99 stops, and so does a final
                            ' "9" after a non-digit or a single-digit code.
                            num = CInt(cadena & valor)
                            If num = 99 Then Exit Sub
                            num = num + 1
                            sCod = carac.Substring(0, carac.Length - 2) & (num.ToString).PadLeft(2, "0"c)
                        Else
                            If valor = "9" Then Exit Sub
                            valor = Chr(Asc(valor) + 1)
                            sCod = carac.Substring(0, carac.Length - 1) & valor
                        End If
                    Else
                        Exit Sub
                    End If
                Else
                    ' A final letter is moved up by one character code, so "C" gives "D".
                    valor = Chr(Asc(valor) + 1)
                    sCod = carac.Substring(0, carac.Length - 1) & valor
                End If
            End If
        End If

        Me.FlexGrid.StartEditing()
        If editando_celda Then
            Me.FlexGrid.Editor.Text = sCod
            SendKeys.Send("{End}")
        End If
    End Sub

    ''' <summary>
    ''' Resets cambio_capitulo. The timer turns itself off on the first tick, so it fires once per
    ''' enable.
    ''' </summary>
    Private Sub tmrChangeCap_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrChangeCap.Tick
        Me.tmrChangeCap.Enabled = False
        cambio_capitulo = False
    End Sub

    ''' <summary>
    ''' Inserts a line at the current row of the open decomposition. It uses concept 0 at the root
    ''' "/" and otherwise the last node of ruta_grid1.
    ''' </summary>
    Public Sub InsertarRegistro()
        Dim c As clsConcepto
        Dim fila As Integer
        Dim id_concepto As Long
        Dim i As Integer

        If ruta_grid1 = "/" Then
            id_concepto = 0
        Else
            id_concepto = GetLastNode(ruta_grid1)
        End If

        c = pmt.Concepto(id_concepto)
        fila = Me.FlexGrid.Row

        DeseleccionarFilas()
        With pmt
            ' Saves pending Descomposiciones changes and records an undo step before shifting
            ' positions. Positions from fila - 1, the current row's posicion, move up by one, and
            ' the dataset is then cleared.
            .UpdateDataSet("Descomposiciones")
            NuevoCambio("frmGrid1")
            c.Descomposicion.IncrementarPosiciones(fila - 1)
            .ClearDataSet("Descomposiciones")
        End With

        RestaurarEstilo(fila)
        AñadirRegistro()

        ' Renumbers the grid so that row i shows posicion i - 1, for example row 5 shows 4. It
        ' stops before the trailing blank row.
        For i = fila To Me.FlexGrid.Rows.Count - 2
            Me.FlexGrid.SetData(i, "posicion", i - 1)
        Next

        AtenuarEstilo(fila)
        If isOpen("frmGrid2") Then ActualizarDescomposicion()
        If isOpen("frmGridM") Then ActualizarLineasMedicion()
        If isOpen("frmGridC") Then ActualizarLineasCertificacion()
        Me.FlexGrid.Refresh()
        Me.FlexGrid.Focus()

    End Sub

End Class
