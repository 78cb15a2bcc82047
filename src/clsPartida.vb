' Wraps one row of the Descomposiciones table, which links a parent concept to a child concept at
' a given position, and keeps that row's quantities, amounts and percentage columns consistent as
' they change. The constructor finds the row in the shared dataset of the clsPMTv8 passed in,
' loading it from the database if it is not there yet. Every getter and setter then works on that
' cached DataRow, and changes reach the database only through the owner's UpdateDataSet calls.
' Setters write an undo entry to the CambiosDH table before changing a value. SetDataCantidad
' recomputes the amount from the child's price and updates the parent's price and the budget
' totals. Operations on a chapter child recurse into its decomposition, while plain items move
' quantities between budgeted (tipo), real and certified values and their measurement and
' certification lines.
Imports System.Data.OleDb
Public Class clsPartida
    ''' <summary>
    ''' Key of this row in Descomposiciones; it is also used as the partida id when filtering the
    ''' line tables and creating new lines.
    ''' </summary>
    Public idx As Long
    ''' <summary>
    ''' Parent and child concept ids are read from the row once in the constructor and hold -1 when
    ''' the column is null, because GetDataLong maps empty to -1.
    ''' </summary>
    Private idPadre As Long
    Private idHijo As Long
    ''' <summary>
    ''' Position within the parent's decomposition, cached at construction; Eliminar passes it on to
    ''' renumber the remaining siblings, and the undo records store it.
    ''' </summary>
    Private posicion As Integer
    Dim pmt_padre As clsPMTv8
    ''' <summary>
    ''' Staging buffer for a whole-row update: callers fill it, then SetDatos writes it to the row,
    ''' and SaveUndo_Actualizar reads it as the new values.
    ''' </summary>
    Public datos As datosPartida
    Public data_row As DataRow
    ''' <summary>
    ''' Field names differ from column names in places: observaciones maps to the notas column, and
    ''' the cantidad_/importe_ fields map to cant_/imp_ columns.
    ''' </summary>
    Structure datosPartida
        Public cantidad_tipo As Decimal
        Public cantidad_real As Decimal
        Public cantidad_cert As Decimal
        Public factor As Decimal
        Public importe_tipo As Decimal
        Public importe_real As Decimal
        Public importe_cert As Decimal
        Public porcentaje As String
        Public desv_tipo As String
        Public modificado As Integer
        Public adjuntos As String
        Public observaciones As String
        Public cc1 As String
        Public cc2 As String
        Public cc3 As String
        Public cc4 As String
        Public cg1 As Integer
        Public cg2 As Integer
        Public cg3 As Integer
        Public cg4 As Integer
    End Structure
    ''' <summary>
    ''' An index of 0 or less builds an instance with no row and with parent, child and position
    ''' left at their defaults, so any data accessor on such an instance hits a null data_row.
    ''' </summary>
    Public Sub New(ByVal indice As Long, ByRef pmtPadre As clsPMTv8)
        idx = indice
        pmt_padre = pmtPadre
        If indice > 0 Then
            ' Rows.Find looks the index up by the table's primary key; a cache miss triggers a
            ' single-row fill from the database, and a second miss throws with the index in the
            ' message.
            data_row = pmt_padre.dataset.Tables("Descomposiciones").Rows.Find(idx)
            If data_row Is Nothing Then
                pmt_padre.FillDataSet("Descomposiciones", "SELECT * FROM Descomposiciones WHERE [idx]=" & indice)
                data_row = pmt_padre.dataset.Tables("Descomposiciones").Rows.Find(indice)
                If data_row Is Nothing Then Throw New Exception("clsPartida.New: " & indice.ToString)
            End If
            idPadre = GetDataLong("padre")
            idHijo = GetDataLong("hijo")
            posicion = GetDataPosicion()
        End If
    End Sub
    Public Function LineasMedicion() As clsLineasMedicion
        Return New clsLineasMedicion(idx, pmt_padre)
    End Function
    Public Function LineasCertificacion() As clsLineasCertificacion
        Return New clsLineasCertificacion(idx, pmt_padre)
    End Function
    Public Function GetDataPosicion() As Integer
        ' The position column is converted through TInt rather than a direct cast.
        Return TInt(data_row("posicion"))
    End Function
    Public Function GetDataInteger(ByVal campo As String) As Integer
        ' A null column gives an empty string from ToString, so a null integer reads as 0 here;
        ' any other value is converted implicitly from the stored object.
        If data_row(campo).ToString = "" Then Return 0 Else Return data_row(campo)
    End Function
    Public Function GetDataAdjuntos() As String
        Return data_row("adjuntos").ToString
    End Function
    Public Function GetDataString(ByVal campo As String) As String
        Return data_row(campo).ToString
    End Function
    Public Function GetDataDecimal(ByVal campo As String) As Decimal
        ' Goes through the string form and TDec, so a null column is handled by TDec rather than
        ' by a cast of DBNull.
        Return TDec(data_row(campo).ToString)
    End Function
    ''' <summary>
    ''' Returns the quantity certified in the current certification. Empty or zero yields 0 (Nothing
    ''' for Decimal). Past the first certification it subtracts cant_tipo; for example cant_cert 12
    ''' and cant_tipo 5 with num_cert 2 give 7.
    ''' </summary>
    Public Function GetDataCantidadUC() As Decimal
        If data_row("cant_cert").ToString = "" Then
            Return Nothing
        ElseIf TDec(data_row("cant_cert").ToString) = 0 Then
            Return Nothing

        Else
            If num_cert > 1 Then
                Return TDec(data_row("cant_cert").ToString) - TDec(data_row("cant_tipo").ToString)
            Else
                Return TDec(data_row("cant_cert").ToString)
            End If
        End If
    End Function
    ''' <summary>
    ''' Same rule as GetDataCantidadUC, applied to the certified and budgeted amounts instead of the
    ''' quantities.
    ''' </summary>
    Public Function GetDataImporteUC() As Decimal
        If data_row("imp_cert").ToString = "" Then
            Return Nothing
        ElseIf TDec(data_row("imp_cert").ToString) = 0 Then
            Return Nothing

        Else
            If num_cert > 1 Then
                Return TDec(data_row("imp_cert").ToString) - TDec(data_row("imp_tipo").ToString)
            Else
                Return TDec(data_row("imp_cert").ToString)
            End If
        End If
    End Function
    Public Function GetDataLong(ByVal campo As String) As Long
        ' Null maps to -1 here, not 0 as in GetDataInteger, so a missing parent or child id stays
        ' distinguishable from id 0.
        If data_row(campo).ToString = "" Then Return -1 Else Return data_row(campo)
    End Function
    ''' <summary>
    ''' Removes this link. It first clears the link's measurement and certification lines, then
    ''' decrements the child's usage count and deletes the child once it is unused, and otherwise
    ''' may recompute the child's depth. After that it records undo, deletes the row, closes the gap
    ''' in the parent's positions and saves both tables.
    ''' </summary>
    Public Sub Eliminar()
        Dim partida_padre As clsConcepto = pmt_padre.Concepto(idPadre)
        Dim concepto_hijo As clsConcepto = pmt_padre.Concepto(idHijo)
        Dim codigo_concepto As String = concepto_hijo.GetDataCodigo

        If Not pmt_padre.esBasePrecios Then 'Si no estamos trabajando sobre la base de precios:
            LineasMedicion.Eliminar()
            LineasCertificacion.Eliminar()
        End If

        ' In automatic generation the child is deleted as soon as its usage count reaches exactly
        ' 0, with no database cross-check.
        If generando_automatico Then
            concepto_hijo.Restar1Aparicion()
            If concepto_hijo.GetDataInteger("uso") = 0 Then concepto_hijo.Eliminar()
        Else
            concepto_hijo.Restar1Aparicion()
            If concepto_hijo.GetDataInteger("uso") <= 0 Then
                ' A usage count of 0 or less is checked against the database. The row being
                ' removed is only deleted further down, so a count of 1 can be this link itself,
                ' and only a count above 1 stops the deletion.
                Dim comando As New OleDbCommand("SELECT COUNT(*) AS total FROM Descomposiciones WHERE [hijo]=" & idHijo, pmt_padre.cnn)
                If CInt(comando.ExecuteScalar) > 1 Then
                    AddLog("Se intentó eliminar un concepto que aparecía más veces en el pmt")
                Else
                    concepto_hijo.Eliminar()
                End If
            Else  'Si el concepto aún aparece en otro punto del Presupuesto comprobar si hay que recalcular la profundidad de los conceptos
                If Not pmt_padre.esBasePrecios Then
                    'Primero comprobamos si el concepto hijo se encuentra en el mismo nivel que el concepto padre, en ese caso
                    'no habría que recalcular la profundidad ya que no afectará en nada
                    Dim prof_padre As Integer = partida_padre.GetDataInteger("prof")
                    Dim prof_hijo As Integer = concepto_hijo.GetDataInteger("prof")
                    ' The depth is recomputed only when the child sits exactly one level below
                    ' this parent. In that case this parent may have been the one fixing the
                    ' child's depth, and the other parents decide what it becomes now.
                    If prof_hijo - prof_padre = 1 Then 'Si el concepto que vamos a borrar está en un nivel inferior al concepto padre
                        'recorremos todas sus partidas asociadas y comprobamos si alguna de ellas tiene una profundidad superior
                        Dim profundidad As Integer = 0
                        ' Reads every other parent of the child straight from the database. The
                        ' child's new depth is the deepest of those parents plus one: parents at
                        ' depths 2 and 4 give 5, and a child with no other parent, or only orphan
                        ' rows, gets depth 1.
                        Dim comando As New OleDbCommand("SELECT padre FROM Descomposiciones WHERE [hijo]=" & idHijo, pmt_padre.cnn)
                        Dim adaptador As New OleDbDataAdapter(comando)
                        Dim dataset As New DataSet
                        adaptador.Fill(dataset, "Descomposiciones")
                        Dim dataview As New DataView(dataset.Tables("Descomposiciones"))
                        For i As Integer = 0 To dataview.Count - 1
                            Dim id_padre_temporal As Long = dataview(i).Item("padre")
                            If id_padre_temporal <> idPadre Then 'Excluimos la ocurrencia de nuestro concepto padre
                                If id_padre_temporal = 0 Then 'Los conceptos huérfanos podemos ignorarlos
                                    prof_padre = 0
                                Else
                                    prof_padre = pmt_padre.Concepto(id_padre_temporal).GetDataInteger("prof") 'Comprobamos la profundidad del concepto padre
                                End If
                                If prof_padre > profundidad Then profundidad = prof_padre 'Mantenemos la profundidad máxima
                            End If
                            ' Lets the UI process messages while the loop walks a possibly long
                            ' list of parents.
                            My.Application.DoEvents()
                        Next
                        'Asignamos profundidad realista con la información que disponemos en este análisis
                        pmt_padre.Concepto(idHijo).SetProfundidad(profundidad + 1)
                    End If
                End If
            End If
        End If
        ' The undo snapshot reads field values from data_row, so it must come before Delete; the
        ' current values of a deleted row can no longer be read.
        SaveUndo_Eliminar()
        data_row.Delete()
        Dim descomposicion As clsDescomposicion = partida_padre.Descomposicion()
        ' If the parent still has children, later siblings are shifted to close the gap at this
        ' position; if none remain, the parent's decomposition date is reset to Date.MinValue.
        If descomposicion.numeroHijos() > 0 Then
            partida_padre.Descomposicion.DecrementarPosiciones(posicion)
        Else
            partida_padre.data_row("fecha_dp") = Date.MinValue
        End If
        pmt_padre.UpdateDataSet("Descomposiciones")
        pmt_padre.UpdateDataSet("Conceptos")
    End Sub

    ''' <summary>
    ''' On a chapter child the clearing is applied to every link of its decomposition. Otherwise the
    ''' quantity is set to Nothing, which is 0 for Decimal, through SetDataCantidad so that the
    ''' amount, the percentages and the totals are recomputed as well.
    ''' </summary>
    Public Sub EliminarCantidadesTipo()
        Dim hijo As clsConcepto = pmt_padre.Concepto(idHijo)
        If hijo.esCapitulo Then
            hijo.Descomposicion.EliminarCantidadesTipo()
        Else
            SetDataCantidad("cant_tipo", Nothing)
        End If
    End Sub
    Public Sub EliminarCantidadesReal()
        Dim hijo As clsConcepto = pmt_padre.Concepto(idHijo)
        If hijo.esCapitulo Then
            hijo.Descomposicion.EliminarCantidadesReal()
        Else
            ' Real and certified quantities are backed by lines, so those lines are deleted before
            ' the total is zeroed; budgeted quantities have no lines to remove.
            LineasMedicion.Eliminar()
            SetDataCantidad("cant_real", Nothing)
        End If
    End Sub
    Public Sub EliminarCantidadesCert()
        Dim hijo As clsConcepto = pmt_padre.Concepto(idHijo)
        If hijo.esCapitulo Then
            hijo.Descomposicion.EliminarCantidadesCert()
        Else
            LineasCertificacion.Eliminar()
            SetDataCantidad("cant_cert", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Old and new values are compared as decimals through TDec, so formatting differences such as
    ''' 5 against 5.00 count as unchanged and produce neither an undo entry nor a write.
    ''' </summary>
    Public Sub SetDataDecimal(ByVal campo As String, ByVal valor As Decimal)
        Dim nuevo_valor As String
        Dim anterior As String = data_row(campo).ToString
        nuevo_valor = valor.ToString
        If TDec(nuevo_valor) = TDec(anterior) Then Exit Sub

        SaveUndo_Modificar(campo, nuevo_valor, anterior)
        data_row(campo) = valor
    End Sub
    ''' <summary>
    ''' Pushes the three amounts from datos into the row, then derives the display strings. The
    ''' certified percentage is cert/real×100 and the deviation is (1 − tipo/real)×100, each rounded
    ''' to whole numbers: cert 250, tipo 800 and real 1000 give "25 %" and "20 %". A zero real
    ''' amount blanks both strings, and a zero certified amount gives "0 %".
    ''' </summary>
    Public Sub SetImportesPorcentajes()
        SetDataDecimal("imp_tipo", datos.importe_tipo)
        SetDataDecimal("imp_real", datos.importe_real)
        SetDataDecimal("imp_cert", datos.importe_cert)
        If datos.importe_real = 0 Then
            datos.porcentaje = ""
        ElseIf datos.importe_cert = 0 Then
            datos.porcentaje = "0 %"
        Else
            Dim porcentaje_cert As Decimal = 100 * (datos.importe_cert / datos.importe_real)
            datos.porcentaje = RoundDec(porcentaje_cert, 0) & " %"
        End If
        If datos.importe_tipo = 0 Or datos.importe_real = 0 Then
            datos.desv_tipo = ""
        Else
            Dim desv_tipo As Decimal = 100 * (1 - (datos.importe_tipo / datos.importe_real))
            datos.desv_tipo = RoundDec(desv_tipo, 0) & " %"
        End If
        ' The derived strings are also kept in datos, so a later SetDatos writes the same values.
        SetDataString("porcentaje", datos.porcentaje)
        SetDataString("desv_tipo", datos.desv_tipo)
    End Sub
    Public Sub SetDataString(ByVal campo As String, ByVal nuevo_valor As String)
        Dim anterior As String = data_row(campo).ToString
        ' String setters compare the raw text, so a null column ("") against the text "0" counts
        ' as a change and is recorded.
        If nuevo_valor = anterior Then Exit Sub
        SaveUndo_Modificar(campo, nuevo_valor, anterior)
        data_row(campo) = nuevo_valor
    End Sub
    Public Sub SetDataInteger(ByVal campo As String, ByVal valor As Integer)
        Dim nuevo_valor As String
        Dim anterior As String = data_row(campo).ToString
        nuevo_valor = valor.ToString
        If nuevo_valor = anterior Then Exit Sub
        SaveUndo_Modificar(campo, nuevo_valor, anterior)
        data_row(campo) = valor
    End Sub
    Public Sub SetDataLong(ByVal campo As String, ByVal valor As Long)
        Dim nuevo_valor As String
        Dim anterior As String = data_row(campo).ToString
        nuevo_valor = valor.ToString
        If nuevo_valor = anterior Then Exit Sub
        SaveUndo_Modificar(campo, nuevo_valor, anterior)
        data_row(campo) = valor
    End Sub
    ''' <summary>
    ''' Writes every staged field in one BeginEdit/EndEdit block. The undo snapshot is taken first
    ''' because it reads the current row values as the "before" state.
    ''' </summary>
    Public Sub SetDatos()
        SaveUndo_Actualizar()
        data_row.BeginEdit()
        data_row("cant_tipo") = datos.cantidad_tipo
        data_row("cant_real") = datos.cantidad_real
        data_row("cant_cert") = datos.cantidad_cert
        data_row("factor") = datos.factor
        data_row("imp_tipo") = datos.importe_tipo
        data_row("imp_real") = datos.importe_real
        data_row("imp_cert") = datos.importe_cert
        data_row("porcentaje") = datos.porcentaje
        data_row("desv_tipo") = datos.desv_tipo
        data_row("modificado") = datos.modificado
        data_row("adjuntos") = datos.adjuntos
        data_row("notas") = datos.observaciones
        data_row("cc1") = datos.cc1
        data_row("cc2") = datos.cc2
        data_row("cc3") = datos.cc3
        data_row("cc4") = datos.cc4
        data_row("cg1") = datos.cg1
        data_row("cg2") = datos.cg2
        data_row("cg3") = datos.cg3
        data_row("cg4") = datos.cg4
        data_row.EndEdit()
    End Sub
    ''' <summary>
    ''' Sets a quantity column together with its amount column, whose name comes from swapping cant
    ''' for imp, so cant_real pairs with imp_real. The amount is the quantity times the child's unit
    ''' price. Under a chapter parent with nonzero indirect costs the price is first raised by that
    ''' percentage: price 10.00 with 5 % becomes 10.50, and quantity 3 gives 31.50.
    ''' </summary>
    Public Sub SetDataCantidad(ByVal campo As String, ByVal valor As Decimal)
        Dim importe As String = campo.Replace("cant", "imp")
        'Como tenemos que recalcular el precio

        Dim partida_hijo As clsConcepto = pmt_padre.Concepto(idHijo)
        Dim codigo_concepto As String = partida_hijo.GetDataCodigo
        Dim precio_ud As Decimal = partida_hijo.GetDataPrecio
        Dim partida_padre As clsConcepto = pmt_padre.Concepto(idPadre)
        '17/05/2006 Bug detectado.
        If costes_indirectos <> 0 And partida_padre.esCapitulo Then
            precio_ud = RoundDec(precio_ud * (1 + costes_indirectos / 100), decDUO)
        End If
        Dim importe_parcial As Decimal
        If partida_padre.esCapitulo Then 'Es un hijo de Capitulo?
            ' Amounts under a chapter round to decDC decimals and those under any other parent to
            ' decDI; the raised price itself rounds to decDUO.
            importe_parcial = RoundDec(valor * precio_ud, decDC)
        Else
            importe_parcial = RoundDec(valor * precio_ud, decDI)
        End If
        ' An amount rejected by isOverFlow aborts before anything is written, so the quantity and
        ' the amount never go out of step.
        If isOverFlow(importe_parcial) Then
            Exit Sub
        End If

        SetDataDecimal(campo, valor)
        SetDataDecimal(importe, importe_parcial)
        ' A non-chapter parent derives its own price from its children, so it is recomputed. The
        ' parent is then flagged as new and the whole budget is recalculated before the percentage
        ' columns are refreshed.
        If Not partida_padre.esCapitulo Then partida_padre.ActualizarPrecio()
        partida_padre.SetDataBoolean("esNuevo", True)
        pmt_padre.ActualizarPresupuesto()
        ' In the price-base mode no deviation, percentage, line reference or certification
        ' bookkeeping is done.
        If pmt_padre.esBasePrecios Then Exit Sub
        Dim importe_real As Decimal = GetDataDecimal("imp_real")
        ' Only the columns that depend on the changed quantity are refreshed: the deviation needs
        ' tipo and real, and the certified percentage needs cert and real. The formulas are the
        ' same as in SetImportesPorcentajes.
        If campo = "cant_tipo" Or campo = "cant_real" Then
            Dim importe_tipo As Decimal = GetDataDecimal("imp_tipo")
            If importe_tipo = 0 Or importe_real = 0 Then
                SetDataString("desv_tipo", "")
            Else
                Dim desv_tipo As Decimal = 100 * (1 - (importe_tipo / importe_real))
                SetDataString("desv_tipo", RoundDec(desv_tipo, 0).ToString & " %")
            End If
        End If
        If campo = "cant_cert" Or campo = "cant_real" Then
            Dim importe_certificado As Decimal = GetDataDecimal("imp_cert")
            If importe_real = 0 Then
                SetDataString("porcentaje", "")
            ElseIf importe_certificado = 0 Then
                SetDataString("porcentaje", "0 %")
            Else
                Dim porcentaje_cert As Decimal = 100 * (importe_certificado / importe_real)
                SetDataString("porcentaje", RoundDec(porcentaje_cert, 0).ToString & " %")
            End If
        End If
        If campo = "cant_real" Then
            pmt_padre.ActualizarReferencias_LineasMedicion(codigo_concepto, valor)
        ElseIf campo = "cant_cert" Then
            pmt_padre.ActualizarReferencias_LineasCertificacion(codigo_concepto, valor)
            ' A zero certified quantity clears the certification mark. A nonzero one tags the row
            ' with the current certification number, starting certification 1 and updating the
            ' next-certification menu if none had begun.
            If valor = 0 Then
                SetDataInteger("modificado", 0)
            Else
                If num_cert = 0 Then
                    num_cert = 1
                    sesion_certificada = True
                    pmt_padre.SetOtrosDatos("numCert", "1")
                    frmMain.mnuToolsNextCert.Text = "Siguiente certificación (2ª)"
                End If
                frmMain.mnuToolsNextCert.Enabled = True
                SetDataInteger("modificado", num_cert)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Date stamps on this row, and on the parent's decomposition date, are written even when undo
    ''' recording is off. A change to the modificado column is the only one that leaves the dates
    ''' untouched.
    ''' </summary>
    Public Sub SaveUndo_Modificar(ByVal campo As String, ByVal valor As String, ByVal anterior As String)
        If campo <> "modificado" Then 'El campo modificado no se emplea para NADA diferente de marcar los conceptos en el grid
            data_row("fecha") = Now
            If idPadre > 0 Then pmt_padre.Concepto(idPadre).data_row("fecha_dp") = Now
            ' Only the first certified-quantity change of a session sets the flag and stores the
            ' modification time.
            If campo = "cant_cert" And Not certificacion_modificada Then
                certificacion_modificada = True
                pmt.SetOtrosDatos("fecha_mod_cert", Now.ToString)
            End If
        End If
        ' The undo entry itself is written only when frmGrid1 is open and recording is enabled.
        If Not isOpen("frmGrid1") Or Not grabar_deshacer Then Exit Sub
        LimpiarDeshacer()
        ' The entry stores row index, column, new and old value as tagged text, for example
        ' <idx>7</idx><campo>cant_real</campo><valor>3</valor><anterior>2</anterior>.
        Dim datos As String = ""
        datos &= "<idx>" & idx & "</idx>"
        datos &= "<campo>" & campo & "</campo>"
        datos &= "<valor>" & valor & "</valor>"
        datos &= "<anterior>" & anterior & "</anterior>"
        Dim idx_deshacer As Long = pmt_padre.idx_deshacer
        Dim RowDESHACER As DataRow
        RowDESHACER = pmt_padre.dataset.Tables("CambiosDH").NewRow
        RowDESHACER.BeginEdit()
        RowDESHACER("idx") = idx_deshacer
        RowDESHACER("id") = numUndo
        RowDESHACER("tabla") = "Descomposiciones"
        RowDESHACER("operacion") = dhMODIFICAR
        RowDESHACER("campos") = datos
        RowDESHACER("subId") = numDH_subId
        RowDESHACER.EndEdit()
        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(RowDESHACER)
        ' Each record takes the next idx_deshacer and numDH_subId, both incremented after the add,
        ' while id keeps the current numUndo for every record added in between.
        pmt_padre.idx_deshacer = pmt_padre.idx_deshacer + 1
        numDH_subId = numDH_subId + 1
    End Sub
    ''' <summary>
    ''' Unlike SaveUndo_Modificar, this returns before touching any date when recording is off.
    ''' </summary>
    Public Sub SaveUndo_Eliminar()
        If Not isOpen("frmGrid1") Or Not grabar_deshacer Then Exit Sub
        If idPadre > 0 Then pmt_padre.Concepto(idPadre).data_row("fecha_dp") = Now
        LimpiarDeshacer()
        Dim datos As String = ""
        datos &= "<idx>" & idx & "</idx>"
        datos &= "<padre>" & idPadre & "</padre>"
        datos &= "<hijo>" & idHijo & "</hijo>"
        datos &= "<posicion>" & posicion & "</posicion>"
        ' Nineteen pipe-terminated values follow in a fixed order that differs from the order of
        ' datosPartida, with modificado ahead of porcentaje; the code that reads the record back
        ' must use the same order.
        datos &= "<datos>"
        datos &= GetDataDecimal("cant_tipo").ToString & "|"
        datos &= GetDataDecimal("cant_real").ToString & "|"
        datos &= GetDataDecimal("cant_cert").ToString & "|"
        datos &= GetDataDecimal("factor").ToString & "|"
        datos &= GetDataDecimal("imp_tipo").ToString & "|"
        datos &= GetDataDecimal("imp_real").ToString & "|"
        datos &= GetDataDecimal("imp_cert").ToString & "|"
        datos &= GetDataInteger("modificado").ToString & "|"
        datos &= GetDataString("porcentaje") & "|"
        datos &= GetDataString("desv_tipo") & "|"
        datos &= GetDataString("notas") & "|"
        datos &= GetDataString("cc1") & "|"
        datos &= GetDataString("cc2") & "|"
        datos &= GetDataString("cc3") & "|"
        datos &= GetDataString("cc4") & "|"
        datos &= GetDataInteger("cg1").ToString & "|"
        datos &= GetDataInteger("cg2").ToString & "|"
        datos &= GetDataInteger("cg3").ToString & "|"
        datos &= GetDataInteger("cg4").ToString & "|"
        datos &= "</datos>"
        Dim idx_deshacer As Long = pmt_padre.idx_deshacer
        Dim RowDESHACER As DataRow
        RowDESHACER = pmt_padre.dataset.Tables("CambiosDH").NewRow
        RowDESHACER.BeginEdit()
        RowDESHACER("idx") = idx_deshacer
        RowDESHACER("id") = numUndo
        RowDESHACER("tabla") = "Descomposiciones"
        RowDESHACER("operacion") = dhELIMINAR
        RowDESHACER("campos") = datos
        RowDESHACER("subId") = numDH_subId
        RowDESHACER.EndEdit()
        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(RowDESHACER)
        pmt_padre.idx_deshacer = pmt_padre.idx_deshacer + 1
        numDH_subId = numDH_subId + 1
    End Sub
    ''' <summary>
    ''' Records both states of a SetDatos call: the current row under &lt;anterior&gt; with the same
    ''' nineteen values as SaveUndo_Eliminar, and the staged values under &lt;datos&gt;. The fecha
    ''' stamp here happens only when recording is on.
    ''' </summary>
    Public Sub SaveUndo_Actualizar()
        If Not isOpen("frmGrid1") Or Not grabar_deshacer Then Exit Sub
        data_row("fecha") = Now
        If idPadre > 0 Then pmt_padre.Concepto(idPadre).data_row("fecha_dp") = Now
        LimpiarDeshacer()
        Dim datos As String = ""
        datos &= "<idx>" & idx & "</idx>"
        datos &= "<padre>" & idPadre & "</padre>"
        datos &= "<hijo>" & idHijo & "</hijo>"
        datos &= "<posicion>" & posicion & "</posicion>"
        datos &= "<anterior>"
        datos &= GetDataDecimal("cant_tipo").ToString & "|"
        datos &= GetDataDecimal("cant_real").ToString & "|"
        datos &= GetDataDecimal("cant_cert").ToString & "|"
        datos &= GetDataDecimal("factor").ToString & "|"
        datos &= GetDataDecimal("imp_tipo").ToString & "|"
        datos &= GetDataDecimal("imp_real").ToString & "|"
        datos &= GetDataDecimal("imp_cert").ToString & "|"
        datos &= GetDataInteger("modificado").ToString & "|"
        datos &= GetDataString("porcentaje") & "|"
        datos &= GetDataString("desv_tipo") & "|"
        datos &= GetDataString("notas") & "|"
        datos &= GetDataString("cc1") & "|"
        datos &= GetDataString("cc2") & "|"
        datos &= GetDataString("cc3") & "|"
        datos &= GetDataString("cc4") & "|"
        datos &= GetDataInteger("cg1").ToString & "|"
        datos &= GetDataInteger("cg2").ToString & "|"
        datos &= GetDataInteger("cg3").ToString & "|"
        datos &= GetDataInteger("cg4").ToString & "|"
        datos &= "</anterior>"
        datos &= "<datos>"
        ' Me. is needed because the local string datos shadows the structure field. Only eleven
        ' staged values are written here; the cc and cg fields are left out of the new-state list.
        datos &= Me.datos.cantidad_tipo & "|"
        datos &= Me.datos.cantidad_real & "|"
        datos &= Me.datos.cantidad_cert & "|"
        datos &= Me.datos.factor & "|"
        datos &= Me.datos.importe_tipo & "|"
        datos &= Me.datos.importe_real & "|"
        datos &= Me.datos.importe_cert & "|"
        datos &= Me.datos.modificado & "|"
        datos &= Me.datos.porcentaje & "|"
        datos &= Me.datos.desv_tipo & "|"
        datos &= Me.datos.observaciones & "|"
        datos &= "</datos>"
        Dim idx_deshacer As Long = pmt_padre.idx_deshacer
        Dim RowDESHACER As DataRow
        RowDESHACER = pmt_padre.dataset.Tables("CambiosDH").NewRow
        RowDESHACER.BeginEdit()
        RowDESHACER("idx") = idx_deshacer
        RowDESHACER("id") = numUndo
        RowDESHACER("tabla") = "Descomposiciones"
        RowDESHACER("operacion") = dhACTUALIZAR
        RowDESHACER("campos") = datos
        RowDESHACER("subId") = numDH_subId
        RowDESHACER.EndEdit()
        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(RowDESHACER)
        pmt_padre.idx_deshacer = pmt_padre.idx_deshacer + 1
        numDH_subId = numDH_subId + 1
    End Sub
    ''' <summary>
    ''' Copies or moves a quantity between budgeted, real and certified values. The first letter of
    ''' the code is the source and the second the target (T = tipo, R = real, C = cert).
    ''' "Reemplazar" overwrites the target, any other target option adds to it, and "Mover" also
    ''' clears the source.
    ''' </summary>
    Public Sub TransformarCantidades(ByVal tipo_transformacion As String, ByVal opcion_origen As String, ByVal opcion_destino As String, ByVal reemplazo_especial As Boolean)
        'CT = Cantidadad Tipo CR = Cantidad Real TR = Tipo Real RT = Real Tipo CC = Cantidadad Certificada RC = Real Certificada 

        Dim hijo As clsConcepto = pmt_padre.Concepto(idHijo)
        ' A chapter is never changed itself: each link of its decomposition is fetched and
        ' transformed with the same options.
        If hijo.esCapitulo Then 'Estamos actualizando un capítulo...debemos actualizar sus partidas
            Dim descomposicion As clsDescomposicion = hijo.Descomposicion
            For i As Integer = 0 To descomposicion.numeroHijos() - 1
                Dim idx_temporal As Long = descomposicion.data_view(i).Item("idx")
                Dim partida As clsPartida = pmt.Partida(idx_temporal)
                partida.TransformarCantidades(tipo_transformacion, opcion_origen, opcion_destino, reemplazo_especial)
            Next
            Exit Sub

        Else  'Estamos actualizando una partida
            hijo.SetDataBoolean("esNuevo", True)
            Dim cantidad_real As Decimal = GetDataDecimal("cant_real")
            Dim cantidad_tipo As Decimal = GetDataDecimal("cant_tipo")
            Dim cantidad_certificada As Decimal = GetDataDecimal("cant_cert")
            Dim posicion_LI As Integer
            Dim lm As clsLineasMedicion
            Dim lc As clsLineasCertificacion
            Select Case tipo_transformacion
                Case "TR"
                    lm = LineasMedicion()
                    If opcion_destino = "Reemplazar" Then
                        lm.Eliminar()
                        cantidad_real = cantidad_tipo
                        posicion_LI = 1
                    Else
                        ' When adding to a real quantity that has no lines, that quantity is first
                        ' turned into a line so that the lines still sum to the total. Real 4 with
                        ' no lines plus tipo 6 gives a line of 4, another line of 6, and cant_real
                        ' 10.
                        If cantidad_real <> 0 And lm.numeroLineas = 0 Then
                            Dim idx_lm As Long = pmt_padre.CrearNuevaLineaM(idx, 1)
                            Dim linea_medicion As clsLineaM = pmt_padre.LineaM(idx_lm)
                            linea_medicion.SetDataDecimal("ud", 1)
                            linea_medicion.SetDataDecimal("longitud", cantidad_real)
                            linea_medicion.SetDataDecimal("parcial", cantidad_real)
                            linea_medicion.SetDataInteger("tipo", 1)
                        End If
                        cantidad_real += cantidad_tipo
                        posicion_LI = lm.ultimaPosicion + 1
                    End If
                    If cantidad_tipo <> 0 Then
                        Dim idx_lm As Long = pmt_padre.CrearNuevaLineaM(idx, posicion_LI)
                        Dim linea_medicion As clsLineaM = pmt_padre.LineaM(idx_lm)
                        linea_medicion.SetDataDecimal("ud", 1)
                        linea_medicion.SetDataDecimal("longitud", cantidad_tipo)
                        linea_medicion.SetDataDecimal("parcial", cantidad_tipo)
                        linea_medicion.SetDataInteger("tipo", 1)
                    End If
                    SetDataDecimal("cant_real", cantidad_real)
                    ' SetDataDecimal with Nothing writes 0, so moving clears the source quantity
                    ' rather than nulling the column.
                    If opcion_origen = "Mover" Then SetDataDecimal("cant_tipo", Nothing)
                Case "RT"
                    If opcion_destino = "Reemplazar" Then cantidad_tipo = cantidad_real Else cantidad_tipo += cantidad_real
                    SetDataDecimal("cant_tipo", cantidad_tipo)
                    If opcion_origen = "Mover" Then
                        LineasMedicion().Eliminar()
                        SetDataDecimal("cant_real", Nothing)
                    End If
                Case "CR"
                    '21/01/2008 Vuelok bug CR a través de la barra espaciadora
                    lm = LineasMedicion()
                    If opcion_destino = "Reemplazar" Then
                        lm.Eliminar()
                        cantidad_real = cantidad_certificada
                        posicion_LI = 1
                    Else
                        cantidad_real += cantidad_certificada
                        posicion_LI = lm.ultimaPosicion + 1
                    End If
                    Dim li_cert As Long
                    Dim linea_certificacion As clsLineaC
                    Dim li_medicion As Long
                    Dim linea_medicion As clsLineaM
                    lc = LineasCertificacion()
                    ' Each certification line is copied into a new measurement line at consecutive
                    ' positions, starting after the existing lines or at 1 when replacing.
                    For i As Integer = 0 To lc.numeroLineas - 1
                        li_cert = lc.data_view(i).Item("idx")
                        linea_certificacion = pmt_padre.LineaC(li_cert)
                        li_medicion = pmt_padre.CrearNuevaLineaM(idx, posicion_LI)
                        linea_medicion = pmt_padre.LineaM(li_medicion)
                        With linea_medicion
                            .datos.descripcion = linea_certificacion.GetDataString("descripcion")
                            .datos.ud = linea_certificacion.GetDataDecimal("ud")
                            .datos.longitud = linea_certificacion.GetDataDecimal("longitud")
                            .datos.anchura = linea_certificacion.GetDataDecimal("anchura")
                            .datos.altura = linea_certificacion.GetDataDecimal("altura")
                            .datos.parcial = linea_certificacion.GetDataDecimal("parcial")
                            .datos.tipo = linea_certificacion.GetDataInteger("tipo")
                            .datos.modificado = linea_certificacion.GetDataInteger("modificado")
                            .datos.adjuntos = linea_certificacion.GetDataAdjuntos
                        End With
                        linea_medicion.SetDatos()
                        ' Formula lines whose description contains "<" are re-evaluated after
                        ' copying. The running total swaps the copied partial for the evaluated
                        ' one, so a copied 5 that evaluates to 7 adds 2.
                        If linea_medicion.datos.tipo = ETipoLinea.Formula And linea_medicion.datos.descripcion.Contains("<") Then
                            cantidad_real -= linea_medicion.datos.parcial
                            Dim importe_interpretado As Decimal = linea_medicion.GetParcial
                            linea_medicion.SetDataDecimal("parcial", importe_interpretado)
                            cantidad_real += importe_interpretado
                        End If
                        posicion_LI += 1
                    Next
                    SetDataDecimal("cant_real", cantidad_real)
                    If opcion_origen = "Mover" Then
                        lc.Eliminar()
                        SetDataDecimal("cant_cert", Nothing)
                    End If
                Case "RC"
                    ' With the special replace, a link is transferred only when its real and
                    ' certified quantities already match; every other link is left untouched.
                    If reemplazo_especial And cantidad_real <> cantidad_certificada Then Exit Sub
                    lc = LineasCertificacion()
                    If opcion_destino = "Reemplazar" Then
                        lc.Eliminar()
                        cantidad_certificada = cantidad_real
                        posicion_LI = 1
                    Else
                        cantidad_certificada += cantidad_real
                        posicion_LI = lc.ultimaPosicion + 1
                    End If
                    Dim li_medicion As Long
                    Dim linea_medicion As clsLineaM
                    Dim li_cert As Long
                    Dim linea_certificacion As clsLineaC
                    lm = LineasMedicion()
                    For i As Integer = 0 To lm.numeroLineas - 1
                        li_medicion = lm.data_view(i).Item("idx")
                        linea_medicion = pmt_padre.LineaM(li_medicion)
                        li_cert = pmt_padre.CrearNuevaLineaC(idx, posicion_LI)
                        linea_certificacion = pmt_padre.LineaC(li_cert)
                        With linea_certificacion
                            .datos.descripcion = linea_medicion.GetDataString("descripcion")
                            .datos.ud = linea_medicion.GetDataDecimal("ud")
                            .datos.longitud = linea_medicion.GetDataDecimal("longitud")
                            .datos.anchura = linea_medicion.GetDataDecimal("anchura")
                            .datos.altura = linea_medicion.GetDataDecimal("altura")
                            .datos.parcial = linea_medicion.GetDataDecimal("parcial")
                            .datos.tipo = linea_medicion.GetDataInteger("tipo")
                            .datos.modificado = linea_medicion.GetDataInteger("modificado")
                            .datos.adjuntos = linea_medicion.GetDataAdjuntos
                        End With
                        linea_certificacion.SetDatos()
                        If linea_certificacion.datos.tipo = ETipoLinea.Formula And linea_certificacion.datos.descripcion.Contains("<") Then
                            cantidad_certificada -= linea_certificacion.datos.parcial
                            Dim importe_interpretado As Decimal = linea_certificacion.GetParcial
                            linea_certificacion.SetDataDecimal("parcial", importe_interpretado)
                            cantidad_certificada += importe_interpretado
                        End If
                        posicion_LI += 1
                    Next
                    SetDataDecimal("cant_cert", cantidad_certificada)
                    If opcion_origen = "Mover" Then
                        lm.Eliminar()
                        SetDataDecimal("cant_real", Nothing)
                    End If
                Case "TC"
                    lc = LineasCertificacion()
                    If opcion_destino = "Reemplazar" Then
                        lc.Eliminar()
                        cantidad_certificada = cantidad_tipo
                        posicion_LI = 1
                    Else
                        If cantidad_certificada <> 0 And lc.numeroLineas = 0 Then
                            Dim idx_lc As Long = pmt_padre.CrearNuevaLineaC(idx, 1)
                            Dim linea_certificacion As clsLineaC = pmt_padre.LineaC(idx_lc)
                            linea_certificacion.SetDataDecimal("ud", 1)
                            linea_certificacion.SetDataDecimal("longitud", cantidad_certificada)
                            linea_certificacion.SetDataDecimal("parcial", cantidad_certificada)
                            linea_certificacion.SetDataInteger("tipo", 1)
                        End If
                        cantidad_certificada += cantidad_tipo
                        posicion_LI = lc.ultimaPosicion + 1
                    End If
                    If cantidad_tipo <> 0 Then
                        Dim idx_lc As Long = pmt_padre.CrearNuevaLineaC(idx, posicion_LI)
                        Dim linea_certificacion As clsLineaC = pmt_padre.LineaC(idx_lc)
                        linea_certificacion.SetDataDecimal("ud", 1)
                        linea_certificacion.SetDataDecimal("longitud", cantidad_tipo)
                        linea_certificacion.SetDataDecimal("parcial", cantidad_tipo)
                        linea_certificacion.SetDataInteger("tipo", 1)
                    End If
                    SetDataDecimal("cant_cert", cantidad_certificada)
                    If opcion_origen = "Mover" Then SetDataDecimal("cant_tipo", Nothing)
                Case "CT"
                    If opcion_destino = "Reemplazar" Then cantidad_tipo = cantidad_certificada Else cantidad_tipo = cantidad_certificada + cantidad_tipo
                    SetDataDecimal("cant_tipo", cantidad_tipo)
                    If opcion_origen = "Mover" Then
                        LineasCertificacion().Eliminar()
                        SetDataDecimal("cant_cert", Nothing)
                    End If
            End Select
        End If
        ' Reached only for a plain item; the chapter path returns before this, so each recursive
        ' call saves on its own.
        pmt_padre.UpdateDataSet("PMT")
    End Sub
    ''' <summary>
    ''' Audits the measurement lines against the database. Each line's recomputed partial must equal
    ''' the stored one, and mismatches log the line number and make the result "error". Bad
    ''' positions and a cant_real that differs from the sum are only logged. Any exception returns
    ''' "fail".
    ''' </summary>
    Public Function ComprobarLineasMedicion() As String
        Try
            Dim ok As Boolean = True
            Dim total As Decimal
            Dim comando As New OleDbCommand("SELECT idx, posicion, parcial FROM LineasMedicion WHERE ([partida]= " & idx & ") ORDER BY posicion", pmt_padre.cnn)
            Dim adaptador As New OleDbDataAdapter(comando)
            Dim dataset As New DataSet
            adaptador.Fill(dataset, "LineasMedicion")
            Dim dataview As New DataView(dataset.Tables("LineasMedicion"))
            Dim lm As clsLineaM
            For i As Integer = 0 To dataview.Count - 1
                Dim idx_linea As Long = dataview(i).Item("idx")
                lm = pmt_padre.LineaM(idx_linea)
                Dim posicion As Integer = dataview(i).Item("posicion")
                ' Nothing compares as 0 for an Integer, so a position of 0 is reported as well as
                ' negative ones.
                If posicion < 0 Or posicion = Nothing Then AddLogIntegridadPresupuesto("Error en las posiciones")
                If lm.GetParcial <> TDec(dataview(i).Item("parcial")) Then
                    AddLogIntegridadPresupuesto("Error en la línea de medición " & i + 1)
                    ok = False
                End If
            Next
            total = GetDataDecimal("cant_real")
            If total <> LineasMedicion.GetSuma Then AddLogIntegridadPresupuesto("La cantidad no coincide con las líneas de medición, consulte al servicio técnico")
            If ok = True Then
                Return "ok"
            Else
                Return "error"
            End If
        Catch ex As Exception
            AddLog("clsPartida.ComprobarLineasMedicion: " & ex.Message)
            Return "fail"
        End Try
    End Function
    ''' <summary>
    ''' Same audit as ComprobarLineasMedicion, run on the certification lines and cant_cert.
    ''' </summary>
    Public Function ComprobarLineasCertificacion() As String
        Try
            Dim ok As Boolean = True
            Dim total As Decimal
            Dim comando As New OleDbCommand("SELECT idx, posicion, parcial FROM LineasCertificacion WHERE ([partida]= " & idx & ") ORDER BY posicion", pmt_padre.cnn)
            Dim adaptador As New OleDbDataAdapter(comando)
            Dim dataset As New DataSet
            adaptador.Fill(dataset, "LineasCertificacion")
            Dim dataview As New DataView(dataset.Tables("LineasCertificacion"))
            Dim lc As clsLineaC
            For i As Integer = 0 To dataview.Count - 1
                Dim idx_linea As Long = dataview(i).Item("idx")
                lc = pmt_padre.LineaC(idx_linea)
                Dim posicion As Integer = dataview(i).Item("posicion")
                If posicion < 0 Or posicion = Nothing Then AddLogIntegridadPresupuesto("Error en las posiciones")
                If lc.GetParcial <> TDec(dataview(i).Item("parcial")) Then
                    AddLogIntegridadPresupuesto("Error en la línea de certificación " & i + 1)
                    ok = False
                End If
            Next
            total = GetDataDecimal("cant_cert")
            If total <> LineasCertificacion.GetSuma Then AddLogIntegridadPresupuesto("La cantidad no coincide con las líneas de certificación, consulte al servicio técnico")
            If ok = True Then
                Return "ok"
            Else
                Return "error"
            End If
        Catch ex As Exception
            AddLog("clsPartida.ComprobarLineasCertificacion: " & ex.Message)
            Return "fail"
        End Try
    End Function
    ''' <summary>
    ''' Collapses the certification lines of a plain item into one summary line per certification
    ''' number, described "(cNN)". Chapters recurse, and the certification line table is saved and
    ''' cleared after each child.
    ''' </summary>
    Public Sub ResumirLineasCertificacion()
        Dim partida_padre As clsConcepto = pmt_padre.Concepto(idHijo) 'Este concepto aplicaría tanto para el concepto hijo que 
        'nunca surgió una certificada (en ese caso partida_padre=partida_hijo) como para un concepto hijo que nunca volvió a sufrir modificaciones
        'en cualquiera de las certificaciones emitidas posteriormente (en cuyo caso se tratará del concepto que contenga las líneas resumen).
        If partida_padre.esCapitulo Then
            Dim descomposicion As clsDescomposicion = partida_padre.Descomposicion
            For i As Integer = 0 To descomposicion.numeroHijos() - 1
                Dim idx_temporal As Long = descomposicion.data_view(i).Item("idx")
                Dim partida As clsPartida = pmt_padre.Partida(idx_temporal)
                partida.ResumirLineasCertificacion()
                pmt_padre.UpdateDataSet("LineasCertificacion")
                pmt_padre.ClearDataSet("LineasCertificacion")
            Next
        Else
            Dim cantidad_certificada As Decimal
            Dim modificado As Integer
            Dim certs(num_cert - 1) As Decimal
            Dim modificado_actual As Integer = 0
            Dim comando As New OleDbCommand("SELECT idx FROM LineasCertificacion WHERE ([partida]= " & idx & ") ORDER BY modificado", pmt_padre.cnn)
            Dim adaptador As New OleDbDataAdapter(comando)
            Dim dataset As New DataSet
            adaptador.Fill(dataset, "LineasCertificacion")
            Dim dataview As New DataView(dataset.Tables("LineasCertificacion"))
            ' With no lines, a nonzero certified quantity becomes a single line tagged with the
            ' previous certification (num_cert − 1), so num_cert 3 gives "(c02)"; a zero quantity
            ' leaves nothing to do.
            If dataview.Count = 0 Then
                cantidad_certificada = GetDataDecimal("cant_cert")
                If cantidad_certificada = 0 Then Exit Sub
                Dim linea_c As Long = pmt_padre.CrearNuevaLineaC(idx, 1)
                Dim clineaC As clsLineaC = pmt_padre.LineaC(linea_c)
                clineaC.SetDataString("descripcion", "(c" & Format(num_cert - 1, "00") & ")")
                clineaC.SetDataDecimal("ud", 1)
                clineaC.SetDataDecimal("longitud", cantidad_certificada)
                clineaC.SetDataDecimal("parcial", cantidad_certificada)
                clineaC.SetDataInteger("tipo", 1)
                clineaC.SetDataInteger("modificado", num_cert - 1)
                clineaC.SetDataInteger("posicion", 1)
                Exit Sub
            End If
            Dim suma As Decimal
            modificado_actual = 1
            For i As Integer = 0 To dataview.Count - 1
                Dim linea_c As Long = dataview(i).Item("idx")
                Dim clineaC As clsLineaC = pmt_padre.LineaC(linea_c)
                If linea_c > 0 Then
                    cantidad_certificada = clineaC.GetDataDecimal("parcial")
                    modificado = clineaC.GetDataInteger("modificado")
                    If modificado = 0 Then modificado = 1
                    If modificado <> modificado_actual Then
                        If modificado_actual > 0 Then certs(modificado_actual) = suma
                        modificado_actual = modificado
                        suma = 0
                    End If
                    suma += cantidad_certificada
                End If
            Next
            certs(modificado_actual) = suma
            ' All old lines are deleted, then certifications 1 to num_cert − 1 with a nonzero sum
            ' are written at consecutive positions from 1, so the example above becomes "(c01)" 8
            ' at position 1 and "(c02)" 4 at position 2.
            LineasCertificacion.Eliminar()
            Dim posicion As Integer = 1
            For i As Integer = 1 To num_cert - 1
                cantidad_certificada = certs(i)
                If cantidad_certificada <> 0 Then
                    Dim linea_c As Long = pmt_padre.CrearNuevaLineaC(idx, posicion)
                    Dim clineaC As clsLineaC = pmt_padre.LineaC(linea_c)
                    clineaC.SetDataString("descripcion", "(c" & Format(i, "00") & ")")
                    clineaC.SetDataDecimal("ud", 1)
                    clineaC.SetDataDecimal("longitud", cantidad_certificada)
                    clineaC.SetDataDecimal("parcial", cantidad_certificada)
                    clineaC.SetDataInteger("tipo", 1)
                    clineaC.SetDataInteger("modificado", i)
                    clineaC.SetDataInteger("posicion", posicion)
                    posicion += 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Marks each certification line of a plain item with its certification number; chapters
    ''' recurse through their decomposition.
    ''' </summary>
    Public Sub AñadirNumeroCertificacion()
        Dim cantidad_certificada As Decimal
        Dim partida_hijo As clsConcepto = pmt_padre.Concepto(idHijo)
        If partida_hijo.esCapitulo Then
            Dim descomposicion As clsDescomposicion = partida_hijo.Descomposicion
            For i As Integer = 0 To descomposicion.numeroHijos() - 1
                Dim idx_temporal As Long = descomposicion.data_view(i).Item("idx")
                Dim partida As clsPartida = modVarTypes.pmt.Partida(idx_temporal)
                partida.AñadirNumeroCertificacion()
            Next
            Exit Sub
        Else 'Estamos actualizando una partida
            Dim lc As clsLineasCertificacion = LineasCertificacion()
            Dim numeroLineas As Integer = lc.numeroLineas
            If numeroLineas > 0 Then
                For i As Integer = 0 To numeroLineas - 1
                    Dim idx_linea As Long = lc.data_view(i).Item("idx")
                    If idx_linea > 0 Then
                        Dim linea_certificacion As clsLineaC
                        linea_certificacion = pmt_padre.LineaC(idx_linea)
                        Dim modificado As Integer = linea_certificacion.GetDataInteger("modificado")
                        ' The prefix comes from the line's own modificado value, and a line that
                        ' already starts with it is skipped, so running this twice adds nothing;
                        ' modificado 2 and "Muro" give "(c02) Muro".
                        Dim prefijo As String = "(c" & Format(modificado, "00") & ")"
                        Dim descripcion = linea_certificacion.GetDataString("descripcion")
                        If Not descripcion.StartsWith(prefijo) Then
                            linea_certificacion.SetDataString("descripcion", prefijo & " " & descripcion)
                        End If
                    End If
                Next
            Else
                ' Without lines, a single line holding cant_cert is created and tagged with
                ' num_cert − 1, even when that quantity is 0.
                cantidad_certificada = GetDataDecimal("cant_cert")
                Dim idx_lc As Long = pmt_padre.CrearNuevaLineaC(idx, 1)
                Dim linea_certificacion As clsLineaC = pmt_padre.LineaC(idx_lc)
                linea_certificacion.SetDataString("descripcion", "(c" & Format(num_cert - 1, "00") & ")")
                linea_certificacion.SetDataDecimal("ud", 1)
                linea_certificacion.SetDataDecimal("longitud", cantidad_certificada)
                linea_certificacion.SetDataDecimal("parcial", cantidad_certificada)
                linea_certificacion.SetDataInteger("tipo", 1)
                linea_certificacion.SetDataInteger("modificado", num_cert - 1)
                linea_certificacion.SetDataInteger("posicion", 1)
            End If
        End If
    End Sub

End Class
