' Shows the measurement lines of one partida in a FlexGrid with two header rows, and lets the user
' go back to frmGrid1 or step through its partidas. InicializarFormatoRejilla sets headers,
' merging and number formats, then column widths through ConfigurarAnchoColumnas. VistaMediciones
' then loads a partida, rewrites the two header cells that carry its data, and fills one grid row
' per position. A line's grid row is always its posicion plus one, with blank filler rows for
' missing positions. SubirNivel closes this form and hands focus back to frmGrid1, while
' VerAnterior and VerSiguiente drive frmGrid1's navigation and keep focus here.
Partial Public Class frmGridM
    Inherits System.Windows.Forms.Form

    Friend WithEvents FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents flpSubirNivel As System.Windows.Forms.FlowLayoutPanel

    ''' <summary>
    ''' Set by VistaMediciones and kept after it returns, so other members see the partida shown
    ''' last.
    ''' </summary>
    Private partida_actual As clsPartida
    ''' <summary>
    ''' The concept referenced by the shown partida's "hijo" field, also set by VistaMediciones.
    ''' </summary>
    Private concepto_hijo As clsConcepto

    ''' <summary>
    ''' True while VistaMediciones writes cells and set back to False after the refresh.
    ''' </summary>
    Private cargando_datos As Boolean
    ''' <summary>
    ''' Loads the lines of partida id_partida into the grid. fila_final is a position the grid must
    ''' reach even past the last line, so filler rows run up to posicion fila_final - 1. Expects
    ''' data_view ordered by posicion, because the row count is sized from its last entry.
    ''' </summary>
    Public Sub VistaMediciones(ByVal id_partida As Long, ByVal fila_final As Integer)
        Try
            Dim iidx As Integer

            Dim strtemp As String
            Dim desc As String
            Dim columna As Integer
            Dim anyadir_linea As Boolean
            Dim drv As System.Data.DataRowView

            partida_actual = pmt.Partida(id_partida)
            Dim id_hijo As Long = partida_actual.GetDataLong("hijo")
            concepto_hijo = pmt.Concepto(id_hijo)
            desc = concepto_hijo.GetDataCodigo
            Me.Text = " Lineas de medición de la partida " & desc

            AñadirNodoGoto(id_hijo)


            ' Header cells span rows 0 and 1. The description and parcial headers are written
            ' here, not in InicializarFormatoRejilla, because they include the unit, short text
            ' and real quantity of the current partida.
            columna = FlexGrid.Cols("descripcion").Index
            With FlexGrid.GetCellRange(0, columna, 1, columna)
                .Data = "Texto descriptivo" & vbCrLf & concepto_hijo.GetDataUnidades & " " & concepto_hijo.GetDataTextoCorto
            End With

            columna = FlexGrid.Cols("parcial").Index
            With FlexGrid.GetCellRange(0, columna, 1, columna)
                .Data = "Medición Real" & vbCrLf & Format(partida_actual.GetDataDecimal("cant_real"), "N" & decDS)
            End With

            cargando_datos = True

            With partida_actual.LineasMedicion
                ' Cutting back to the two header rows drops every data row of the previous partida
                ' before the count is raised again.
                FlexGrid.Rows.Count = 2

                Dim row As Integer
                Dim num_filas As Integer = .numeroLineas
                Dim i, j As Integer

                If num_filas = 0 Then
                    'no hay nada que mostrar
                    If rellenar_vacios Then
                        FlexGrid.Rows.Count = 3
                        ' Adds rows until the last one reaches the grid height minus 5, then takes
                        ' two back, and iidx becomes the last position that fits. For example, if
                        ' the loop stops at 20 rows, the count becomes 18 and iidx 15.
                        While FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom < FlexGrid.Height - 5
                            FlexGrid.Rows.Count += 1
                        End While
                        FlexGrid.Rows.Count -= 2
                        iidx = FlexGrid.Rows.Count - 3
                    Else
                        FlexGrid.Rows.Count = 4
                    End If
                    ' With no lines, one blank row with position 1 is written at grid row 2.
                    FlexGrid.SetData(2, "idx", 0)
                    FlexGrid.SetData(2, "posicion", 1)

                    row = 3
                Else
                    Dim last_pos As Integer = CInt(.data_view(num_filas - 1).Item("posicion"))
                    If rellenar_vacios Then
                        FlexGrid.Rows.Count = 3
                        While FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom < FlexGrid.Height - 5
                            FlexGrid.Rows.Count += 1
                        End While
                        FlexGrid.Rows.Count -= 2
                        iidx = FlexGrid.Rows.Count - 3
                        ' The count covers the largest of three positions: the visible page, the
                        ' last stored position, or fila_final - 1. Position p sits at row p + 1,
                        ' so the +3 leaves one spare row below the highest needed position.
                        FlexGrid.Rows.Count = Math.Max(iidx, Math.Max(last_pos, fila_final - 1)) + 3
                    Else
                        FlexGrid.Rows.Count = Math.Max(last_pos, fila_final - 1) + 3
                    End If

                    row = 2

                    For i = 0 To num_filas - 1
                        drv = .data_view(i)

                        ' Fills any gap before each line with filler rows (idx 0) so that row
                        ' stays equal to posicion + 1. For example, with row 2 and a line at
                        ' posicion 3, rows 2 and 3 get positions 1 and 2 and the line lands on row
                        ' 4. A line whose posicion is not above the previous one skips this loop
                        ' and goes on the next row.
                        For j = row - 1 To CInt(drv.Item("posicion")) - 1
                            'estas filas no tienen datos (acopio o huecos en el orden de las lineas de medicion)
                            FlexGrid.SetData(row, "idx", 0)
                            FlexGrid.SetData(row, "posicion", j)
                            row += 1
                        Next

                        anyadir_linea = False

                        FlexGrid.SetData(row, "idx", drv.Item("idx"))
                        FlexGrid.SetData(row, "posicion", drv.Item("posicion"))
                        FlexGrid.SetData(row, "descripcion", drv.Item("descripcion"))

                        ' Measures that convert to zero are left blank instead of showing 0.
                        strtemp = drv.Item("ud").ToString
                        If TDec(strtemp) <> 0 Then
                            FlexGrid.SetData(row, "ud", strtemp)
                        End If

                        strtemp = drv.Item("longitud").ToString
                        If TDec(strtemp) <> 0 Then
                            FlexGrid.SetData(row, "longitud", strtemp)
                        End If

                        strtemp = drv.Item("anchura").ToString
                        If TDec(strtemp) <> 0 Then
                            FlexGrid.SetData(row, "anchura", strtemp)
                        End If

                        strtemp = drv.Item("altura").ToString
                        If TDec(strtemp) <> 0 Then
                            FlexGrid.SetData(row, "altura", strtemp)
                        End If

                        strtemp = drv.Item("parcial").ToString

                        ' A line with text but a zero parcial is flagged for CustomStyle2.
                        If TDec(strtemp) <> 0 Then
                            FlexGrid.SetData(row, "parcial", strtemp)
                        Else
                            If drv.Item("descripcion").ToString <> "" Then
                                anyadir_linea = True
                            End If
                        End If


                        'comentario y tipo
                        strtemp = drv.Item("tipo").ToString
                        ' Type 3 lines take CustomStyle1 and never CustomStyle2, whatever their
                        ' parcial.
                        If strtemp = "3" Then
                            anyadir_linea = False
                            CambiarEstiloFila(row, "CustomStyle1")
                        End If

                        If anyadir_linea Then CambiarEstiloFila(row, "CustomStyle2")

                        row += 1
                    Next

                    ' Adds filler rows after the last line up to posicion fila_final - 1. Nothing
                    ' is added when fila_final is not beyond the next position.
                    For j = row - 1 To fila_final - 1
                        FlexGrid.SetData(row, "idx", 0)
                        FlexGrid.SetData(row, "posicion", j)
                        row += 1
                    Next

                End If

                If rellenar_vacios Then
                    ' Pads with filler rows up to posicion iidx so the visible page is filled.
                    For j = row - 1 To iidx
                        FlexGrid.SetData(row, "idx", 0)
                        FlexGrid.SetData(row, "posicion", j)
                        row += 1
                    Next
                End If
            End With

            FlexGrid.Refresh()
            cargando_datos = False

        Catch ex As Exception
            AddLogReload("frmGridM", "VistaMediciones", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the layout that does not depend on a partida. It should run before VistaMediciones,
    ''' which writes into these named columns.
    ''' </summary>
    Public Sub InicializarFormatoRejilla()
        Try
            FlexGrid.Top = 0
            FlexGrid.Left = 0
            FlexGrid.Width = Me.Width - 5
            FlexGrid.Height = Me.Height

            FlexGrid.Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

            'fila cabecera
            FlexGrid.Rows(0).AllowMerging = True
            FlexGrid.Styles.Editor.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Inset

            'columna n
            FlexGrid.Cols(0).AllowMerging = True
            FlexGrid.Cols(0).Width = 20
            ' One value written to the range of rows 0 to 1 puts the same text in both header
            ' rows. With merging allowed, these show as one tall header cell.
            With FlexGrid.GetCellRange(0, 0, 1, 0)
                .Data = " "
            End With

            'columna posicion
            FlexGrid.Cols("posicion").AllowMerging = True
            FlexGrid.Cols("posicion").Width = 30
            Dim indice As Integer
            indice = FlexGrid.Cols("posicion").Index
            With FlexGrid.GetCellRange(0, indice, 1, indice)
                .Data = "Id"
            End With

            'columna descripcion
            FlexGrid.Cols("descripcion").AllowMerging = True

            'columna unidad
            FlexGrid.Cols("ud").AllowMerging = True
            ' Numbers use the "N" format with the decimal count in decDN; the length, width and
            ' height columns use decDD, and parcial uses decDS.
            FlexGrid.Cols("ud").Format = "N" & decDN
            indice = FlexGrid.Cols("ud").Index
            With FlexGrid.GetCellRange(0, indice, 1, indice)
                .Data = "Ud"
            End With

            'columna largo
            FlexGrid.Cols("longitud").AllowMerging = True
            FlexGrid.Cols("longitud").Format = "N" & decDD
            indice = FlexGrid.Cols("longitud").Index
            With FlexGrid.GetCellRange(0, indice, 1, indice)
                .Data = "Longitud"
            End With

            'columna ancho
            FlexGrid.Cols("anchura").AllowMerging = True
            FlexGrid.Cols("anchura").Format = "N" & decDD
            indice = FlexGrid.Cols("anchura").Index
            With FlexGrid.GetCellRange(0, indice, 1, indice)
                .Data = "Anchura"
            End With

            'columna alto
            FlexGrid.Cols("altura").AllowMerging = True
            FlexGrid.Cols("altura").Format = "N" & decDD
            indice = FlexGrid.Cols("altura").Index
            With FlexGrid.GetCellRange(0, indice, 1, indice)
                .Data = "Altura"
            End With

            'columna parcial
            FlexGrid.Cols("parcial").AllowMerging = True
            ' parcial is shown, not typed; VistaMediciones fills it from the stored line.
            FlexGrid.Cols("parcial").AllowEditing = False
            FlexGrid.Cols("parcial").Format = "N" & decDS
            FlexGrid.Cols("parcial").Style.ForeColor = Color.Maroon

            ConfigurarAnchoColumnas()

        Catch ex As Exception
            AddLogReload("frmGridM", "InicializarFormatoRejilla", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Widths come from saved user settings, with defaults given inline. A form narrower than half
    ''' of frmMain uses the second, narrower set, whose keys end in 2.
    ''' </summary>
    Public Sub ConfigurarAnchoColumnas()
        Try
            If Me.Width < frmMain.Width / 2 Then
                FlexGrid.Cols("descripcion").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MC2", "154"))
                FlexGrid.Cols("ud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MU2", "35"))
                FlexGrid.Cols("longitud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_ML2", "50"))
                FlexGrid.Cols("anchura").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MA2", "50"))
                FlexGrid.Cols("altura").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MR2", "50"))
                FlexGrid.Cols("parcial").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MT2", "82"))
            Else
                FlexGrid.Cols("descripcion").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MC", "300"))
                FlexGrid.Cols("ud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MU", "55"))
                FlexGrid.Cols("longitud").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_ML", "80"))
                FlexGrid.Cols("anchura").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MA", "80"))
                FlexGrid.Cols("altura").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MR", "80"))
                FlexGrid.Cols("parcial").Width = TInt(GetSetting("NORNEDOR", "Settings", "config_MT", "90"))
            End If
            ' Keeps the panel 30 pixels inside the right edge of the description column, so it
            ' follows that column's new width.
            flpSubirNivel.Left = FlexGrid.Cols("descripcion").Left + FlexGrid.Cols("descripcion").WidthDisplay - 30

            ' Changing the height and back raises the form's resize events twice with no net
            ' change, so anything laid out on resize is redone for the new widths.
            Me.Height += 1
            Me.Height -= 1

        Catch ex As Exception
            AddLogReload("frmGridM", "ConfigurarAnchoColumnas", ex.Message)
        End Try
    End Sub
    Private Sub btSubir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSubir.Click
        SubirNivel()
    End Sub
    Public Sub SubirNivel()
        ' Commits any cell still being edited before the form closes.
        FlexGrid.FinishEditing()
        If Me.WindowState = FormWindowState.Maximized Then WindowState = FormWindowState.Normal

        ' Closes the other detail forms first, then this one, and only then gives focus back to
        ' frmGrid1.
        If isOpen("frmGrid2") Then frmGrid2.Close()
        If isOpen("frmGridC") Then frmGridC.Close()
        Me.Close()

        'es para dar el foco a frmGrid1, aunque la idea es que haya volado este foco
        'es para que si se pincha en el grid con el volador no vaya donde el cursor
        frmGrid1.DeseleccionarFilas()
        frmGrid1.Focus()

        frmAA.ActualizarAdjuntos("")

    End Sub
    Public Sub VerAnterior()
        FlexGrid.FinishEditing()
        ' Makes sure frmGrid1 has a selected row and sits on its codigo column before asking it to
        ' move to the previous partida. Focus then returns to this grid.
        If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.Row).Selected = True
        frmGrid1.FlexGrid.Col = frmGrid1.FlexGrid.Cols("codigo").Index
        frmGrid1.VerAnteriorPartida()
        FlexGrid.Focus()
    End Sub
    Public Sub VerSiguiente()
        FlexGrid.FinishEditing()
        ' Same steps as VerAnterior, but moves frmGrid1 to the next partida.
        If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.Row).Selected = True
        frmGrid1.FlexGrid.Col = frmGrid1.FlexGrid.Cols("codigo").Index
        frmGrid1.VerSiguientePartida()
        FlexGrid.Focus()
    End Sub
End Class
