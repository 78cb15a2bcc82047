Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On load the grid is formatted first and then filled, so ActualizarVista can replace the
    ''' Descripción and Importe captions that InicializarFormatoRejilla just set with the parent's
    ''' code, text and price.
    ''' </summary>
    Private Sub frmGrid2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            InicializarFormatoRejilla()
            ' Row 2 is the first row below the two headers. Column 0 is always moved to codigo by
            ' the column check near the end of ActualizarVista.
            ActualizarVista(2, 0)
        Catch ex As Exception
            AddLog("frmGrid2.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btSubir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSubir.Click
        SubirNivel()
    End Sub

    ''' <summary>
    ''' Fills the grid with the decomposition of the concept at the end of ruta_grid2. Each line sits
    ''' on row posicion + 1 below the two header rows; the last row stays blank for a new line.
    ''' </summary>
    Public Sub ActualizarVista(ByVal fila As Integer, Optional ByVal columna As Integer = 0)
        Try
            ' The parent is the last node of ruta_grid2. A zero or negative id leaves the grid
            ' exactly as it was.
            Dim id_padre As Long = CLng(GetLastNode(ruta_grid2))
            If id_padre <= 0 Then Exit Sub
            Dim padre As clsConcepto = pmt.Concepto(id_padre)
            Dim desc As clsDescomposicion = padre.Descomposicion
            Me.Text = " Descomposición de " & pmt.ShowTextRoute(ruta_grid2)
            AñadirNodoGoto(id_padre)

            Dim c As Integer = FlexGrid.Cols("textocorto").Index
            ' The range covers both header rows of the column, so the two-line caption fills the
            ' merged header cell.
            FlexGrid.GetCellRange(0, c, 1, c).Data = "Descripción" & vbCrLf & padre.GetDataCodigo & " " & padre.GetDataTextoCorto
            c = FlexGrid.Cols("imp_real").Index
            FlexGrid.GetCellRange(0, c, 1, c).Data = "Importe" & vbCrLf & Format(padre.GetDataPrecio, "N" & decDI)

            ' cargando_datos stays True for the whole fill. The Catch also resets it, so a failed
            ' fill does not leave it set.
            cargando_datos = True
            ' Cutting back to the two header rows throws away every old data row before the
            ' rebuild.
            FlexGrid.Rows.Count = 2
            Dim num_hijos As Integer = desc.numeroHijos
            Dim ultima_pos As Integer = 0
            Dim ultima_visible As Integer = 0
            ' ultima_pos is the posicion of the view's last entry. With no children it stays 0.
            If num_hijos > 0 Then ultima_pos = CInt(desc.data_view(num_hijos - 1).Item("posicion"))
            If rellenar_vacios Then
                FlexGrid.Rows.Count = 3
                ' Blank rows are added one at a time until the last row's bottom edge is within 5
                ' pixels of the grid's height.
                While FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom < FlexGrid.Height - 5
                    FlexGrid.Rows.Count += 1
                End While
                ultima_visible = FlexGrid.Rows.Count - 5
            End If
            ' Example: ultima_pos 4, fila 2 and ultima_visible 0 give Max(0, 4, 1) + 3 = 7 rows.
            ' Positions 1 to 4 go on rows 2 to 5, and row 6 is the blank entry row. With no
            ' children the count is 4.
            FlexGrid.Rows.Count = Math.Max(ultima_visible, Math.Max(Math.Max(ultima_pos, 1), fila - 1)) + 3

            Dim row As Integer = 2
            For i As Integer = 0 To num_hijos - 1
                Dim drv As DataRowView = desc.data_view(i)
                ' Positions with no line get empty rows, so each line lands on row posicion + 1.
                For j As Integer = row - 1 To CInt(drv("posicion")) - 1
                    FlexGrid.SetData(row, "idx", 0)
                    FlexGrid.SetData(row, "posicion", j)
                    row += 1
                Next
                Dim hijo As clsConcepto = pmt.Concepto(CLng(drv("hijo")))
                FlexGrid.SetData(row, "idx", drv("idx"))
                FlexGrid.SetData(row, "posicion", drv("posicion"))
                FlexGrid.SetData(row, "hijo", drv("hijo"))
                FlexGrid.SetData(row, "tipo", hijo.GetDataTipo)
                FlexGrid.SetData(row, "codigo", hijo.GetDataCodigo)
                FlexGrid.SetData(row, "ud", hijo.GetDataUnidades)
                FlexGrid.SetData(row, "textocorto", hijo.GetDataTextoCorto)
                ' Zero values are left blank instead of showing 0.
                If TDec(drv("cant_real").ToString) <> 0 Then FlexGrid.SetData(row, "cant_real", drv("cant_real"))
                If hijo.GetDataPrecio <> 0 Then FlexGrid.SetData(row, "precio", hijo.GetDataPrecio)
                If TDec(drv("imp_real").ToString) <> 0 Then FlexGrid.SetData(row, "imp_real", drv("imp_real"))
                row += 1
            Next
            ' Trailing fillers continue the positions up to row count - 2. The last row gets no
            ' idx or posicion.
            For j As Integer = row - 1 To FlexGrid.Rows.Count - 3
                FlexGrid.SetData(row, "idx", 0)
                FlexGrid.SetData(row, "posicion", j)
                row += 1
            Next
            cargando_datos = False

            FlexGrid.Visible = True
            flpSubirNivel.Visible = True
            ' Example: fila 50 on a 7-row grid is clamped to 6, the entry row. Anything below 2
            ' becomes 2.
            If fila < 2 Then fila = 2
            If fila > FlexGrid.Rows.Count - 1 Then fila = FlexGrid.Rows.Count - 1
            ' A target at or left of posicion is moved to codigo.
            If columna <= FlexGrid.Cols("posicion").Index Then columna = FlexGrid.Cols("codigo").Index
            FlexGrid.Row = fila
            FlexGrid.Col = columna
            ' These record the cursor cell for the rest of the form. texto_anterior is what
            ' tmrPredict_Tick compares against to skip unchanged text. id_linea_actual is 0 on
            ' filler rows.
            row_actual = fila
            col_actual = columna
            id_linea_actual = CLng(FlexGrid.GetData(fila, "idx"))
            texto_anterior = FlexGrid.GetDataDisplay(fila, columna)
            ' Called again after the fill because it also repositions flpSubirNivel over the
            ' textocorto column.
            ConfigurarAnchoColumnas()
            FlexGrid.Refresh()
        Catch ex As Exception
            cargando_datos = False
            ' Errors are logged with the route and not rethrown, so the grid keeps whatever rows
            ' were filled.
            AddLog("frmGrid2.ActualizarVista(" & ruta_grid2 & "): " & ex.Message)
        End Try
    End Sub

    Public Sub InicializarFormatoRejilla()
        Try
            FlexGrid.Top = 0
            FlexGrid.Left = 0
            ' The grid spans the form, 5 pixels narrower than it.
            FlexGrid.Width = Me.Width - 5
            FlexGrid.Height = Me.Height
            FlexGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
            FlexGrid.Rows(0).AllowMerging = True
            FlexGrid.Styles.Editor.Border.Style = BorderStyleEnum.Inset
            FlexGrid.Cols(0).AllowMerging = True
            FlexGrid.Cols(0).Width = 20
            ' Column 0 has no caption, only a space across both header rows.
            FlexGrid.GetCellRange(0, 0, 1, 0).Data = " "

            ' Two-row captions: both header rows hold the same text and merge into one cell.
            Dim nombres() As String = {"posicion", "codigo", "ud", "textocorto", "cant_real", "precio", "imp_real"}
            Dim titulos() As String = {"Id", "Código", "Ud", "Descripción", "Cantidad", "Precio", "Importe"}
            For i As Integer = 0 To nombres.Length - 1
                Dim c As Integer = FlexGrid.Cols(nombres(i)).Index
                FlexGrid.Cols(c).AllowMerging = True
                FlexGrid.GetCellRange(0, c, 1, c).Data = titulos(i)
            Next
            ' Each format is "N" plus a decimal count. For example decDI = 2 gives "N2", two
            ' decimals with digit grouping.
            FlexGrid.Cols("cant_real").Format = "N" & decDRS
            FlexGrid.Cols("precio").Format = "N" & decDES
            FlexGrid.Cols("imp_real").Format = "N" & decDI
            ' imp_real is display-only and shown in maroon.
            FlexGrid.Cols("imp_real").AllowEditing = False
            FlexGrid.Cols("imp_real").Style.ForeColor = Color.Maroon

            ConfigurarAnchoColumnas()
        Catch ex As Exception
            AddLog("frmGrid2.InicializarFormatoRejilla: " & ex.Message)
        End Try
    End Sub

    Public Sub ConfigurarAnchoColumnas()
        Try
            ' The same keys frmConfigCols edits; a form narrower than half the main window uses the *2 set.
            If Me.Width < frmMain.Width / 2 Then
                ' Stored widths are read with TInt, and the string defaults apply when a key is
                ' absent.
                FlexGrid.Cols("codigo").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DC2", "76"))
                FlexGrid.Cols("ud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DU2", "30"))
                FlexGrid.Cols("textocorto").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DD2", "150"))
                FlexGrid.Cols("cant_real").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DM2", "56"))
                FlexGrid.Cols("precio").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DP2", "60"))
                FlexGrid.Cols("imp_real").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DI2", "50"))
            Else
                FlexGrid.Cols("codigo").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DC", "76"))
                FlexGrid.Cols("ud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DU", "30"))
                FlexGrid.Cols("textocorto").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DD", "300"))
                FlexGrid.Cols("cant_real").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DM", "65"))
                FlexGrid.Cols("precio").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DP", "70"))
                FlexGrid.Cols("imp_real").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_DI", "70"))
            End If
            ' The panel sits 30 pixels inside the right edge of the textocorto column as
            ' displayed.
            flpSubirNivel.Left = FlexGrid.Cols("textocorto").Left + FlexGrid.Cols("textocorto").WidthDisplay - 30
            ' The net height is unchanged, but the two assignments raise the form's resize events.
            Me.Height += 1
            Me.Height -= 1
        Catch ex As Exception
            ' Width failures are only logged, so earlier columns may already carry new widths.
            AddLog("frmGrid2.ConfigurarAnchoColumnas: " & ex.Message)
        End Try
    End Sub

End Class
