' Sets up the look and behaviour of the C1FlexGrid on this form: captions in the two fixed header
' rows, colours, borders, merging, numeric formats, column visibility and the grid font. Each
' caption is written to a range of header cells, so one text covers rows 0 and 1 of a column, or
' row 0 across the four control columns. Decimal counts come from the decDUO, decDES, decDEC,
' decDFS, decDS and decDC fields. The flags version_desarrolladores and pmt.esBasePrecios choose
' which columns and main-menu items show. The method also refreshes columnas_rejilla,
' permitir_mezclar and predecir_codigo from the grid and from stored settings.
Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    ' Font last created by InicializarFormatoRejilla for the grid.
    Private fuenteRejilla As Font

    ''' <summary>
    ''' Every column looked up by name here must already exist in the grid, since nothing checks the
    ''' result of a Cols(name) lookup before using it.
    ''' </summary>
    Public Sub InicializarFormatoRejilla()
        Dim i As Integer
        Dim r As C1.Win.C1FlexGrid.CellRange

        'Set some header row properties and set an initial value.
        FlexGrid.top = 0
        FlexGrid.left = 0
        FlexGrid.Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        FlexGrid.Rows(0).AllowMerging = True
        FlexGrid.Styles.Editor.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Inset

        FlexGrid.Cols(0).Width = 20
        FlexGrid.Cols(0).AllowMerging = True
        ' Writing the same value into a range fills every cell in it, so rows 0 and 1 hold equal
        ' text that merging can show as one header cell.
        r = FlexGrid.GetCellRange(0, 0, 1, 0)
        r.Data = " "

        'Set some column properties.
        Dim fnt As Font
        Dim face As String
        Dim size As Single
        Dim dps As Integer

        ' Only column 1 is given its name here; every other column is found by a name it must
        ' already carry.
        FlexGrid.Cols(1).Name = "posicion"
        FlexGrid.Cols("posicion").Width = 30
        FlexGrid.Cols("posicion").AllowMerging = True
        FlexGrid.Cols("posicion").Style.BackColor = Color.CadetBlue
        FlexGrid.Cols("posicion").Style.ForeColor = Color.Black
        FlexGrid.Cols("posicion").Style.Border.Color = Color.Black
        FlexGrid.Cols("posicion").Style.TextEffect = C1.Win.C1FlexGrid.TextEffectEnum.Raised

        ' The header pattern used below is: find the column's index, take rows 0 to 1 of that
        ' column, and write one caption into both cells.
        i = FlexGrid.Cols("posicion").Index
        r = FlexGrid.GetCellRange(0, i, 1, i)
        r.Data = "Id"

        ' codigo, textocorto and the imp_ columns get styling here but no caption.
        FlexGrid.Cols("codigo").AllowMerging = True
        FlexGrid.Cols("codigo").Style.BackColor = Color.LightSteelBlue
        FlexGrid.Cols("codigo").Style.ForeColor = Color.Black
        FlexGrid.Cols("codigo").Style.Border.Color = Color.DimGray

        FlexGrid.Cols("ud").AllowMerging = True
        FlexGrid.Cols("ud").Style.Border.Color = Color.DimGray

        i = FlexGrid.Cols("ud").Index
        r = FlexGrid.GetCellRange(0, i, 1, i)
        r.Data = "Ud"

        FlexGrid.Cols("textocorto").AllowMerging = True
        FlexGrid.Cols("textocorto").Style.Border.Color = Color.DimGray

        FlexGrid.Cols("precio").AllowMerging = True
        FlexGrid.Cols("precio").TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        FlexGrid.Cols("precio").StyleFixed.ForeColor = Color.Blue
        FlexGrid.Cols("precio").Style.BackColor = Color.DarkSeaGreen
        FlexGrid.Cols("precio").Style.ForeColor = Color.Black
        FlexGrid.Cols("precio").Style.Border.Color = Color.DimGray

        ' With indirect costs, the price uses the largest of three decimal settings. For example,
        ' decDUO=2, decDES=3 and decDEC=1 give dps=3, so the format is "N3" and 12.5 shows as
        ' 12.500.
        If costes_indirectos <> 0 Then
            dps = Math.Max(Math.Max(decDUO, decDES), decDEC)
            FlexGrid.Cols("precio").Format = "N" & dps
        Else
            FlexGrid.Cols("precio").Format = "N" & decDUO
        End If

        i = FlexGrid.Cols("precio").Index
        r = FlexGrid.GetCellRange(0, i, 1, i)
        r.Data = "Precio"

        FlexGrid.Cols("factor").Width = 65
        FlexGrid.Cols("factor").AllowMerging = True
        FlexGrid.Cols("factor").Style.BackColor = Color.Honeydew
        FlexGrid.Cols("factor").Style.ForeColor = Color.Black
        FlexGrid.Cols("factor").Style.Border.Color = Color.DimGray

        ' "N" plus a digit count is a standard .NET numeric format: decDFS=4 gives "N4", with
        ' group separators and four decimals.
        FlexGrid.Cols("factor").Format = "N" & decDFS

        i = FlexGrid.Cols("factor").Index
        r = FlexGrid.GetCellRange(0, i, 1, i)
        r.Data = "Factor"

        FlexGrid.Cols("cant_real").AllowMerging = True
        FlexGrid.Cols("cant_real").Style.BackColor = Color.LightGoldenrodYellow
        FlexGrid.Cols("cant_real").Style.ForeColor = Color.Maroon
        FlexGrid.Cols("cant_real").Style.Border.Color = Color.DimGray

        FlexGrid.Cols("cant_real").Format = "N" & decDS

        i = FlexGrid.Cols("cant_real").Index
        r = FlexGrid.GetCellRange(0, i, 1, i)
        r.Data = "Medición" & vbCrLf & "Real"

        FlexGrid.Cols("cant_tipo").AllowMerging = True
        FlexGrid.Cols("cant_tipo").Style.BackColor = Color.Silver
        FlexGrid.Cols("cant_tipo").Style.ForeColor = Color.Black
        FlexGrid.Cols("cant_tipo").Style.Border.Color = Color.DimGray

        ' In developer mode cant_tipo always shows four decimals, whatever decDS holds.
        If version_desarrolladores = True Then
            FlexGrid.Cols("cant_tipo").Format = "N" & "4"
        Else
            FlexGrid.Cols("cant_tipo").Format = "N" & decDS
        End If

        FlexGrid.Cols("cant_cert").AllowMerging = True
        FlexGrid.Cols("cant_cert").Style.BackColor = Color.Azure
        FlexGrid.Cols("cant_cert").Style.ForeColor = Color.Black
        FlexGrid.Cols("cant_cert").Style.Border.Color = Color.DimGray

        FlexGrid.Cols("cant_cert").Format = "N" & decDS

        i = FlexGrid.Cols("cant_cert").Index
        r = FlexGrid.GetCellRange(0, i, 1, i)
        r.Data = "Cantidad" & vbCrLf & "Certificada"

        FlexGrid.Cols("imp_tipo").AllowMerging = True
        ' The three amount columns are read-only, so users can't type into them.
        FlexGrid.Cols("imp_tipo").AllowEditing = False
        FlexGrid.Cols("imp_tipo").Style.BackColor = Color.Silver
        FlexGrid.Cols("imp_tipo").Style.ForeColor = Color.Black
        FlexGrid.Cols("imp_tipo").Style.Border.Color = Color.DimGray

        FlexGrid.Cols("imp_tipo").Format = "N" & decDC

        FlexGrid.Cols("imp_real").AllowMerging = True
        FlexGrid.Cols("imp_real").AllowEditing = False
        FlexGrid.Cols("imp_real").Style.BackColor = Color.LightGoldenrodYellow
        FlexGrid.Cols("imp_real").Style.ForeColor = Color.Maroon
        FlexGrid.Cols("imp_real").Style.Border.Color = Color.DimGray

        FlexGrid.Cols("imp_real").Format = "N" & decDC

        FlexGrid.Cols("imp_cert").AllowMerging = True
        FlexGrid.Cols("imp_cert").AllowEditing = False
        FlexGrid.Cols("imp_cert").Style.BackColor = Color.Azure
        FlexGrid.Cols("imp_cert").Style.ForeColor = Color.Black
        FlexGrid.Cols("imp_cert").Style.Border.Color = Color.DimGray

        FlexGrid.Cols("imp_cert").Format = "N" & decDC

        ' In developer mode only uso is hidden, and the resumen/info captions and the menu items
        ' are left as they were; the other branch sets them according to esBasePrecios.
        If version_desarrolladores = True Then
            FlexGrid.Cols("uso").Visible = False
        Else
            FlexGrid.Cols("uso").Style.BackColor = Color.DarkSlateGray
            FlexGrid.Cols("uso").Style.ForeColor = Color.White
            FlexGrid.Cols("uso").Style.Border.Color = Color.DimGray
            If pmt.esBasePrecios Then
                FlexGrid.Cols("resumen").Style.Border.Color = Color.DimGray

                FlexGrid.Cols("resumen").AllowMerging = True
                i = FlexGrid.Cols("resumen").Index
                r = FlexGrid.GetCellRange(0, i, 1, i)
                r.Data = "Referencia"

                FlexGrid.Cols("info").Style.Border.Color = Color.DimGray

                FlexGrid.Cols("info").Width = 440
                FlexGrid.Cols("info").AllowMerging = True
                i = FlexGrid.Cols("info").Index
                r = FlexGrid.GetCellRange(0, i, 1, i)
                r.Data = "Texto ampliado"

                ' A price base has no measurements, so the two measurement export items are hidden
                ' and the certification export is relabelled for prices.
                frmMain.mnuFileExpMedTipo.Visible = False
                frmMain.mnuFileExpMedReal.Visible = False
                frmMain.mnuFileExpCert.Text = "Exportar precios"

                FlexGrid.Cols("uso").Visible = True
                FlexGrid.Cols("uso").Width = 40
                FlexGrid.Cols("uso").AllowMerging = True
                i = FlexGrid.Cols("uso").Index
                r = FlexGrid.GetCellRange(0, i, 1, i)
                r.Data = "aps"
            Else
                frmMain.mnuFileExpMedTipo.Visible = True
                frmMain.mnuFileExpMedReal.Visible = True
                frmMain.mnuFileExpCert.Text = "Exportar certificación"

                FlexGrid.Cols("uso").Visible = False
            End If
        End If
        ' Row 1 of each control column gets its own title from pmt.GetOtrosDatos, which falls back
        ' to "CC1" to "CC4" when no title is stored.
        FlexGrid.Cols("cc1").AllowMerging = True
        i = FlexGrid.Cols("cc1").Index
        r = FlexGrid.GetCellRange(1, i, 1, i)
        r.Data = pmt.GetOtrosDatos("conf_tituloCC1", "CC1")

        FlexGrid.Cols("cc2").AllowMerging = True
        i = FlexGrid.Cols("cc2").Index
        r = FlexGrid.GetCellRange(1, i, 1, i)
        r.Data = pmt.GetOtrosDatos("conf_tituloCC2", "CC2")

        FlexGrid.Cols("cc3").AllowMerging = True
        i = FlexGrid.Cols("cc3").Index
        r = FlexGrid.GetCellRange(1, i, 1, i)
        r.Data = pmt.GetOtrosDatos("conf_tituloCC3", "CC3")

        FlexGrid.Cols("cc4").AllowMerging = True
        i = FlexGrid.Cols("cc4").Index
        r = FlexGrid.GetCellRange(1, i, 1, i)
        r.Data = pmt.GetOtrosDatos("conf_tituloCC4", "CC4")

        i = FlexGrid.Cols("cc1").Index
        ' The row 0 range runs from cc1's index to three columns past it. The shared caption sits
        ' over cc2 to cc4 only when those columns directly follow cc1 in that order.
        r = FlexGrid.GetCellRange(0, i, 0, i + 3)
        r.Data = "Columnas de control"

        ' The string is rebuilt from scratch so stale names don't linger. Columns named a and b
        ' give "<a><b>", and each name ends up wrapped in angle brackets.
        columnas_rejilla = ""
        For i = 0 To FlexGrid.Cols.Count - 1
            columnas_rejilla = columnas_rejilla & "<" & FlexGrid.Cols.Item(i).Name & ">"
        Next


        frmMain.ssBarraEstado.Visible = True

        If version_desarrolladores Then
            FlexGrid.Cols("condiciones").AllowMerging = True
            i = FlexGrid.Cols("condiciones").Index
            r = FlexGrid.GetCellRange(0, i, 1, i)
            r.Data = "Condiciones"

            FlexGrid.Cols("formula").AllowMerging = True
            i = FlexGrid.Cols("formula").Index
            r = FlexGrid.GetCellRange(0, i, 1, i)
            r.Data = "Fórmula"
        Else
            FlexGrid.Cols("condiciones").Visible = False
            FlexGrid.Cols("formula").Visible = False
        End If

        ' Mixing is allowed only when the stored value is exactly "SI"; a missing value defaults
        ' to "NO" and gives False.
        permitir_mezclar = (pmt.GetOtrosDatos("permitirMezclar", "NO") = "SI")

        ' GetSetting reads the per-user Visual Basic settings store under application NORNEDOR,
        ' section CfgUser. Code prediction stays on unless something other than "SI" is stored.
        predecir_codigo = (GetSetting("NORNEDOR", "CfgUser", "confPredCodigo", "SI") = "SI")

        face = GetSetting("NORNEDOR", "CfgUser", "confFontFamiliy", "Tahoma")
        ' The stored string is converted implicitly to Single, so a value that isn't numeric makes
        ' this line throw.
        size = GetSetting("NORNEDOR", "CfgUser", "confFontSize", "8")
        fnt = New Font(face, size, FontStyle.Regular)
        ' The focus style gets the same font so the cell being edited matches the rest of the
        ' grid.
        Me.FlexGrid.Font = fnt
        Me.FlexGrid.Styles.Focus.Font = fnt
        ' The old font is disposed only after the grid already uses the new one. This way repeated
        ' calls release each previous font's handle without the grid ever pointing at a disposed
        ' font.
        If fuenteRejilla IsNot Nothing Then fuenteRejilla.Dispose()
        fuenteRejilla = fnt
    End Sub
End Class
