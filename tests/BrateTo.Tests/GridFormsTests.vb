Imports System.IO
Imports Xunit

Public Class GridFormsTests

    ''' <summary>
    ''' A new budget in dir made through clsPMTv8 (chapter C01 with item P01, m3), opened in
    ''' frmGrid1 and gone down to C01; then down again on P01 from the column named columna, which
    ''' opens the item's grid form as the program does. Ids by code, the items' lines by "L" & code.
    ''' </summary>
    Private Function AbrirPartida(ByVal dir As String, ByVal columna As String) As Dictionary(Of String, Long)
        Dim ids As New Dictionary(Of String, Long)
        Dim ruta As String = Path.Combine(dir, "Obra.pm7")
        pmt = New clsPMTv8(ruta, ruta)
        Dim datos(,) As String = {{"C01", "Movimiento de tierras", "", ""}, {"P01", "Excavación en zanja", "m3", "C01"}}
        For i As Integer = 0 To datos.GetLength(0) - 1
            Dim id As Long = pmt.CrearNuevoConcepto()
            Dim c As clsConcepto = pmt.Concepto(id)
            c.SetDataString("codigo", datos(i, 0))
            c.SetDataString("textocorto", datos(i, 1))
            c.SetDataString("ud", datos(i, 2))
            c.SetDataBoolean("esCap", datos(i, 3) = "")
            pmt.UpdateDataSet("Conceptos")
            ids(datos(i, 0)) = id
            Dim padre As Long = If(datos(i, 3) = "", 0, ids(datos(i, 3)))
            ids("L" & datos(i, 0)) = pmt.CrearNuevaPartida(padre, id, 1)
            pmt.UpdateDataSet("Descomposiciones")
        Next
        Dim rejilla = Formas.frmGrid1
        rejilla.Show()
        Dim g = rejilla.FlexGrid
        g.Select(2, g.Cols("codigo").Index, True)
        rejilla.BajarNivel()
        g.Select(2, g.Cols(columna).Index, True)
        rejilla.BajarNivel()
        Return ids
    End Function

    ''' <summary>Types texto in cell (fila, columna) of g as the user does: start, type, finish.</summary>
    Private Sub Escribir(ByVal g As C1.Win.C1FlexGrid.C1FlexGrid, ByVal fila As Integer, ByVal columna As String, ByVal texto As String)
        Dim col As Integer = g.Cols(columna).Index
        g.Select(fila, col, True)
        Assert.True(g.StartEditing(fila, col, ChrW(0)))
        g.Editor.Text = texto
        g.FinishEditing()
    End Sub

    ''' <summary>
    ''' Deletes line 3 of P01's decomposition in frmGrid2, which reloads the data (UpdateDataSetPMT /
    ''' ClearDataSetPMT). The first time frmGrid2 opens beside the measurement/certification grid
    ''' and gets the lines MO01 2 x 20, MT01 1 x 8 and MT02 1 x 2 (P01 then costs 42, then 40).
    ''' </summary>
    Private Sub BorrarLineaDeDescomposicion()
        If Not isOpen("frmGrid2") Then
            Formas.frmGrid1.FlexGrid.Select(2, Formas.frmGrid1.FlexGrid.Cols("precio").Index, True)
            Formas.frmGrid1.BajarNivel()
            Dim lineas(,) As String = {{"MO01", "2", "20"}, {"MT01", "1", "8"}, {"MT02", "1", "2"}}
            For i As Integer = 0 To 2
                Escribir(Formas.frmGrid2.FlexGrid, i + 2, "codigo", lineas(i, 0))
                Escribir(Formas.frmGrid2.FlexGrid, i + 2, "cant_real", lineas(i, 1))
                Escribir(Formas.frmGrid2.FlexGrid, i + 2, "precio", lineas(i, 2))
            Next
        End If
        Formas.frmGrid2.FlexGrid.Row = 3
        Formas.frmGrid2.FlexGrid.Rows(3).Selected = True
        Formas.frmGrid2.EliminarSeleccion(False)
    End Sub

    ''' <summary>Closes the grids and the budget, and opens the budget again from its file.</summary>
    Private Sub Reabrir()
        For Each n As String In {"frmGrid2", "frmGridM", "frmGridC", "frmGrid1"}
            If isOpen(n) Then Application.OpenForms(n).Close()
        Next
        Dim ruta As String = pmt.rutaPresupuesto
        pmt.Cerrar()
        pmt = New clsPMTv8(ruta, ruta)
    End Sub

    ' A decomposition line typed into frmGrid2 under an item sets the item's price.
    <Fact>
    Public Sub Linea_de_descomposicion_cambia_el_precio_de_la_partida()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Dim ids = AbrirPartida(dir, "precio")
                 Assert.True(isOpen("frmGrid2"))
                 Dim g = Formas.frmGrid2.FlexGrid
                 Escribir(g, 2, "codigo", "MO01")
                 Escribir(g, 2, "ud", "h")
                 Escribir(g, 2, "textocorto", "Oficial")
                 Escribir(g, 2, "cant_real", "2")
                 Escribir(g, 2, "precio", "20")
                 ' Cut on the empty entry row's code, with no line selected, cuts nothing.
                 g.Select(g.Rows.Count - 1, g.Cols("codigo").Index, True)
                 Formas.frmGrid2.Cortar()
                 Assert.Equal("MO01", g.GetDataDisplay(2, "codigo"))
                 Assert.Equal("40,00", g.GetDataDisplay(2, "imp_real"))
                 ' A price too big to store, typed on the item in frmGrid1, is refused and leaves its lines.
                 Escribir(Formas.frmGrid1.FlexGrid, 2, "precio", "999999999999999")
                 Reabrir()
                 Assert.Equal(40D, pmt.Concepto(ids("P01")).GetDataPrecio)
                 Assert.Equal(1, pmt.Concepto(ids("P01")).Descomposicion.numeroHijos)
                 Assert.Equal("Oficial", pmt.Concepto("MO01").GetDataTextoCorto)
                 pmt.Cerrar()
             End Sub)
    End Sub

    ' An item can't hold itself: its own code typed as a line is refused and nothing is made.
    <Fact>
    Public Sub Descomposicion_rechaza_el_codigo_de_la_propia_partida()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Dim ids = AbrirPartida(dir, "precio")
                 Mensajes.Clear()
                 Dim g = Formas.frmGrid2.FlexGrid
                 Escribir(g, 2, "codigo", "P01")
                 Assert.Equal({"Un concepto no puede contenerse a si mismo."}, Mensajes.ToArray)
                 Assert.Equal("", g.GetDataDisplay(2, "codigo"))
                 Reabrir()
                 Assert.Equal(0, pmt.Concepto(ids("P01")).Descomposicion.numeroHijos)
                 pmt.Cerrar()
             End Sub)
    End Sub

    ' Measurement lines typed into frmGridM, one by dimensions and one by formula, give the
    ' item's measured quantity, and the form shows them when it opens again; a line deleted after
    ' a decomposition line was deleted in frmGrid2 takes its share off the item's quantity and amount.
    <Fact>
    Public Sub Lineas_de_medicion_con_formula_dan_la_cantidad_de_la_partida()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Dim ids = AbrirPartida(dir, "cant_real")
                 Assert.True(isOpen("frmGridM"))
                 Dim g = Formas.frmGridM.FlexGrid
                 Escribir(g, 2, "descripcion", "Zanja")
                 Escribir(g, 2, "ud", "2")
                 Escribir(g, 2, "longitud", "3")
                 Escribir(g, 2, "anchura", "1")
                 Escribir(g, 3, "descripcion", "=2*1,5")
                 Formas.frmGridM.Close()
                 Formas.frmGrid1.BajarNivel()
                 g = Formas.frmGridM.FlexGrid
                 Assert.Equal("Zanja", g.GetDataDisplay(2, "descripcion"))
                 Assert.Equal("= 2 * 1.5", g.GetDataDisplay(3, "descripcion"))
                 Assert.Equal("3,00", g.GetDataDisplay(3, "parcial"))
                 Escribir(g, 4, "descripcion", "=4")
                 BorrarLineaDeDescomposicion()
                 g.Row = 3
                 g.Rows(3).Selected = True
                 Formas.frmGridM.EliminarSeleccion(False)
                 Assert.Equal(420D, pmt.Partida(ids("LP01")).GetDataDecimal("imp_real"))
                 Reabrir()
                 Assert.Equal(10D, pmt.Partida(ids("LP01")).GetDataDecimal("cant_real"))
                 pmt.Cerrar()
             End Sub)
    End Sub

    ' Certification lines typed into frmGridC give the item's certified quantity, also when
    ' typed or deleted after a decomposition line was deleted in frmGrid2.
    <Fact>
    Public Sub Linea_de_certificacion_da_la_cantidad_certificada()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Dim ids = AbrirPartida(dir, "cant_cert")
                 Assert.True(isOpen("frmGridC"))
                 Dim g = Formas.frmGridC.FlexGrid
                 Escribir(g, 2, "descripcion", "Tramo 1")
                 Escribir(g, 2, "ud", "4")
                 Escribir(g, 2, "longitud", "2,5")
                 Escribir(g, 3, "descripcion", "=3")
                 BorrarLineaDeDescomposicion()
                 g.Row = 3
                 g.Rows(3).Selected = True
                 Formas.frmGridC.EliminarSeleccion(False)
                 Assert.Equal(420D, pmt.Partida(ids("LP01")).GetDataDecimal("imp_cert"))
                 BorrarLineaDeDescomposicion()
                 Escribir(g, 3, "descripcion", "=5")
                 Assert.Equal(600D, pmt.Partida(ids("LP01")).GetDataDecimal("imp_cert"))
                 Reabrir()
                 Assert.Equal(15D, pmt.Partida(ids("LP01")).GetDataDecimal("cant_cert"))
                 pmt.Cerrar()
             End Sub)
    End Sub

    ' A malformed formula is refused and measures nothing; a formula line lets only the
    ' dimensions it names be typed.
    <Fact>
    Public Sub Formulas_mal_escritas_o_sin_la_variable_se_rechazan()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Dim ids = AbrirPartida(dir, "cant_real")
                 Mensajes.Clear()
                 Dim g = Formas.frmGridM.FlexGrid
                 Escribir(g, 2, "descripcion", "=2*(3")
                 Assert.Single(Mensajes)
                 Assert.StartsWith("La expresión algebraica no es válida", Mensajes(0))
                 Assert.Equal(0D, pmt.Partida(ids("LP01")).GetDataDecimal("cant_real"))
                 ' A refused fixed reference leaves the line's units as they were.
                 Escribir(g, 2, "ud", "4")
                 Escribir(g, 2, "longitud", "3")
                 Escribir(g, 2, "descripcion", "=doble 2*(3")
                 Assert.Equal(12D, pmt.Partida(ids("LP01")).GetDataDecimal("cant_real"))
                 Formas.frmGridM.Close()
                 Dim rejilla = Formas.frmGrid1
                 rejilla.FlexGrid.Select(2, rejilla.FlexGrid.Cols("cant_cert").Index, True)
                 rejilla.BajarNivel()
                 Mensajes.Clear()
                 g = Formas.frmGridC.FlexGrid
                 Escribir(g, 2, "descripcion", "=a*b")
                 Escribir(g, 2, "ud", "3")
                 Escribir(g, 2, "longitud", "2")
                 Escribir(g, 2, "anchura", "5")
                 Assert.Equal({"No puede modificar este campo, la fórmula no contiene la variable 'c'"}, Mensajes.ToArray)
                 Assert.Equal(6D, pmt.Partida(ids("LP01")).GetDataDecimal("cant_cert"))
                 Escribir(g, 2, "descripcion", "=doble 2*(3")
                 Assert.Equal(6D, pmt.Partida(ids("LP01")).GetDataDecimal("cant_cert"))
                 Reabrir()
                 pmt.Cerrar()
             End Sub)
    End Sub

    ' Milestones added in frmHitos (opened from the time planning), each dated through frmDate,
    ' are saved to the budget and listed in date order.
    <Fact>
    Public Sub Hitos_de_la_obra_se_guardan_por_fecha()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Dim ids = AbrirPartida(dir, "codigo")
                 Dim plan = Formas.frmTimePlanning
                 plan.Show()
                 plan.btHitos.PerformClick()
                 Dim hitos = Formas.frmHitos
                 Assert.True(isOpen("frmHitos"))
                 For Each h In {New With {.Texto = "Estructura", .Fecha = New Date(2027, 4, 30)},
                                New With {.Texto = "Cimentación", .Fecha = New Date(2027, 3, 15)}}
                     hitos.btAñadir.PerformClick()
                     hitos.tbDescripcionHito.Text = h.Texto
                     hitos.btAsignarFechaHito.PerformClick()
                     Formas.frmDate.MonthCalendar1.SetDate(h.Fecha)
                     Formas.frmDate.btConfirmar.PerformClick()
                     hitos.cbCapituloHito.Text = "C01"
                     hitos.btAplicar.PerformClick()
                 Next
                 Assert.Equal("Cimentación", hitos.FlexGrid.GetDataDisplay(1, "descripcion"))
                 Assert.Equal("Estructura", hitos.FlexGrid.GetDataDisplay(2, "descripcion"))
                 ' Add cancelled on an empty row: Modify stays off there and the form stays open.
                 hitos.FlexGrid.Row = 5
                 hitos.btAñadir.PerformClick()
                 hitos.btCancelar.PerformClick()
                 hitos.btModificar.PerformClick()
                 Assert.True(isOpen("frmHitos"))
                 hitos.Close()
                 plan.Close()
                 Reabrir()
                 Dim dv As New DataView(pmt.dataset.Tables("Hitos"), "", "[posicion]", DataViewRowState.CurrentRows)
                 Assert.Equal(2, dv.Count)
                 Assert.Equal("Cimentación", dv(0)("descripcion"))
                 Assert.Equal("30/04/2027", dv(1)("fecha").ToString)
                 Assert.Equal(ids("C01"), CLng(dv(1)("capitulo")))
                 pmt.Cerrar()
             End Sub)
    End Sub

End Class
