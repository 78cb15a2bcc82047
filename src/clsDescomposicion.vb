' Manages the child lines of one parent concept in a budget: each row of the Descomposiciones
' table links the parent (padre) to a child concept (hijo) at an ordered posicion and carries its
' quantities and amounts. The constructor loads those rows into the shared dataset of the owning
' clsPMTv8 and exposes them through a DataView sorted by posicion, and every other member walks
' that view by index. Chapters are handled recursively through the child concept's own
' Descomposicion, so filtering, price operations, renaming and pasting all descend the whole tree.
' Percentage lines take their quantity from sums of the lines placed before them. Pasting copies
' lines from the same or another budget, shifting positions and writing undo entries as it goes.
Imports System.Data.DataRow
Imports System.Data.DataTable

Public Class clsDescomposicion


    ''' <summary>
    ''' Owning budget object: every lookup of concepts and lines, every SQL statement and the shared
    ''' dataset go through it.
    ''' </summary>
    Dim pmt_padre As clsPMTv8
    ''' <summary>
    ''' Key of the parent concept whose lines this object covers; PegarPartidas and the undo helpers
    ''' treat 0 as the root level, which has no parent concept.
    ''' </summary>
    Dim idPadre As Long

    ''' <summary>
    ''' Filtered and sorted view over the shared Descomposiciones table, where index 0 is the line
    ''' with the lowest posicion. PegarLineasMC also reads this field on another instance to pair
    ''' that instance's rows with this one's.
    ''' </summary>
    Public data_view As DataView

    Public Sub New(ByVal padre As Long, ByRef pmtPadre As clsPMTv8)
        idPadre = padre
        pmt_padre = pmtPadre

        ' UpdateDataSet runs on the table before FillDataSet adds this parent's rows to it; keep
        ' that order, since the view built below reads whatever the shared table holds after both
        ' calls.
        pmt_padre.UpdateDataSet("Descomposiciones")
        ' padre is a Long, so it goes into the SQL as a plain number.
        Dim sql As String = "SELECT * FROM Descomposiciones WHERE [padre]=" & padre
        pmt_padre.FillDataSet("Descomposiciones", sql)

        data_view = New DataView(pmt_padre.dataset.Tables("Descomposiciones"))
        ' The same filter is applied again on the view so that rows of other parents held in the
        ' shared table stay out of it.
        data_view.RowFilter = "[padre]=" & padre
        ' Sorting by posicion is what lets ultimaPosicion, CalcularSuma, esCorrectaPosicionalmente
        ' and the percentage logic treat view indexes as positional order.
        data_view.Sort = "[posicion]"
    End Sub

    ''' <summary>
    ''' The For loops in this class evaluate this count only once, at their start, while the While
    ''' loops in CalcularSuma, CalcularSumaFiltro and esCorrecta call it again on every pass.
    ''' </summary>
    Public Function numeroHijos() As Integer
        Return data_view.Count
    End Function

    ''' <summary>
    ''' Highest posicion among the lines, read from the last row because the view is sorted. It is 0
    ''' when there are no lines, so a first insert lands at position 1; with positions 1, 2 and 5 it
    ''' returns 5.
    ''' </summary>
    Public Function ultimaPosicion() As Integer
        If numeroHijos() = 0 Then
            Return 0
        Else
            Return data_view.Item(numeroHijos() - 1).Item("posicion")
        End If
    End Function

    ''' <summary>
    ''' Adds a line for concept id_codigoCI at the end of the breakdown unless a line already points
    ''' to it. The new line's cant_real is the parent concept's own price and its imp_real is that
    ''' quantity times valorCI: with a parent price of 200 and valorCI 0.03, the line gets cant_real
    ''' 200 and imp_real 6.
    ''' </summary>
    Public Sub InsertarCI(ByVal id_codigoCI As Long, ByVal valorCI As Decimal)

        ' A call with a concept that is already present returns without changing anything.
        For i = 0 To numeroHijos() - 1
            If CLng(data_view.Item(i).Item("hijo")) = id_codigoCI Then
                Return
            End If
        Next

        Dim id_nueva_partida As Long
        Dim partida As clsPartida
        ' Using position ultimaPosicion() + 1 keeps the new line after every existing one, so no
        ' other line has to be shifted.
        id_nueva_partida = pmt_padre.CrearNuevaPartida(idPadre, id_codigoCI, ultimaPosicion() + 1)
        partida = pmt_padre.Partida(id_nueva_partida)

        Dim concepto As clsConcepto = pmt_padre.Concepto(idPadre)
        ' The price comes from the parent concept (idPadre), not from the concept being inserted.
        Dim precio As Decimal = concepto.GetDataPrecio
        ' The quantity is rounded to decDRS decimals first, so the decDI-rounded amount below is
        ' computed from the already rounded quantity.
        Dim cant_pres As Decimal = modTools.RoundDec(precio, decDRS)
        partida.SetDataDecimal("cant_real", cant_pres)
        Dim imp_pres As Decimal = modTools.RoundDec(cant_pres * valorCI, decDI)
        partida.SetDataDecimal("imp_real", imp_pres)
    End Sub

    ''' <summary>
    ''' Deletes every line of this breakdown through clsPartida.Eliminar.
    ''' </summary>
    Public Sub Eliminar()
        Dim id_hijo As Long
        ' Walks from the last index down, so that if deleting a line drops its row from the
        ' filtered view, the rows still to be visited keep their indexes.
        For i = numeroHijos() - 1 To 0 Step -1
            id_hijo = data_view.Item(i).Item("idx")
            pmt_padre.Partida(id_hijo).Eliminar()
            ' Lets the window process pending messages between lines during a long deletion.
            My.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Uses the same backward walk as Eliminar, but each line only clears its type quantities
    ''' through EliminarCantidadesTipo and stays in place.
    ''' </summary>
    Public Sub EliminarCantidadesTipo()
        Dim id_hijo As Long
        For i = numeroHijos() - 1 To 0 Step -1
            id_hijo = data_view.Item(i).Item("idx")
            pmt_padre.Partida(id_hijo).EliminarCantidadesTipo()
            My.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Uses the same backward walk, clearing only the real quantities of each line.
    ''' </summary>
    Public Sub EliminarCantidadesReal()
        Dim id_hijo As Long
        For i = numeroHijos() - 1 To 0 Step -1
            id_hijo = data_view.Item(i).Item("idx")
            pmt_padre.Partida(id_hijo).EliminarCantidadesReal()
            My.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Uses the same backward walk, clearing only the certified quantities of each line.
    ''' </summary>
    Public Sub EliminarCantidadesCert()
        Dim id_hijo As Long
        For i = numeroHijos() - 1 To 0 Step -1
            id_hijo = data_view.Item(i).Item("idx")
            pmt_padre.Partida(id_hijo).EliminarCantidadesCert()
            My.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' ToString of a null cell gives an empty string, so empty amounts are skipped. Any other
    ''' string is converted to Decimal implicitly, following the current culture's number format.
    ''' </summary>
    Public Function GetSumaTipo() As Decimal
        Dim importe_str As String
        Dim importe As Decimal = 0
        For i = 0 To data_view.Count - 1
            importe_str = data_view.Item(i).Item("imp_tipo").ToString
            If importe_str <> "" Then importe += importe_str
        Next
        Return importe
    End Function

    ''' <summary>
    ''' Uses the same null-skipping sum as GetSumaTipo, over imp_real.
    ''' </summary>
    Public Function GetSumaReal() As Decimal
        Dim importe_str As String
        Dim importe As Decimal = 0
        For i = 0 To data_view.Count - 1
            importe_str = data_view.Item(i).Item("imp_real").ToString
            If importe_str <> "" Then importe += importe_str
        Next
        Return importe
    End Function

    ''' <summary>
    ''' Uses the same null-skipping sum as GetSumaTipo, over imp_cert.
    ''' </summary>
    Public Function GetSumaCertificado() As Decimal
        Dim importe_str As String
        Dim importe As Decimal = 0
        For i = 0 To data_view.Count - 1
            importe_str = data_view.Item(i).Item("imp_cert").ToString
            If importe_str <> "" Then importe += importe_str
        Next
        Return importe
    End Function

    ''' <summary>
    ''' Reports whether any line under this parent, nested chapters included, passes the
    ''' coloured-code filter kept in the budget's other data. filtroCC picks which of the four cc/cg
    ''' column pairs to test, filtroTCC gives the text and filtroCCC the colour. A single matching
    ''' line anywhere is enough, but the loop still visits every line, so all sub-chapters are
    ''' walked.
    ''' </summary>
    Public Function CumpleFiltro() As Boolean
        Dim cumple_filtro As Boolean = False

        Dim id_hijo As Long
        Dim cc_val As String, cc_grado As String
        Dim concepto As clsConcepto
        ' The filter settings are read through the global pmt, not through pmt_padre.
        Dim texto_filtro As String = pmt.GetOtrosDatos("filtroTCC", "")
        Dim color_filtro As String = pmt.GetOtrosDatos("filtroCCC", "")
        Dim color_valor As Integer

        ' Colour names map to grade numbers 0 to 10, and Color maps to -1, meaning any non-zero
        ' grade. An empty or unrecognised name leaves color_valor at 0, which then behaves like
        ' Blanco.
        If color_filtro <> "" Then
            Select Case color_filtro
                Case "Color"
                    color_valor = -1
                Case "Blanco"
                    color_valor = 0
                Case "Amarillo"
                    color_valor = 1
                Case "Naranja"
                    color_valor = 2
                Case "Rosa"
                    color_valor = 3
                Case "Rojo"
                    color_valor = 4
                Case "Verde"
                    color_valor = 5
                Case "Azul"
                    color_valor = 6
                Case "Cyan"
                    color_valor = 7
                Case "Magenta"
                    color_valor = 8
                Case "Marrón"
                    color_valor = 9
                Case "Negro"
                    color_valor = 10
            End Select
        End If

        For i = 0 To data_view.Count - 1
            id_hijo = data_view.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(id_hijo)

            ' A chapter counts as matching when its own breakdown's CumpleFiltro finds a match,
            ' which in turn recurses further down.
            If concepto.esCapitulo Then
                If concepto.Descomposicion.CumpleFiltro Then cumple_filtro = True
            Else
                ' filtroCC holds a single value, so at most one of these four blocks runs for each
                ' line.
                If pmt.GetOtrosDatos("filtroCC", "") = "cc1" Then
                    cc_val = data_view.Item(i).Item("cc1").ToString
                    cc_grado = CStr(TInt(data_view.Item(i).Item("cg1").ToString))
                    ' A match needs both parts: the text equals the filter, or the filter is
                    ' '(cualquier texto)' and the cell is not empty; and the grade equals the
                    ' colour, or the colour is -1 and the grade is not zero. For example, with
                    ' text '(cualquier texto)' and colour Rojo (4), a line with cc1 'A' and cg1 4
                    ' matches, while one with cg1 0 does not.
                    If (cc_val = texto_filtro Or (texto_filtro = "(cualquier texto)" And cc_val <> "")) And ((cc_grado = color_valor) Or (color_valor = -1 And cc_grado <> 0)) Then cumple_filtro = True
                End If
                If pmt.GetOtrosDatos("filtroCC", "") = "cc2" Then
                    cc_val = data_view.Item(i).Item("cc2").ToString
                    cc_grado = CStr(TInt(data_view.Item(i).Item("cg2").ToString))
                    If (cc_val = texto_filtro Or (texto_filtro = "(cualquier texto)" And cc_val <> "")) And ((cc_grado = color_valor) Or (color_valor = -1 And cc_grado <> 0)) Then cumple_filtro = True
                End If
                If pmt.GetOtrosDatos("filtroCC", "") = "cc3" Then
                    cc_val = data_view.Item(i).Item("cc3").ToString
                    cc_grado = CStr(TInt(data_view.Item(i).Item("cg3").ToString))
                    If (cc_val = texto_filtro Or (texto_filtro = "(cualquier texto)" And cc_val <> "")) And ((cc_grado = color_valor) Or (color_valor = -1 And cc_grado <> 0)) Then cumple_filtro = True
                End If
                If pmt.GetOtrosDatos("filtroCC", "") = "cc4" Then
                    cc_val = data_view.Item(i).Item("cc4").ToString
                    cc_grado = CStr(TInt(data_view.Item(i).Item("cg4").ToString))
                    If (cc_val = texto_filtro Or (texto_filtro = "(cualquier texto)" And cc_val <> "")) And ((cc_grado = color_valor) Or (color_valor = -1 And cc_grado <> 0)) Then cumple_filtro = True
                End If
            End If
        Next

        Return cumple_filtro
    End Function

    ''' <summary>
    ''' Recomputes the quantity and amount of every percentage line from the lines above it. A code
    ''' containing '%' uses the text before it as a mask and sums imp_real over lines from position
    ''' 1 up to just before the percentage line whose concept code starts with that mask. Otherwise
    ''' the text before '&amp;' is the mask, and the range starts at the previous '&amp;' line's
    ''' position, or at 0 for the first one. An empty mask matches every code, because StartsWith
    ''' with an empty string is true.
    ''' </summary>
    Public Sub ActualizarPorcentajes()

        Dim cantidad As Decimal
        Dim factor As Decimal
        Dim cant_real_act As Decimal, cant_real_new As Decimal
        Dim imp_real_act As Decimal, imp_real_new As Decimal
        Dim idx_partida As Long, id_concepto As Long, pos_ini_pct As Integer
        Dim concepto As clsConcepto
        Dim partida As clsPartida

        Dim cad_ptje As String
        Dim mascara As String
        Dim pos_inicio As Integer = 0

        For i = 0 To numeroHijos() - 1
            idx_partida = data_view.Item(i).Item("idx")
            partida = pmt_padre.Partida(idx_partida)
            id_concepto = data_view.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(id_concepto)
            ' The line's own position bounds the sum, so only lines placed before it count.
            pos_ini_pct = data_view.Item(i).Item("posicion")

            If concepto.esPorcentaje Then
                cad_ptje = concepto.GetDataCodigo
                If cad_ptje.Contains("%") Then
                    mascara = cad_ptje.Substring(0, cad_ptje.IndexOf("%"))
                    ' Example: code 'MO%' at position 5 sums imp_real over the lines at positions
                    ' 1 to 4 whose code begins with MO.
                    cantidad = CalcularSuma(mascara, 1, pos_ini_pct - 1)
                Else
                    mascara = cad_ptje.Substring(0, cad_ptje.IndexOf("&"))
                    ' CalcularSuma treats pos_inicio as inclusive, so the previous '&' line itself
                    ' is counted if its code matches the mask.
                    cantidad = CalcularSuma(mascara, pos_inicio, pos_ini_pct - 1)
                    ' The next '&' line then sums only from this position onward, which gives
                    ' chained partial percentages.
                    pos_inicio = pos_ini_pct
                End If

                ' Here the quantity is rounded to decDI.
                cant_real_new = modTools.RoundDec(cantidad, decDI)

                factor = partida.GetDataDecimal("factor")
                ' A stored factor of 0 is read as 1, so lines that have no factor are not zeroed.
                If factor = 0 Then factor = 1

                cant_real_act = partida.GetDataDecimal("cant_real")
                imp_real_act = partida.GetDataDecimal("imp_real")

                Dim precio_pct As Decimal = concepto.GetDataPrecio()
                ' The amount is round(round(quantity times factor, decDRS) times the percentage
                ' concept's price, decDI). Example: a sum of 2500 with factor 1 and price 0.03
                ' gives cant_real 2500 and imp_real 75.
                imp_real_new = modTools.RoundDec(modTools.RoundDec(cant_real_new * factor, decDRS) * precio_pct, decDI)
                ' Values are written only when one of them changed, so an unchanged line triggers
                ' no SetData calls.
                If cant_real_new <> cant_real_act Or imp_real_new <> imp_real_act Then
                    partida.SetDataDecimal("cant_real", cant_real_new)
                    partida.SetDataDecimal("imp_real", imp_real_new)
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Follows the same walk as ActualizarPorcentajes, with three differences: the sum comes from
    ''' CalcularSuma_v6, which divides it by 100; no factor is applied; and the quantity is rounded
    ''' to decDRS.
    ''' </summary>
    Public Sub ActualizarPorcentajes_v6()
        Dim cantidad As Decimal
        Dim cant_real_act As Decimal, cant_real_new As Decimal
        Dim imp_real_new As Decimal
        Dim idx_partida As Long, id_concepto As Long, pos_ini_pct As Integer
        Dim concepto As clsConcepto
        Dim partida As clsPartida

        Dim cad_ptje As String
        Dim mascara As String
        Dim pos_inicio As Integer = 0

        For i = 0 To numeroHijos() - 1
            idx_partida = data_view.Item(i).Item("idx")
            partida = pmt_padre.Partida(idx_partida)
            id_concepto = data_view.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(id_concepto)
            pos_ini_pct = data_view.Item(i).Item("posicion")

            If concepto.esPorcentaje Then
                cad_ptje = concepto.GetDataCodigo
                If cad_ptje.Contains("%") Then
                    mascara = cad_ptje.Substring(0, cad_ptje.IndexOf("%"))
                    cantidad = CalcularSuma_v6(mascara, 1, pos_ini_pct - 1)
                Else
                    mascara = cad_ptje.Substring(0, cad_ptje.IndexOf("&"))
                    cantidad = CalcularSuma_v6(mascara, pos_inicio, pos_ini_pct - 1)
                    pos_inicio = pos_ini_pct
                End If

                ' Example: lines summing 2500 give cant_real 25, and with a price of 3 the amount
                ' becomes 75.
                cant_real_new = modTools.RoundDec(cantidad, decDRS)

                cant_real_act = partida.GetDataDecimal("cant_real")
                ' Both values are written only when the quantity changed, so a change in the
                ' percentage concept's price alone leaves imp_real as it was.
                If cant_real_new <> cant_real_act Then

                    Dim precio_pct As Decimal = concepto.GetDataPrecio()
                    imp_real_new = modTools.RoundDec(cant_real_new * precio_pct, decDI)

                    partida.SetDataDecimal("cant_real", cant_real_new)
                    partida.SetDataDecimal("imp_real", imp_real_new)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gives each non-percentage leaf reached from this breakdown a concept of its own. A fresh
    ''' copy is created for each line and the line is pointed at it, while children that have lines
    ''' are walked recursively; percentage lines are left untouched.
    ''' </summary>
    Public Sub RenombrarElementosUnitarios()
        Dim pos_inicio As Integer = 0

        Dim id_concepto As Long, id_partida As Long
        Dim concepto As clsConcepto

        For i = 0 To numeroHijos() - 1
            id_partida = data_view.Item(i).Item("idx")
            Dim partida As clsPartida = pmt_padre.Partida(id_partida)
            id_concepto = data_view.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(id_concepto)
            Dim pos_ini As Integer = data_view.Item(i).Item("posicion")

            If Not concepto.esPorcentaje Then
                Dim cod As String, cod_orig As String
                cod = concepto.GetDataCodigo()
                cod_orig = cod

                Dim descomposicion As clsDescomposicion = concepto.Descomposicion()
                ' A child with no lines of its own counts as a leaf and gets the copy; any other
                ' child is descended into instead.
                If descomposicion.numeroHijos() = 0 Then
                    Dim id_nuevo As Long = pmt_padre.CrearNuevoConcepto
                    Dim nuevo As clsConcepto = pmt_padre.Concepto(id_nuevo)
                    Dim idx As Integer = 0
                    With nuevo
                        ' The copy's code is 'N0' plus the original code, then N1, N2 and so on
                        ' until an unused code is found. For an original code A1 with N0A1 already
                        ' taken, the copy becomes N1A1.
                        .datos.codigo = "N0" & cod_orig
                        Do While pmt_padre.ExisteConcepto(.datos.codigo)
                            idx += 1
                            .datos.codigo = "N" & idx & cod_orig
                        Loop
                        .datos.ud = concepto.GetDataUnidades()
                        .datos.textocorto = concepto.GetDataTextoCorto()
                        .datos.resumen = concepto.GetDataString("resumen")
                        .datos.textolargo = concepto.GetDataTextoLargo()
                        .datos.precio = concepto.GetDataPrecio()
                        .datos.es_capitulo = False
                        .datos.contiene_subcapitulos = False
                        .datos.tipo = concepto.GetDataTipo()
                        ' The copy starts with depth 0, no attachments and a use count of 1, since
                        ' only this line points at it.
                        .datos.profundidad = 0
                        .datos.adjuntos = ""

                        .datos.info = concepto.GetDataString("info")
                        .datos.formato = concepto.GetDataString("formato")

                        .datos.uso = 1
                        ' SetDatos is called only after every datos field above has been filled.
                        nuevo.SetDatos()
                    End With
                    ' Repointing hijo keeps padre and posicion, so the line stays in this view at
                    ' the same place.
                    partida.SetDataLong("hijo", id_nuevo)
                    pmt_padre.UpdateDataSet("Descomposiciones")
                Else
                    'Ha de resolver sus elementos, bien nuevos, bien reusando otros ya renombrados
                    descomposicion.RenombrarElementosUnitarios()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies one arithmetic operation with factor to the price of every leaf concept under this
    ''' parent, descending into chapters with the same hechos list. '*' and '/' round the result to
    ''' decDUO, while '+' and '-' do not round; any other operation string writes the price back
    ''' unchanged. With '/', the factor must not be zero, because Decimal division by zero throws.
    ''' Example: a price of 10 with '*' and 1.05 becomes 10.5.
    ''' </summary>
    Public Sub Operar(ByVal operacion As String, ByVal factor As Decimal, Optional ByVal hechos As List(Of Long) = Nothing)
        Dim id_hijo As Long
        Dim concepto As clsConcepto
        Dim precio As Decimal
        ' An item used in several chapters has one price: it is operated on once.
        If hechos Is Nothing Then hechos = New List(Of Long)
        For i = 0 To numeroHijos() - 1
            id_hijo = data_view.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(id_hijo)
            If concepto.esCapitulo Then
                ' Chapters are not added to hechos, so a chapter reached twice is walked twice,
                ' but its leaves are skipped the second time.
                concepto.Descomposicion.Operar(operacion, factor, hechos)
            ElseIf Not hechos.Contains(id_hijo) Then
                hechos.Add(id_hijo)
                precio = concepto.GetDataPrecio()
                Select Case operacion
                    Case "*"
                        precio = modTools.RoundDec(precio * factor, decDUO)
                    Case "/"
                        precio = modTools.RoundDec(precio / factor, decDUO)
                    Case "+"
                        precio = precio + factor
                    Case "-"
                        precio = precio - factor
                End Select
                ' When isOverFlow rejects the result, nothing is written: both the price and the
                ' esNuevo flag stay as they were.
                If Not modTools.isOverFlow(precio) Then
                    concepto.SetDataDecimal("precio", precio)
                    concepto.SetDataBoolean("esNuevo", True)
                End If
            End If
            My.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Raises the depth of each child concept to at least profundidad through
    ''' clsConcepto.SetProfundidad. Children that are already deeper keep their depth, so each ends
    ''' at the larger of the two values.
    ''' </summary>
    Public Sub SetProfundidad(ByVal profundidad As Integer)
        Dim id_hijo As Long
        Dim concepto As clsConcepto
        Dim prof As Integer
        For i = 0 To numeroHijos() - 1

            id_hijo = data_view.Item(i).Item("hijo")

            ' Lines with a child id of 0 or less are skipped.
            If id_hijo > 0 Then
                concepto = pmt_padre.Concepto(id_hijo)

                prof = concepto.GetDataInteger("prof")

                If prof < profundidad Then concepto.SetProfundidad(profundidad)
            End If

            My.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Passes tipo to SetNaturaleza on every child concept, chapters included, with no filtering
    ''' here.
    ''' </summary>
    Public Sub SetNaturaleza(ByVal tipo As String)
        Dim id_hijo As Long
        Dim concepto As clsConcepto
        For i = 0 To numeroHijos() - 1
            id_hijo = data_view.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(id_hijo)
            concepto.SetNaturaleza(tipo)
            My.Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Sums imp_real over the lines whose position lies between pos_inicial and pos_final, both
    ''' inclusive, and whose child concept's code starts with mascara, converting each cell through
    ''' TDec. The first loop skips rows below pos_inicial; because the view is sorted, the second
    ''' loop can stop at the first row past pos_final.
    ''' </summary>
    Public Function CalcularSuma(ByVal mascara As String, ByVal pos_inicial As Integer, ByVal pos_final As Integer) As Decimal
        Dim id_concepto As Long
        Dim concepto As clsConcepto
        Dim total As Decimal = 0
        Dim str_importe As String
        Dim cod As String
        ' Row 0 is read before any count check. Every caller in this class reaches this from a
        ' percentage line of this breakdown, so at least that row exists.
        Dim pos As Integer = data_view.Item(0).Item("posicion")
        Dim i As Integer = 0

        While i < numeroHijos() And pos < pos_inicial
            i += 1
            pos = data_view.Item(i).Item("posicion")
        End While

        ' Lines placed after pos_final are never reached, which is why callers pass the percentage
        ' line's position minus 1.
        While i < numeroHijos() And pos <= pos_final
            id_concepto = data_view.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(id_concepto)
            cod = concepto.GetDataCodigo()
            If cod.StartsWith(mascara) Then
                str_importe = data_view.Item(i).Item("imp_real").ToString
                total += modTools.TDec(str_importe)
            End If
            i += 1
            pos = data_view.Item(i).Item("posicion")
        End While

        Return (total)

    End Function

    ''' <summary>
    ''' Sums the column named by tipo, such as imp_tipo, imp_real or imp_cert, over the leaf lines
    ''' that pass the same coloured-code filter as CumpleFiltro, and adds the filtered totals of
    ''' nested chapters recursively. Unlike in CumpleFiltro, the grade is kept here as an Integer.
    ''' </summary>
    Public Function CalcularSumaFiltro(ByVal tipo As String) As Decimal
        Dim id_concepto As Long
        Dim concepto As clsConcepto
        Dim total As Decimal = 0
        Dim i As Integer = 0
        Dim str_importe As String

        Dim tcc As String = pmt.GetOtrosDatos("filtroTCC", "")
        Dim cc_val As String, cc_grado As Integer
        Dim cumple As Boolean
        Dim color As Integer
        Dim cod As String

        Dim color_filtro As String = pmt.GetOtrosDatos("filtroCCC", "")
        ' Uses the same mapping as CumpleFiltro: 0 to 10 by name, -1 for Color, and 0 when the
        ' name is empty or unknown.
        If color_filtro <> "" Then
            Select Case color_filtro
                Case "Color"
                    color = -1
                Case "Blanco"
                    color = 0
                Case "Amarillo"
                    color = 1
                Case "Naranja"
                    color = 2
                Case "Rosa"
                    color = 3
                Case "Rojo"
                    color = 4
                Case "Verde"
                    color = 5
                Case "Azul"
                    color = 6
                Case "Cyan"
                    color = 7
                Case "Magenta"
                    color = 8
                Case "Marrón"
                    color = 9
                Case "Negro"
                    color = 10
            End Select
        End If

        While i < numeroHijos()
            id_concepto = data_view.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(id_concepto)
            cod = concepto.GetDataCodigo()
            ' For a chapter, only its filtered children are added, not the chapter line's own
            ' amount.
            If concepto.esCapitulo Then
                total += concepto.Descomposicion().CalcularSumaFiltro(tipo)
            Else
                cumple = False
                If pmt.GetOtrosDatos("filtroCC", "") = "cc1" Then
                    cc_val = data_view.Item(i).Item("cc1").ToString
                    cc_grado = TInt(data_view.Item(i).Item("cg1").ToString)
                    If (cc_val = tcc Or (tcc = "(cualquier texto)" And cc_val <> "")) And ((cc_grado = color) Or (color = -1 And cc_grado <> 0)) Then cumple = True
                End If
                If pmt.GetOtrosDatos("filtroCC", "") = "cc2" Then
                    cc_val = data_view.Item(i).Item("cc2").ToString
                    cc_grado = TInt(data_view.Item(i).Item("cg2").ToString)
                    If (cc_val = tcc Or (tcc = "(cualquier texto)" And cc_val <> "")) And ((cc_grado = color) Or (color = -1 And cc_grado <> 0)) Then cumple = True
                End If
                If pmt.GetOtrosDatos("filtroCC", "") = "cc3" Then
                    cc_val = data_view.Item(i).Item("cc3").ToString
                    cc_grado = TInt(data_view.Item(i).Item("cg3").ToString)
                    If (cc_val = tcc Or (tcc = "(cualquier texto)" And cc_val <> "")) And ((cc_grado = color) Or (color = -1 And cc_grado <> 0)) Then cumple = True
                End If
                If pmt.GetOtrosDatos("filtroCC", "") = "cc4" Then
                    cc_val = data_view.Item(i).Item("cc4").ToString
                    cc_grado = TInt(data_view.Item(i).Item("cg4").ToString)
                    If (cc_val = tcc Or (tcc = "(cualquier texto)" And cc_val <> "")) And ((cc_grado = color) Or (color = -1 And cc_grado <> 0)) Then cumple = True
                End If

                ' A line adds its amount only if it passed the test on the cc column chosen by
                ' filtroCC.
                If cumple Then
                    str_importe = data_view.Item(i).Item(tipo).ToString
                    total += modTools.TDec(str_importe)
                End If
            End If
            i += 1
        End While

        Return (total)
    End Function


    ''' <summary>
    ''' Identical to CalcularSuma except that the total is divided by 100 before it is returned, so
    ''' a sum of 2500 returns 25.
    ''' </summary>
    Public Function CalcularSuma_v6(ByVal mascara As String, ByVal pos_inicial As Integer, ByVal pos_final As Integer) As Decimal
        Dim id_concepto As Long
        Dim concepto As clsConcepto
        Dim total As Decimal = 0
        Dim str_importe As String
        Dim cod As String
        Dim pos As Integer = data_view.Item(0).Item("posicion")
        Dim i As Integer = 0

        While i < numeroHijos() And pos < pos_inicial
            i += 1
            pos = data_view.Item(i).Item("posicion")
        End While

        While i < numeroHijos() And pos <= pos_final
            id_concepto = data_view.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(id_concepto)
            cod = concepto.GetDataCodigo()
            If cod.StartsWith(mascara) Then
                str_importe = data_view.Item(i).Item("imp_real").ToString
                total += modTools.TDec(str_importe)
            End If
            i += 1
            pos = data_view.Item(i).Item("posicion")
        End While

        Return (total / 100)
    End Function

    ''' <summary>
    ''' Adds imp_tipo, imp_real and imp_cert over the lines into the shared total_tipo, total_real
    ''' and total_cert instead of returning them. Callers read those three right after the call,
    ''' because any later CalcularTotales, including one on a child breakdown, overwrites them.
    ''' </summary>
    Public Sub CalcularTotales()
        Dim str_importe_tipo As String, str_importe_real As String, str_importe_cert As String
        Dim importe_tipo As Decimal, importe_real As Decimal, importe_cert As Decimal

        ' The totals are reset before summing, so an empty breakdown leaves all three at 0.
        total_tipo = 0
        total_real = 0
        total_cert = 0

        For i = 0 To data_view.Count - 1
            str_importe_tipo = data_view.Item(i).Item("imp_tipo").ToString
            str_importe_real = data_view.Item(i).Item("imp_real").ToString
            str_importe_cert = data_view.Item(i).Item("imp_cert").ToString

            ' Empty strings come from null cells and are skipped; other values are converted to
            ' Decimal implicitly.
            If str_importe_tipo <> "" Then
                importe_tipo = str_importe_tipo
                total_tipo += importe_tipo
            End If
            If str_importe_real <> "" Then
                importe_real = str_importe_real
                total_real += importe_real
            End If
            If str_importe_cert <> "" Then
                importe_cert = str_importe_cert
                total_cert += importe_cert
            End If
        Next


    End Sub

    ''' <summary>
    ''' Opens a slot at posicion by moving every line of this parent at that position or later one
    ''' step down: positions 1, 2, 3 with posicion 2 become 1, 3, 4. The undo record is saved before
    ''' the SQL runs, and the change goes through SQL rather than through data_view.
    ''' </summary>
    Public Sub IncrementarPosiciones(ByVal posicion As Integer)
        SaveUndo_IncrementarPosiciones(posicion)
        Dim cadena As String
        cadena = "UPDATE Descomposiciones SET [posicion]=[posicion]+1 WHERE [padre]=" & idPadre & " AND [posicion]>=" & posicion
        pmt_padre.Ejecutar(cadena)

    End Sub

    ''' <summary>
    ''' Closes a gap by moving every line after posicion one step up: positions 1, 3, 4 with
    ''' posicion 2 become 1, 2, 3. The line at posicion itself is not moved, so this reverses
    ''' IncrementarPosiciones for the same value.
    ''' </summary>
    Public Sub DecrementarPosiciones(ByVal posicion As Integer)
        SaveUndo_DecrementarPosiciones(posicion)
        Dim cadena As String
        cadena = "UPDATE Descomposiciones SET [posicion]=[posicion]-1 WHERE [padre]=" & idPadre & " AND [posicion]>" & posicion
        pmt_padre.Ejecutar(cadena)

    End Sub

    ''' <summary>
    ''' Appends a line after the last one, pointing to a new concept coded '_MATAUX' plus numero,
    ''' with unit Ud, type '0', the given price and the given depth. The line gets quantity 1 and
    ''' factor 1, so its imp_real equals precio.
    ''' </summary>
    Public Sub AñadirMaterialAuxiliar(ByVal precio As Decimal, ByVal numero As Integer, ByVal profundidad As Integer)
        Dim pos As Integer

        If Me.numeroHijos = 0 Then
            pos = 1
        Else
            ' Uses the same rule as ultimaPosicion() + 1, computed inline.
            pos = CInt(Me.data_view.Item(numeroHijos() - 1).Item("posicion")) + 1
        End If

        Dim id_cod_mat As Long
        id_cod_mat = pmt_padre.CrearNuevoConcepto

        Dim c_mat As clsConcepto = pmt_padre.Concepto(id_cod_mat)

        With c_mat
            .datos.codigo = "_MATAUX" & CStr(numero)
            .datos.ud = "Ud"
            .datos.textocorto = "Material Auxiliar"
            .datos.resumen = ""
            .datos.textolargo = ""
            .datos.precio = precio
            .datos.es_capitulo = False
            .datos.contiene_subcapitulos = False
            .datos.tipo = "0"
            .datos.uso = 1
            .datos.adjuntos = ""
            .datos.profundidad = profundidad
            c_mat.SetDatos()
        End With

        Dim id_idx As Long
        id_idx = pmt_padre.CrearNuevaPartida(Me.idPadre, id_cod_mat, pos)

        'Establece la cantidad de material auxiliar (1)
        Dim partida As clsPartida
        partida = pmt_padre.Partida(id_idx)
        partida.SetDataDecimal("cant_real", 1)
        partida.SetDataDecimal("factor", 1)
        partida.SetDataDecimal("imp_real", precio)
    End Sub

    ''' <summary>
    ''' Pastes the lines listed in the CopyPaste settings into this breakdown, starting at
    ''' posicion_inicial and moving later lines down one position for each pasted line. A source
    ''' line's concept is reused when its code already exists here, except that chapters get a new
    ''' code outside a price base; otherwise the concept is downloaded from the source budget.
    ''' Quantities, measurement lines and certification lines are then copied, and amounts are
    ''' recomputed at the pasted concept's price. Problems are collected in cadena_log and shown in
    ''' one message at the end.
    ''' </summary>
    Public Sub PegarPartidas(ByVal posicion_inicial As Integer)
        ' The source budget path defaults to this budget's own path when the setting is missing;
        ' the source is opened as a separate clsPMTv8 even when both paths are the same.
        Dim ruta_origen As String = GetSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt_padre.rutaPresupuesto)
        Dim pmt_origen As New clsPMTv8(ruta_origen, ruta_origen)
        Dim insert_cod_mat As Boolean
        ' insert_cod_mat decides whether type quantities and amounts are copied. They are never
        ' copied into a price base, always copied within the same budget, and copied across
        ' budgets only when this budget has no certifications and the source has at most one.
        If Me.pmt_padre.esBasePrecios Then
            insert_cod_mat = False
        Else
            If ruta_origen = pmt_padre.rutaPresupuesto Then
                insert_cod_mat = True
            Else
                ' Si hay certificaciones tampoco se permite
                If num_cert > 0 Then
                    insert_cod_mat = False
                Else
                    If CInt(pmt_origen.GetOtrosDatos("numCert", "0")) > 1 Then
                        insert_cod_mat = False
                    Else
                        insert_cod_mat = True
                    End If
                End If
            End If
        End If
        Dim nodo As String, id_linea As Long
        Dim id_partida_padre As Long, id_partida_hijo As Long
        Dim n_hijos As Integer, n_padre As Integer
        Dim puede_pegar As Boolean
        Dim pos_nuevo_partida As Long
        Dim lineas_d_origen As String
        ' The list is a route string, read from its first node with GetFirstNode and shortened
        ' with GetRightRoute until only '/' is left; '/' is also the default when nothing was
        ' copied.
        lineas_d_origen = GetSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")
        Dim cadena_log As String
        cadena_log = ""
        'Insertar nueva partida
        '----------------------
        Dim pos_partida As Integer
        pos_partida = posicion_inicial
        Dim concepto, concepto_hijo, concepto_existente As clsConcepto

        numero_partidas_pegadas = 0

        ' Progress advances in steps of 100 per line, and GetProfRoute minus 1 is taken as the
        ' number of lines.
        Dim total_partidas As Integer = GetProfRoute(lineas_d_origen) - 1
        frmMain.IniciarBarraProgreso(total_partidas * 100)
        Dim progress_pct As Integer
        Dim total_pegado As Decimal, cantidad_pegada As Decimal
        Dim concepto_pegado As String

        While lineas_d_origen <> "/"
            ' The parent concept is read again on every pass; the Conceptos table is cleared at
            ' the end of each pass.
            concepto = pmt_padre.Concepto(Me.idPadre)

            progress_pct = (numero_partidas_pegadas) * 100
            frmMain.AsignarPorcentajeProgreso(progress_pct)

            id_linea = GetFirstNode(lineas_d_origen)
            ' Source line ids that no longer exist are skipped without adding anything to the log.
            If pmt_origen.ExistePartida(id_linea) Then
                'Obtener datos origen
                Dim partida_hijo As clsPartida = pmt_origen.Partida(id_linea)
                id_partida_hijo = partida_hijo.GetDataLong("hijo")


                If pmt_origen.ExisteConcepto(id_partida_hijo) Then
                    concepto_hijo = pmt_origen.Concepto(id_partida_hijo)
                    concepto_pegado = concepto_hijo.GetDataCodigo()

                    ' Pasting into the budget held by xp_pmt skips the chapter check. Elsewhere, a
                    ' chapter may only go under a parent that contains sub-chapters and a plain
                    ' line only under one that does not, unless permitir_mezclar is set.
                    If Me.pmt_padre.rutaPresupuesto = xp_pmt.rutaPresupuesto Then
                        puede_pegar = True
                    Else
                        If concepto_hijo.esCapitulo Then
                            'Se pega un capítulo
                            puede_pegar = concepto.contieneSubcapitulos Or permitir_mezclar
                        Else
                            'Se pega una partida, no un capítulo
                            puede_pegar = Not concepto.contieneSubcapitulos Or permitir_mezclar
                        End If
                    End If
                Else
                    ' A line whose concept is missing in the source is rejected and logged with an
                    ' empty code.
                    puede_pegar = False
                    concepto_hijo = Nothing
                    concepto_pegado = ""
                End If

                If puede_pegar Then
                    'Añadir nueva partida
                    IncrementarPosiciones(pos_partida)

                    ' The slot has already been opened above, so each path below either creates
                    ' the line at pos_partida or undoes the shift.
                    If pmt_padre.ExisteConcepto(concepto_pegado) Then
                        If pmt_padre.Concepto(concepto_pegado).esCapitulo Then
                            If pmt_padre.esBasePrecios Then
                                id_partida_padre = pmt_padre.Concepto(concepto_pegado).GetDataLong("idx")
                            Else
                                ' Finds a free code by adding a suffix. The loop checks X_0, then
                                ' X_0 again, then X_1, X_2 and so on, so with X_0 and X_1 taken
                                ' the chapter is copied as X_2.
                                Dim i As Integer = 0
                                Dim cad As String = concepto_pegado & "_0"
                                Do While pmt_padre.ExisteConcepto(cad)
                                    cad = concepto_pegado & "_" & i
                                    i += 1
                                Loop
                                frmMain.DesactivarBarraProgreso()
                                cadena_log &= vbCrLf & "El capítulo " & concepto_pegado & " ya existía en la obra actual. " & vbCrLf & "Se copió con el siguiente código: " & cad
                                frmMain.ActivarBarraProgreso()
                                ' The source chapter is downloaded under the new code, and the
                                ' pasted line points at that copy.
                                pmt_padre.DescargarConcepto(pmt_origen, concepto_pegado, cad, progress_pct, (numero_partidas_pegadas + 1) * 100)
                                id_partida_padre = pmt_padre.Concepto(cad).GetDataLong("idx")
                            End If
                        Else
                            'Como ya existe el concepto, simplemente se incrementa su uso
                            concepto_existente = pmt_padre.Concepto(concepto_pegado)
                            ' Reusing an existing concept counts one more use of it; the
                            ' self-paste check below takes this back.
                            concepto_existente.Sumar1Aparicion()
                            ' When version_super_usuario is set, the budgets differ and the two
                            ' decompositions of this code are not equal, the local concept is
                            ' either replaced (pegado_especial set and the code starting with
                            ' codigo_especial) or shown in frmReplaceDP.
                            If version_super_usuario And pmt_padre.rutaPresupuesto <> pmt_origen.rutaPresupuesto Then
                                If Not modTools.esIgualDescomposicion(pmt_origen, pmt_padre, concepto_pegado) Then
                                    If pegado_especial Then
                                        ' Replaces the local concept with the source one but keeps
                                        ' its uso and idx. Lines elsewhere that point at that idx
                                        ' still resolve to it; the copy's own lines and attachments
                                        ' and parameters follow it to that idx.
                                        If concepto_pegado.StartsWith(codigo_especial) Then
                                            Dim uso_existente As Integer = concepto_existente.GetDataInteger("uso")
                                            id_partida_padre = concepto_existente.GetDataLong("idx")
                                            concepto_existente.Eliminar()
                                            pmt_padre.UpdateDataSet("PMT")

                                            pmt_padre.DescargarConcepto(pmt_origen, concepto_pegado, concepto_pegado, progress_pct, (numero_partidas_pegadas + 1) * 100)
                                            concepto_existente = pmt_padre.Concepto(concepto_pegado)
                                            concepto_existente.SetDataInteger("uso", uso_existente)
                                            pmt_padre.ReasignarLineasAdjuntos(concepto_existente, id_partida_padre)
                                            concepto_existente.SetDataLong("idx", id_partida_padre)
                                        End If
                                    Else
                                        ' dp_comparadas collects '<code>' entries, so each code is
                                        ' shown in the form at most once while the entry is kept.
                                        If Not dp_comparadas.Contains("<" & concepto_pegado & ">") Then
                                            frmMain.Cursor = Cursors.Default
                                            frmReplaceDP.Show()
                                            frmReplaceDP.CargarDatos(pmt_origen, concepto_pegado)
                                            ' Waits while processing messages until codigo_destino
                                            ' is empty; the concept is then read again before its
                                            ' idx is used.
                                            Do While codigo_destino <> ""
                                                My.Application.DoEvents()
                                            Loop
                                            concepto_existente = pmt_padre.Concepto(concepto_pegado)
                                            dp_comparadas &= "<" & concepto_pegado & ">"
                                            frmMain.Cursor = Cursors.WaitCursor
                                        End If
                                    End If
                                End If
                            End If
                            ' Whichever branch ran above, the line points at the existing
                            ' concept's idx.
                            id_partida_padre = concepto_existente.GetDataLong("idx")
                        End If
                    Else
                        ' A code unknown in this budget is downloaded under the same code.
                        pmt_padre.DescargarConcepto(pmt_origen, concepto_pegado, concepto_pegado, progress_pct, (numero_partidas_pegadas + 1) * 100)

                        id_partida_padre = pmt_padre.Concepto(concepto_pegado).GetDataLong("idx")
                    End If


                    ' Within one budget, pasting a concept under itself would make it its own
                    ' child. In that case the shift is undone, the use added earlier is removed
                    ' for non-chapters, and the whole paste stops, leaving any lines still in the
                    ' list unprocessed.
                    If pmt_padre.rutaPresupuesto = pmt_origen.rutaPresupuesto Then
                        If idPadre = id_partida_padre Then
                            cadena_log &= vbCrLf & "El concepto " & concepto_pegado & " no puede pegarse en la ubicación actual."
                            DecrementarPosiciones(pos_partida)
                            If Not pmt_padre.Concepto(id_partida_padre).esCapitulo Then
                                concepto_existente.SetDataInteger("uso", concepto_existente.GetDataInteger("uso") - 1)
                            End If
                            Exit While
                        End If
                    End If


                    ' CrearNuevaPartida returns the new line's key, which is then loaded as a
                    ' clsPartida.
                    pos_nuevo_partida = pmt_padre.CrearNuevaPartida(Me.idPadre, id_partida_padre, pos_partida)

                    Dim partida As clsPartida
                    partida = pmt_padre.Partida(pos_nuevo_partida)

                    concepto_existente = pmt_padre.Concepto(id_partida_padre)

                    Dim partida_origen As clsPartida
                    partida_origen = pmt_origen.Partida(id_linea)

                    ' A chapter line copies its children's quantities by position with
                    ' PegarLineasMC, then takes its amounts from CalcularTotales through the
                    ' shared totals; in a price base nothing is copied into it.
                    If concepto_existente.esCapitulo Then
                        If Not pmt_padre.esBasePrecios Then
                            Dim dp_actual, dp_nueva As clsDescomposicion
                            dp_actual = concepto_existente.Descomposicion()
                            dp_nueva = concepto_hijo.Descomposicion()

                            dp_actual.PegarLineasMC(dp_nueva, pmt_origen)
                            dp_actual.CalcularTotales()

                            If insert_cod_mat Then
                                ' The type amount is set only when insert_cod_mat allows it.
                                partida.datos.importe_tipo = total_tipo
                            End If
                            partida.datos.importe_real = total_real
                            partida.datos.importe_cert = total_cert

                            partida.SetImportesPorcentajes()
                        End If
                    Else
                        Dim precio_pegado As Decimal
                        precio_pegado = concepto_existente.GetDataPrecio()

                        ' Example: cant_tipo 3 at a price of 12.5 gives imp_tipo 37.5 after
                        ' rounding to decDC.
                        If insert_cod_mat Then
                            Dim cant_tipo As Decimal, imp_tipo As Decimal
                            cant_tipo = partida_origen.GetDataDecimal("cant_tipo")
                            partida.SetDataDecimal("cant_tipo", cant_tipo)
                            imp_tipo = RoundDec(cant_tipo * precio_pegado, decDC)
                            partida.datos.importe_tipo = imp_tipo
                        End If

                        ' Conditions, formula and notes are copied only when
                        ' version_desarrolladores is set.
                        If version_desarrolladores Then
                            Dim cond_origen As String, form_origen As String, notas_origen As String
                            cond_origen = partida_origen.GetDataString("condiciones")
                            form_origen = partida_origen.GetDataString("formula")
                            notas_origen = partida_origen.GetDataString("notas")

                            partida.SetDataString("condiciones", cond_origen)
                            partida.SetDataString("formula", form_origen)
                            partida.SetDataString("notas", notas_origen)
                        End If

                        Dim lineas_medicion As clsLineasMedicion
                        lineas_medicion = partida_origen.LineasMedicion()


                        ' When the source has measurement lines, they are copied and their sum
                        ' becomes cant_real; without lines, the source cant_real is taken as it
                        ' is.
                        If lineas_medicion.numeroLineas() > 0 Then
                            lineas_medicion.CopiarLineas()
                            partida.LineasMedicion.PegarLineas(1)
                            total_pegado = partida.LineasMedicion.GetSuma
                        Else
                            'No hay líneas de desarrollo, solo cantidad y precio
                            total_pegado = partida_origen.GetDataDecimal("cant_real")
                        End If
                        partida.SetDataDecimal("cant_real", total_pegado)
                        ' The amount is recomputed at the destination price rather than copied, so
                        ' a reused concept with a different price gives a different imp_real.
                        cantidad_pegada = RoundDec(total_pegado * precio_pegado, decDC)
                        partida.datos.importe_real = cantidad_pegada

                        Dim lineas_cert As clsLineasCertificacion
                        lineas_cert = partida_origen.LineasCertificacion()

                        ' Certification follows the same pattern, into cant_cert and imp_cert.
                        If lineas_cert.numeroLineas() > 0 Then
                            lineas_cert.CopiarLineas()
                            partida.LineasCertificacion.PegarLineas(1)
                            total_pegado = partida.LineasCertificacion.GetSuma
                        Else
                            total_pegado = partida_origen.GetDataDecimal("cant_cert")
                        End If
                        partida.SetDataDecimal("cant_cert", total_pegado)
                        cantidad_pegada = RoundDec(total_pegado * precio_pegado, decDC)
                        partida.datos.importe_cert = cantidad_pegada

                        partida.SetImportesPorcentajes()
                    End If

                    pmt_padre.UpdateDataSet("Descomposiciones")

                    ' Depth is set outside a price base: at the root the concept gets 1, otherwise
                    ' at least the parent's prof plus 1. A parent at depth 2 raises a shallower
                    ' child to 3 and leaves a deeper one alone.
                    If Not pmt_padre.esBasePrecios Then
                        If Me.idPadre = 0 Then
                            concepto_existente.SetProfundidad(1)
                        Else
                            concepto = pmt_padre.Concepto(Me.idPadre)
                            n_padre = concepto.GetDataInteger("prof")
                            n_hijos = concepto_existente.GetDataInteger("prof")
                            If n_hijos < n_padre + 1 Then
                                concepto_existente.SetProfundidad(n_padre + 1)
                            End If
                        End If
                    End If

                    ' The next source line goes right after this one, and numero_partidas_pegadas,
                    ' which is not local, counts the lines pasted and drives the progress bar.
                    pos_partida += 1
                    numero_partidas_pegadas += 1

                Else
                    'No permitido pegar el concepto, por ser capítulo o no serlo el destino
                    cadena_log &= vbCrLf & "El concepto " & concepto_pegado & " no puede pegarse en la ubicación actual."
                End If
            End If
            ' Advances the route, then runs UpdateDataSet and ClearDataSet on both tables after
            ' every source line, whether or not it was pasted.
            lineas_d_origen = GetRightRoute(lineas_d_origen)
            My.Application.DoEvents()
            pmt_padre.UpdateDataSet("Conceptos")
            pmt_padre.ClearDataSet("Conceptos")
            pmt_padre.UpdateDataSet("Descomposiciones")
            pmt_padre.ClearDataSet("Descomposiciones")
        End While


        'Actualizar precios
        '------------------
        frmMain.AsignarPorcentajeProgreso(total_partidas * 100)
        frmMain.txtInfo.Text = ""
        My.Application.DoEvents()

        ' At the root there is no parent concept to update. Otherwise a non-chapter parent
        ' recomputes its price, the parent is flagged esNuevo, and ActualizarPresupuesto runs.
        If idPadre <> 0 Then
            concepto = pmt_padre.Concepto(Me.idPadre)

            If Not concepto.esCapitulo Then
                concepto.ActualizarPrecio()
            End If
            concepto.SetDataBoolean("esNuevo", True)

            pmt_padre.ActualizarPresupuesto()
        End If
        pmt_padre.UpdateDataSet("Conceptos")
        pmt_padre.UpdateDataSet("Descomposiciones")


        frmMain.DesactivarBarraProgreso()
        ' All collected problems appear in a single warning, shown after the progress bar is
        ' turned off.
        If cadena_log <> "" Then MessageBox.Show(cadena_log, "Errores de pegado", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Copies quantities from dp_origen into this breakdown by pairing row i here with row i there,
    ''' so both must list the same lines in the same order; the loop count comes from this side.
    ''' Chapter rows recurse and take their amounts from CalcularTotales. Leaf rows are copied as in
    ''' PegarPartidas, except that the type quantity is always copied.
    ''' </summary>
    Private Sub PegarLineasMC(ByRef dp_origen As clsDescomposicion, ByRef pmt_origen As clsPMTv8)

        Dim id_partida_padre As Long, id_partida_hijo As Long
        Dim id_linea As Long
        Dim cantidad_pegada As Decimal, precio_pegado As Decimal
        Dim total_pegado As Decimal
        Dim lineas_medicion As clsLineasMedicion
        Dim lineas_cert As clsLineasCertificacion
        Dim partida As clsPartida
        Dim concepto_hijo As clsConcepto
        Dim dp_hijo As clsDescomposicion
        Dim concepto As clsConcepto

        For i = 0 To numeroHijos() - 1


            ' Recupera el id_partida (id_linea) desde el origen
            id_linea = dp_origen.data_view.Item(i).Item("idx")
            Dim partida_origen As clsPartida = pmt_origen.Partida(id_linea)
            id_partida_hijo = partida_origen.GetDataLong("hijo")

            concepto_hijo = pmt_origen.Concepto(id_partida_hijo)

            ' This is the destination line at the same index. Its own child concept, not the
            ' source's, decides whether it is a chapter or a leaf and supplies the price.
            id_partida_padre = data_view.Item(i).Item("idx")
            partida = pmt_padre.Partida(id_partida_padre)

            id_partida_hijo = partida.GetDataLong("hijo")
            concepto = pmt_padre.Concepto(id_partida_hijo)

            If concepto.esCapitulo() Then
                'Se pega un capítulo
                dp_hijo = concepto.Descomposicion()

                ' Totals are read from the child breakdown after the recursive paste fills its
                ' lines. Moving this call changes which amounts end up on this line.
                dp_hijo.PegarLineasMC(concepto_hijo.Descomposicion(), pmt_origen)

                dp_hijo.CalcularTotales()
                partida.datos.importe_tipo = total_tipo
                partida.datos.importe_real = total_real
                partida.datos.importe_cert = total_cert
            Else
                ' The destination concept's price is used for all three amounts.
                precio_pegado = concepto.GetDataPrecio()

                Dim cant_tipo As Decimal, imp_tipo As Decimal
                cant_tipo = partida_origen.GetDataDecimal("cant_tipo")
                partida.SetDataDecimal("cant_tipo", cant_tipo)
                imp_tipo = RoundDec(cant_tipo * precio_pegado, decDC)
                partida.datos.importe_tipo = imp_tipo

                lineas_medicion = partida_origen.LineasMedicion()

                If lineas_medicion.numeroLineas() > 0 Then
                    lineas_medicion.CopiarLineas()
                    partida.LineasMedicion.PegarLineas(1)
                    total_pegado = partida.LineasMedicion.GetSuma
                Else
                    'No hay líneas de medición, solo cantidad y precio
                    total_pegado = partida_origen.GetDataDecimal("cant_real")
                End If
                partida.SetDataDecimal("cant_real", total_pegado)
                cantidad_pegada = RoundDec(total_pegado * precio_pegado, decDC)
                partida.datos.importe_real = cantidad_pegada

                lineas_cert = partida_origen.LineasCertificacion()

                If lineas_cert.numeroLineas() > 0 Then
                    lineas_cert.CopiarLineas()
                    partida.LineasCertificacion.PegarLineas(1)
                    total_pegado = partida.LineasCertificacion.GetSuma
                Else
                    total_pegado = partida_origen.GetDataDecimal("cant_cert")
                End If
                partida.SetDataDecimal("cant_cert", total_pegado)
                cantidad_pegada = RoundDec(total_pegado * precio_pegado, decDC)
                partida.datos.importe_cert = cantidad_pegada
            End If

            ' Runs for every row after its amounts are set, chapters included.
            partida.SetImportesPorcentajes()

        Next

    End Sub

    ''' <summary>
    ''' Checks that no two lines share a position. Because the view is sorted, duplicates are
    ''' adjacent, so comparing each line with the previous one is enough, and gaps are allowed.
    ''' Positions 1, 2, 2, 4 give False and 1, 3, 4 give True; since pos_ant starts at 0, a first
    ''' line at position 0 also gives False.
    ''' </summary>
    Public Function esCorrectaPosicionalmente() As Boolean
        Dim id_partida, pos_act, pos_ant As Integer
        esCorrectaPosicionalmente = True

        pos_ant = 0

        id_partida = 0

        While id_partida < numeroHijos()
            pos_act = data_view.Item(id_partida).Item("posicion")
            If pos_act = pos_ant Then
                esCorrectaPosicionalmente = False
                Exit While
            Else
                pos_ant = pos_act
            End If
            id_partida += 1
        End While


    End Function

    ''' <summary>
    ''' Checks that each line's stored imp_real, and for percentage lines also its cant_real,
    ''' matches what the breakdown's values imply, stopping at the first mismatch. Parents that
    ''' contain sub-chapters are accepted without checks, and a line whose concept no longer exists
    ''' makes the result False.
    ''' </summary>
    Public Function esCorrecta() As Boolean
        Dim cod_porcentaje As String, cantidad As Decimal
        Dim concepto As clsConcepto, concepto_padre As clsConcepto

        Dim factor As Decimal
        Dim cantidad_pcto As Decimal, importe_real_pcto As Decimal, precio_pcto As Decimal

        Dim idx_partida As Long, id_hijo As Long, pos_porcentaje As Integer
        Dim partida As clsPartida
        Dim mascara As String
        Dim pos_inicio As Integer = 0

        esCorrecta = True

        concepto_padre = pmt_padre.Concepto(idPadre)

        If concepto_padre.contieneSubcapitulos Then
            Return (True)
        End If

        Dim i As Integer = 0
        While esCorrecta And i < numeroHijos()
            idx_partida = data_view.Item(i).Item("idx")
            partida = pmt_padre.Partida(idx_partida)

            id_hijo = data_view.Item(i).Item("hijo")

            If pmt_padre.ExisteConcepto(id_hijo) Then
                concepto = pmt_padre.Concepto(id_hijo)
                cod_porcentaje = concepto.GetDataCodigo()
                pos_porcentaje = data_view.Item(i).Item("posicion")

                If concepto.esPorcentaje Then
                    ' Percentage quantities are recomputed as in ActualizarPorcentajes, including
                    ' the chained '&' start, but rounded to decDRS before comparing.
                    If cod_porcentaje.Contains("%") Then
                        mascara = cod_porcentaje.Substring(0, cod_porcentaje.IndexOf("%"))
                        cantidad = CalcularSuma(mascara, 1, pos_porcentaje - 1)
                        cantidad_pcto = modTools.RoundDec(cantidad, decDRS)
                        If cantidad_pcto <> partida.GetDataDecimal("cant_real") Then
                            esCorrecta = False
                        End If
                    Else
                        mascara = cod_porcentaje.Substring(0, cod_porcentaje.IndexOf("&"))
                        cantidad = CalcularSuma(mascara, pos_inicio, pos_porcentaje - 1)
                        pos_inicio = pos_porcentaje
                        cantidad_pcto = modTools.RoundDec(cantidad, decDRS)
                        If cantidad_pcto <> partida.GetDataDecimal("cant_real") Then
                            esCorrecta = False
                        End If
                    End If
                Else
                    ' A non-percentage line is checked only on its amount, using its own stored
                    ' quantity.
                    cantidad_pcto = partida.GetDataDecimal("cant_real")
                End If

                ' A factor of 0 counts as 1, as in ActualizarPorcentajes.
                factor = partida.GetDataDecimal("factor")
                If factor = 0 Then factor = 1

                precio_pcto = concepto.GetDataPrecio()

                ' Intermediate rounding uses decDS under a chapter and decDRS otherwise. Example:
                ' a factor of 0 (read as 1), quantity 2.5 and price 4 expect imp_real 10.
                If concepto_padre.esCapitulo Then
                    importe_real_pcto = RoundDec(modTools.RoundDec(factor * cantidad_pcto, decDS) * precio_pcto, decDC)
                Else
                    importe_real_pcto = RoundDec(modTools.RoundDec(factor * cantidad_pcto, decDRS) * precio_pcto, decDC)
                End If

                If importe_real_pcto <> partida.GetDataDecimal("imp_real") Then
                    esCorrecta = False
                End If
            Else
                esCorrecta = False
            End If
            i += 1
        End While

    End Function

    ''' <summary>
    ''' Records an undo entry for DecrementarPosiciones, storing padre and posicion as tagged text
    ''' in campos.
    ''' </summary>
    Public Sub SaveUndo_DecrementarPosiciones(ByVal posicion As Integer)

        Dim registro As DataRow, cambios As String

        ' The parent's fecha_dp is set to the current time on every call that has a parent, even
        ' when no undo entry is written.
        If idPadre > 0 Then _
            pmt_padre.Concepto(idPadre).data_row.Item("fecha_dp") = Now

        ' Entries are written only while frmGrid1 is open and grabar_deshacer is set.
        If Not (isOpen("frmGrid1") And grabar_deshacer) Then Exit Sub

        LimpiarDeshacer()

        cambios = ""
        cambios &= "<padre>" & idPadre & "</padre>"
        cambios &= "<posicion>" & posicion & "</posicion>"

        Dim ultimo_idx As Long
        ' idx comes from the budget's idx_deshacer and subId from numDH_subId, and both are
        ' incremented after the row is added so the next entry gets fresh values; id takes
        ' numUndo.
        ultimo_idx = pmt_padre.idx_deshacer

        ' The entry is a new row in the CambiosDH table of the shared dataset.
        registro = pmt_padre.dataset.Tables("CambiosDH").NewRow
        registro.BeginEdit()
        registro.Item("idx") = ultimo_idx
        registro.Item("tabla") = "Descomposiciones"
        registro.Item("id") = numUndo
        registro.Item("operacion") = dhDECREMENTAR_POSICIONES
        registro.Item("subId") = numDH_subId
        registro.Item("campos") = cambios
        registro.EndEdit()

        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(registro)

        pmt_padre.idx_deshacer += 1
        numDH_subId += 1
    End Sub

    ''' <summary>
    ''' Works like SaveUndo_DecrementarPosiciones but is tagged dhINCREMENTAR_POSICIONES;
    ''' IncrementarPosiciones calls it before running its update.
    ''' </summary>
    Public Sub SaveUndo_IncrementarPosiciones(ByVal posicion As Integer)

        Dim registro As DataRow, cambios As String

        If idPadre > 0 Then _
            pmt_padre.Concepto(idPadre).data_row.Item("fecha_dp") = Now

        If Not (isOpen("frmGrid1") And grabar_deshacer) Then Exit Sub

        LimpiarDeshacer()

        cambios = ""
        cambios &= "<padre>" & idPadre & "</padre>"
        cambios &= "<posicion>" & posicion & "</posicion>"

        Dim ultimo_idx As Long
        ultimo_idx = pmt_padre.idx_deshacer

        registro = pmt_padre.dataset.Tables("CambiosDH").NewRow
        registro.BeginEdit()
        registro.Item("idx") = ultimo_idx
        registro.Item("tabla") = "Descomposiciones"
        registro.Item("id") = numUndo
        registro.Item("operacion") = dhINCREMENTAR_POSICIONES
        registro.Item("subId") = numDH_subId
        registro.Item("campos") = cambios
        registro.EndEdit()

        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(registro)

        pmt_padre.idx_deshacer += 1
        numDH_subId += 1
    End Sub
End Class
