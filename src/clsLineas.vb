''' <summary>
''' Wraps the certification lines of one partida (row key `partida` in table LineasCertificacion) as
''' a position-sorted view over the parent budget's shared dataset. It counts, totals, renumbers,
''' deletes, copies and pastes those lines. Position shifts and deletion run SQL through the
''' parent's Ejecutar. Each of them first writes an undo record into the CambiosDH table, so the
''' undo entry always precedes the database change. Copy and paste talk only through user settings
''' under NORNEDOR/CopyPaste: CopiarLineas writes the source table and a slash-delimited idx list,
''' and PegarLineas reads them back, possibly from another budget file.
''' </summary>
Public Class clsLineasCertificacion
    ''' <summary>
    ''' Key of the owning partida; every query, filter and SQL update in this class is restricted to
    ''' rows whose `partida` column equals it.
    ''' </summary>
    Private partida As Long
    ''' <summary>
    ''' Parent budget that owns the shared DataSet and runs the SQL; this class holds no data of its
    ''' own beyond the view.
    ''' </summary>
    Private pmt_padre As clsPMTv8
    ''' <summary>
    ''' Public view over the shared LineasCertificacion table, filtered to this partida and ordered
    ''' by position; callers index into it directly.
    ''' </summary>
    Public data_view As DataView

#Region "Constructor"
    ''' <summary>
    ''' Pending edits on the table are pushed to the database before it is refilled, so the refill
    ''' does not overwrite unsaved changes.
    ''' </summary>
    Public Sub New(ByVal partida As Long, ByRef pmtPadre As clsPMTv8)

        Me.partida = partida
        Me.pmt_padre = pmtPadre

        pmt_padre.UpdateDataSet("LineasCertificacion")
        Dim select_text As String = "SELECT * FROM LineasCertificacion WHERE [partida]=" & partida
        pmt_padre.FillDataSet("LineasCertificacion", select_text)
        data_view = New DataView(pmt_padre.dataset.Tables("LineasCertificacion"))
        ' The row filter keeps only this partida's rows, whatever other rows the shared table
        ' holds.
        data_view.RowFilter = "[partida]=" & partida
        ' Ascending order by posicion is what lets ultimaPosicion read the highest position from
        ' the last row.
        data_view.Sort = "[posicion]"

    End Sub
#End Region

#Region "Public Functions"
    Public Function numeroLineas() As Integer
        Return data_view.Count
    End Function

    ''' <summary>
    ''' Returns the posicion of the last row in the sorted view, or 0 when there are no lines; with
    ''' positions 1, 2 and 5 it returns 5.
    ''' </summary>
    Public Function ultimaPosicion() As Integer
        If numeroLineas() = 0 Then
            Return 0
        Else
            Return data_view(numeroLineas() - 1)("posicion")
        End If
    End Function

    ''' <summary>
    ''' Flushes and clears the cached table, records a truncate undo entry, then detaches the lines
    ''' in the database without deleting them.
    ''' </summary>
    Public Sub Eliminar()
        Dim instruccion_sql As String

        pmt_padre.UpdateDataSet("LineasCertificacion")
        pmt_padre.ClearDataSet("LineasCertificacion")
        SaveUndo_Truncar()

        ' Negating the key moves the rows out of this partida while keeping them in the table;
        ' partida 42 becomes -42.
        instruccion_sql = "UPDATE LineasCertificacion SET partida=" & partida * -1 & " WHERE partida=" & partida
        pmt_padre.Ejecutar(instruccion_sql)
    End Sub

    ''' <summary>
    ''' Sums the parcial column over the view. Each value is read as text so that null cells, whose
    ''' ToString is empty, are skipped. For parcial values 2.5, null and 4 the total is 6.5.
    ''' </summary>
    Public Function GetSuma() As Decimal
        Dim dValor As String, total As Decimal = 0
        For i = 0 To data_view.Count - 1
            dValor = data_view(i)("parcial").ToString
            ' The non-empty string is converted to Decimal implicitly by the addition.
            If dValor <> "" Then total += dValor
        Next
        Return total
    End Function

    Public Sub IncrementarPosiciones(ByVal posicion As Integer)
        SaveUndo_IncrementarPosiciones(posicion)
        Dim instruccion_sql As String = "UPDATE LineasCertificacion SET [posicion]=[posicion]+1 WHERE [partida]=" & partida & " AND [posicion]>=" & posicion
        pmt_padre.Ejecutar(instruccion_sql)
    End Sub

    ''' <summary>
    ''' Closes the gap left at posicion by moving every strictly later line up one place; with 1, 3,
    ''' 4 left after removing 2, they become 1, 2, 3.
    ''' </summary>
    Public Sub DecrementarPosiciones(ByVal posicion As Integer)
        SaveUndo_DecrementarPosiciones(posicion)
        Dim instruccion_sql As String = "UPDATE LineasCertificacion SET [posicion]=[posicion]-1 WHERE [partida]=" & partida & " AND [posicion]>" & posicion
        pmt_padre.Ejecutar(instruccion_sql)
    End Sub

    ''' <summary>
    ''' Builds a slash-delimited list of the idx values in position order. For idx 7 and 12 the list
    ''' is "/7/12/"; with no lines it is "/", which PegarLineas treats as nothing to paste.
    ''' </summary>
    Public Sub CopiarLineas()
        Dim idx As Long, lineas_idx As String = "/"

        For i = 0 To numeroLineas() - 1
            idx = data_view(i)("idx")
            lineas_idx = lineas_idx & idx & "/"
        Next

        ' SaveSetting stores the values in the per-user VB settings store, where PegarLineas of
        ' either lines class can read them.
        SaveSetting("NORNEDOR", "CopyPaste", "tablaMC_origen", "LineasCertificacion")
        SaveSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", lineas_idx)

    End Sub

    ''' <summary>
    ''' Inserts the copied lines as new certification lines starting at posicion_inicial, in list
    ''' order. Each field is copied from a measurement or certification source line. Formula
    ''' references are resolved, and a line whose reference is cyclic is turned into a plain error
    ''' line with parcial 0.
    ''' </summary>
    Public Sub PegarLineas(ByVal posicion_inicial As Integer)
        Dim idx As Long, idxNuevaLinea As Long
        ' With no source budget recorded the default is empty, and the paste does nothing.
        Dim pmt_origen As String = GetSetting("NORNEDOR", "CopyPaste", "pmt_origen", "")
        Dim tabla_origen As String
        Dim posicion As Integer
        Dim linea_c As clsLineaC, linea_c_origen As clsLineaC
        Dim parcial As Decimal
        Dim descripcionRef As String, rutaRef As String
        Dim lineas_idx As String
        Dim longitudRef As Decimal
        Dim bRefValida As Boolean
        Dim linea_m_origen As clsLineaM, pmt_origen_temp As clsPMTv8
        Dim codigo_partida As String = ""

        If pmt_origen = "" Then Exit Sub
        ' A source path equal to the current budget reuses the open parent; any other path opens a
        ' second clsPMTv8 on that file.
        If pmt_origen = pmt_padre.rutaPresupuesto Then
            pmt_origen_temp = pmt_padre
        Else
            pmt_origen_temp = New clsPMTv8(pmt_origen, pmt_origen)
        End If

        lineas_idx = GetSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", "/")
        tabla_origen = GetSetting("NORNEDOR", "CopyPaste", "tablaMC_origen", "")

        ' The partida's concept code is only looked up for a positive key, so for zero or negative
        ' keys the cyclic-reference check receives an empty code.
        If partida > 0 Then
            Dim idx_concepto As Long = pmt_padre.Partida(partida).GetDataLong("hijo")
            codigo_partida = pmt_padre.Concepto(idx_concepto).GetDataCodigo()
        End If

        posicion = posicion_inicial
        ' Shared counter reset here; it ends as the number of loop passes, including passes whose
        ' source line no longer exists.
        numero_lineas_pegadas = 0

        ' The list is consumed from the front: GetFirstNode yields the next idx and GetRightRoute
        ' shortens the list, until only "/" remains.
        Do Until lineas_idx = "/"

            idxNuevaLinea = GetFirstNode(lineas_idx)

            ' The gap is opened before the existence check, so a missing source line still shifts
            ' the following lines and advances posicion.
            IncrementarPosiciones(posicion)

            ' A line is created only if the recorded source table names a line that still exists
            ' in the source budget.
            If (tabla_origen = "LineasMedicion" And pmt_origen_temp.ExisteLineaM(idxNuevaLinea)) Or (tabla_origen = "LineasCertificacion" And pmt_origen_temp.ExisteLineaC(idxNuevaLinea)) Then

                ' The new line is created directly at the gap just opened.
                idx = pmt_padre.CrearNuevaLineaC(partida, posicion)
                linea_c = pmt_padre.LineaC(idx)

                ' A measurement source gives ud, dimensions and parcial rounded with RoundDec to
                ' the precisions in decDN, decDD and decDS respectively.
                If tabla_origen = "LineasMedicion" Then

                    linea_m_origen = pmt_origen_temp.LineaM(idxNuevaLinea)
                    Dim tipo = linea_m_origen.GetDataInteger("tipo")
                    descripcionRef = linea_m_origen.GetDataString("descripcion")

                    With linea_c
                        .datos.descripcion = descripcionRef
                        .datos.ud = RoundDec(linea_m_origen.GetDataDecimal("ud"), decDN)
                        .datos.longitud = RoundDec(linea_m_origen.GetDataDecimal("longitud"), decDD)
                        .datos.anchura = RoundDec(linea_m_origen.GetDataDecimal("anchura"), decDD)
                        .datos.altura = RoundDec(linea_m_origen.GetDataDecimal("altura"), decDD)
                        .datos.parcial = RoundDec(linea_m_origen.GetDataDecimal("parcial"), decDS)
                        .datos.tipo = tipo
                        ' The pasted line starts as unmodified and carries no attachments from its
                        ' source.
                        .datos.modificado = 0
                        .datos.adjuntos = ""
                    End With
                    linea_c.SetDatos()

                    ' For a formula whose description contains "<", the first character is dropped
                    ' and leading spaces trimmed. The code then strips a leading keyword and
                    ' evaluates the rest as an expression. For example "< DOBLE X" leaves "DOBLE
                    ' X", and then "X".
                    If tipo = ETipoLinea.Formula And descripcionRef.Contains("<") Then
                        rutaRef = descripcionRef.Substring(1).TrimStart
                        ' Keywords are matched case-insensitively in this order, and the short
                        ' "DE" prefix is tried last; any other start marks the reference as
                        ' invalid and longitud is left as copied.
                        If rutaRef.ToUpper.StartsWith("IGUAL") Then
                            rutaRef = rutaRef.Substring(5).TrimStart
                            bRefValida = True
                        ElseIf rutaRef.ToUpper.StartsWith("DOBLE") Then
                            rutaRef = rutaRef.Substring(5).TrimStart
                            bRefValida = True
                        ElseIf rutaRef.ToUpper.StartsWith("TRIPLE") Then
                            rutaRef = rutaRef.Substring(6).TrimStart
                            bRefValida = True
                        ElseIf rutaRef.ToUpper.StartsWith("A DEDUCIR") Then
                            rutaRef = rutaRef.Substring(9).TrimStart
                            bRefValida = True
                        ElseIf rutaRef.ToUpper.StartsWith("DE") Then
                            rutaRef = rutaRef.Substring(2).TrimStart
                            bRefValida = True
                        Else
                            bRefValida = False
                        End If
                        If bRefValida Then
                            ' The stripped reference is evaluated in the "CERT" context and,
                            ' rounded to decDS, replaces longitud.
                            longitudRef = RoundDec(EvaluarExpresionAlgebraica(rutaRef, "CERT"), decDS)
                            linea_c.SetDataDecimal("longitud", longitudRef)
                        End If
                        ' A reference that loops back to this partida's code turns the line into a
                        ' Normal line with description "_error_en_referencia_" and parcial 0;
                        ' otherwise parcial is recomputed from the line's own fields.
                        If contieneReferenciaCiclica(rutaRef, codigo_partida, "CERT") Then
                            linea_c.SetDataString("descripcion", "_error_en_referencia_")
                            linea_c.SetDataInteger("tipo", ETipoLinea.Normal)
                            parcial = 0
                        Else
                            parcial = linea_c.GetParcial()
                        End If
                    Else
                        parcial = linea_c.GetParcial()
                    End If


                Else

                    ' A certification source copies the same fields with the same rounding.
                    linea_c_origen = pmt_origen_temp.LineaC(idxNuevaLinea)
                    Dim tipo = linea_c_origen.GetDataInteger("tipo")
                    descripcionRef = linea_c_origen.GetDataString("descripcion")

                    With linea_c
                        .datos.descripcion = descripcionRef
                        .datos.ud = RoundDec(linea_c_origen.GetDataDecimal("ud"), decDN)
                        .datos.longitud = RoundDec(linea_c_origen.GetDataDecimal("longitud"), decDD)
                        .datos.anchura = RoundDec(linea_c_origen.GetDataDecimal("anchura"), decDD)
                        .datos.altura = RoundDec(linea_c_origen.GetDataDecimal("altura"), decDD)
                        .datos.parcial = RoundDec(linea_c_origen.GetDataDecimal("parcial"), decDS)
                        .datos.tipo = tipo
                        .datos.modificado = 0
                        .datos.adjuntos = ""
                    End With
                    linea_c.SetDatos()

                    ' Unlike the measurement branch, formula references from a certification
                    ' source are handled only when partida is positive.
                    If tipo = ETipoLinea.Formula And descripcionRef.Contains("<") And partida > 0 Then
                        rutaRef = descripcionRef.Substring(1).TrimStart
                        ' Re-evaluation happens only when pasting from another budget file; within
                        ' the same file the copied longitud is kept, but the cyclic check below
                        ' still runs.
                        If pmt_origen_temp.rutaPresupuesto <> pmt_padre.rutaPresupuesto Then
                            If rutaRef.ToUpper.StartsWith("IGUAL") Then
                                rutaRef = rutaRef.Substring(5).TrimStart
                                bRefValida = True
                            ElseIf rutaRef.ToUpper.StartsWith("DOBLE") Then
                                rutaRef = rutaRef.Substring(5).TrimStart
                                bRefValida = True
                            ElseIf rutaRef.ToUpper.StartsWith("TRIPLE") Then
                                rutaRef = rutaRef.Substring(6).TrimStart
                                bRefValida = True
                            ElseIf rutaRef.ToUpper.StartsWith("A DEDUCIR") Then
                                rutaRef = rutaRef.Substring(9).TrimStart
                                bRefValida = True
                            ElseIf rutaRef.ToUpper.StartsWith("DE") Then
                                rutaRef = rutaRef.Substring(2).TrimStart
                                bRefValida = True
                            Else
                                bRefValida = False
                            End If
                            If bRefValida Then
                                longitudRef = RoundDec(EvaluarExpresionAlgebraica(rutaRef, "CERT"), decDS)
                                linea_c.SetDataDecimal("longitud", longitudRef)
                            End If
                        End If
                        If contieneReferenciaCiclica(rutaRef, codigo_partida, "CERT") Then
                            linea_c.SetDataString("descripcion", "_error_en_referencia_")
                            linea_c.SetDataInteger("tipo", ETipoLinea.Normal)
                            parcial = 0
                        Else
                            parcial = linea_c.GetParcial()
                        End If
                    Else
                        parcial = linea_c.GetParcial()
                    End If

                End If

                ' The computed parcial always overwrites the value copied from the source.
                linea_c.SetDataDecimal("parcial", parcial)

            End If

            ' posicion advances on every pass, so consecutive source lines land in consecutive
            ' slots starting at posicion_inicial.
            lineas_idx = GetRightRoute(lineas_idx)
            posicion += 1
            numero_lineas_pegadas += 1

        Loop

        ' Pushes all the new lines and edits to the database once, after the loop.
        pmt_padre.UpdateDataSet("LineasCertificacion")

    End Sub
#End Region

#Region "Undo"
    ''' <summary>
    ''' Records a truncate entry for this partida in CambiosDH so the deletion done by Eliminar can
    ''' be undone.
    ''' </summary>
    Public Sub SaveUndo_Truncar()
        ' Nothing is recorded unless the form frmGrid1 is open, nor when grabar_deshacer is off.
        If Not isOpen("frmGrid1") Then Exit Sub
        If grabar_deshacer Then
            ' LimpiarDeshacer runs before the new entry is added.
            LimpiarDeshacer()

            Dim campos As String = ""
            ' campos holds the parameters as tags, for example "<partida>42</partida>".
            campos &= "<partida>" & partida & "</partida>"

            Dim dr As DataRow
            Dim idx As Long = pmt_padre.idx_deshacer

            dr = pmt_padre.dataset.Tables("CambiosDH").NewRow()
            dr.BeginEdit()
            ' The row key comes from the parent's running counter, which is bumped after the row
            ' is added.
            dr("idx") = idx
            dr("tabla") = "LineasCertificacion"
            dr("id") = numUndo
            dr("operacion") = dhTRUNCAR
            dr("subId") = numDH_subId
            dr("campos") = campos
            dr.EndEdit()
            pmt_padre.dataset.Tables("CambiosDH").Rows.Add(dr)

            ' Both counters advance once per record. Several records written while numUndo stays
            ' unchanged therefore share one id and are ordered by increasing subId.
            pmt_padre.idx_deshacer += 1
            numDH_subId += 1
        End If
    End Sub

    ''' <summary>
    ''' Records the partida and the posicion passed to DecrementarPosiciones, as for example
    ''' "&lt;partida&gt;42&lt;/partida&gt;&lt;posicion&gt;2&lt;/posicion&gt;", under the decrement
    ''' operation code.
    ''' </summary>
    Public Sub SaveUndo_DecrementarPosiciones(ByVal posicion As Integer)
        If Not isOpen("frmGrid1") Then Exit Sub
        If grabar_deshacer Then
            LimpiarDeshacer()

            Dim campos As String = ""
            campos &= "<partida>" & partida & "</partida>"
            campos &= "<posicion>" & posicion & "</posicion>"

            Dim dr As DataRow
            Dim idx As Long = pmt_padre.idx_deshacer

            dr = pmt_padre.dataset.Tables("CambiosDH").NewRow()
            dr.BeginEdit()
            dr("idx") = idx
            dr("tabla") = "LineasCertificacion"
            dr("id") = numUndo
            dr("operacion") = dhDECREMENTAR_POSICIONES
            dr("subId") = numDH_subId
            dr("campos") = campos
            dr.EndEdit()
            pmt_padre.dataset.Tables("CambiosDH").Rows.Add(dr)

            pmt_padre.idx_deshacer += 1
            numDH_subId += 1
        End If
    End Sub

    ''' <summary>
    ''' Same record as for a decrement, but with the increment operation code. It is written once
    ''' for every gap opened, including each pass of PegarLineas.
    ''' </summary>
    Public Sub SaveUndo_IncrementarPosiciones(ByVal posicion As Integer)
        If Not isOpen("frmGrid1") Then Exit Sub
        If grabar_deshacer Then
            LimpiarDeshacer()

            Dim campos As String = ""
            campos &= "<partida>" & partida & "</partida>"
            campos &= "<posicion>" & posicion & "</posicion>"

            Dim dr As DataRow
            Dim idx As Long = pmt_padre.idx_deshacer

            dr = pmt_padre.dataset.Tables("CambiosDH").NewRow()
            dr.BeginEdit()
            dr("idx") = idx
            dr("tabla") = "LineasCertificacion"
            dr("id") = numUndo
            dr("operacion") = dhINCREMENTAR_POSICIONES
            dr("subId") = numDH_subId
            dr("campos") = campos
            dr.EndEdit()
            pmt_padre.dataset.Tables("CambiosDH").Rows.Add(dr)

            pmt_padre.idx_deshacer += 1
            numDH_subId += 1
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Wrapper que facilita el trabajo con las lineas de medicion
''' </summary>
Public Class clsLineasMedicion
    ''' <summary>
    ''' Key of the owning partida in LineasMedicion; all filters and SQL in this class use it.
    ''' </summary>
    Private partida As Long
    Private pmt_padre As clsPMTv8
    ''' <summary>
    ''' View of this partida's measurement lines, sorted by posicion, over the parent's shared
    ''' table.
    ''' </summary>
    Public data_view As DataView

#Region "Constructor"
    ''' <summary>
    ''' Flushes, refills and filters the LineasMedicion table in the same order as the certification
    ''' constructor, for the same reasons.
    ''' </summary>
    Public Sub New(ByVal partida As Long, ByRef pmtPadre As clsPMTv8)

        Me.partida = partida
        Me.pmt_padre = pmtPadre

        pmt_padre.UpdateDataSet("LineasMedicion")
        Dim select_text As String = "SELECT * FROM LineasMedicion WHERE [partida]=" & partida
        pmt_padre.FillDataSet("LineasMedicion", select_text)
        data_view = New DataView(pmt_padre.dataset.Tables("LineasMedicion"))
        data_view.RowFilter = "[partida]=" & partida
        data_view.Sort = "[posicion]"

    End Sub
#End Region

    Public Function numeroLineas() As Integer
        Return data_view.Count
    End Function

    ''' <summary>
    ''' Highest posicion among the lines, read from the last row of the sorted view, or 0 when there
    ''' are none.
    ''' </summary>
    Public Function ultimaPosicion() As Integer
        If numeroLineas() = 0 Then
            Return 0
        Else
            Return data_view(numeroLineas() - 1)("posicion")
        End If
    End Function

    ''' <summary>
    ''' Detaches the lines by negating their partida key in the database after clearing the cached
    ''' table and recording a truncate entry.
    ''' </summary>
    Public Sub Eliminar()
        Dim instruccion_sql As String

        pmt_padre.UpdateDataSet("LineasMedicion")
        pmt_padre.ClearDataSet("LineasMedicion")
        SaveUndo_Truncar()

        instruccion_sql = "UPDATE LineasMedicion SET partida=" & partida * -1 & " WHERE partida=" & partida
        pmt_padre.Ejecutar(instruccion_sql)
    End Sub

    ''' <summary>
    ''' Totals parcial, skipping cells whose text is empty; values 1, null and 3 give 4.
    ''' </summary>
    Public Function GetSuma() As Decimal
        Dim dValor As String, total As Decimal = 0
        For i = 0 To data_view.Count - 1
            dValor = data_view(i)("parcial").ToString
            If dValor <> "" Then total += dValor
        Next
        Return total
    End Function

    ''' <summary>
    ''' Moves every line at or after posicion down one slot, after recording the undo entry.
    ''' </summary>
    Public Sub IncrementarPosiciones(ByVal posicion As Integer)
        SaveUndo_IncrementarPosiciones(posicion)
        Dim instruccion_sql As String = "UPDATE LineasMedicion SET [posicion]=[posicion]+1 WHERE [partida]=" & partida & " AND [posicion]>=" & posicion
        pmt_padre.Ejecutar(instruccion_sql)
    End Sub

    ''' <summary>
    ''' Moves every line strictly after posicion up one slot, after recording the undo entry.
    ''' </summary>
    Public Sub DecrementarPosiciones(ByVal posicion As Integer)
        SaveUndo_DecrementarPosiciones(posicion)
        Dim instruccion_sql As String = "UPDATE LineasMedicion SET [posicion]=[posicion]-1 WHERE [partida]=" & partida & " AND [posicion]>" & posicion
        pmt_padre.Ejecutar(instruccion_sql)
    End Sub

    ''' <summary>
    ''' Publishes this partida's line idx values as "/a/b/.../" together with the table name
    ''' LineasMedicion, for a later PegarLineas.
    ''' </summary>
    Public Sub CopiarLineas()
        Dim idx As Long, lineas_idx As String = "/"

        For i = 0 To numeroLineas() - 1
            idx = data_view(i)("idx")
            lineas_idx = lineas_idx & idx & "/"
        Next

        SaveSetting("NORNEDOR", "CopyPaste", "tablaMC_origen", "LineasMedicion")
        SaveSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", lineas_idx)

    End Sub

    ''' <summary>
    ''' Pastes copied lines as measurement lines, structured like the certification paste. Fields
    ''' are copied without rounding, references are evaluated in the "REAL" context, and the branch
    ''' conditions on partida and budget are swapped between the two source tables.
    ''' </summary>
    Public Sub PegarLineas(ByVal posicion_inicial As Integer)
        Dim idx As Long, idxNuevaLinea As Long
        ' Here a missing source-budget setting defaults to the current budget's path, so the paste
        ' proceeds against the open budget.
        Dim pmt_origen As String = GetSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt_padre.rutaPresupuesto)
        Dim tabla_origen As String
        Dim posicion As Integer
        Dim linea_m As clsLineaM, linea_c_origen As clsLineaC
        Dim parcial As Decimal
        Dim descripcionRef As String, rutaRef As String
        Dim lineas_idx As String
        Dim longitudRef As Decimal
        Dim bRefValida As Boolean
        Dim linea_m_origen As clsLineaM, pmt_origen_temp As clsPMTv8
        Dim codigo_partida As String = ""

        If pmt_origen = "" Then Exit Sub
        If pmt_origen = pmt_padre.rutaPresupuesto Then
            pmt_origen_temp = pmt_padre
        Else
            pmt_origen_temp = New clsPMTv8(pmt_origen, pmt_origen)
        End If

        lineas_idx = GetSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", "/")
        tabla_origen = GetSetting("NORNEDOR", "CopyPaste", "tablaMC_origen", "")

        If partida > 0 Then
            Dim idx_concepto As Long = pmt_padre.Partida(partida).GetDataLong("hijo")
            codigo_partida = pmt_padre.Concepto(idx_concepto).GetDataCodigo()
        End If

        posicion = posicion_inicial
        numero_lineas_pegadas = 0

        Do Until lineas_idx = "/"

            idxNuevaLinea = GetFirstNode(lineas_idx)

            ' As in the certification paste, the gap opens before the existence check, so a
            ' missing source line still leaves its slot.
            IncrementarPosiciones(posicion)

            If (tabla_origen = "LineasMedicion" And pmt_origen_temp.ExisteLineaM(idxNuevaLinea)) Or (tabla_origen = "LineasCertificacion" And pmt_origen_temp.ExisteLineaC(idxNuevaLinea)) Then

                ' The new measurement line takes the slot at posicion just freed by the shift.
                idx = pmt_padre.CrearNuevaLineaM(partida, posicion)
                linea_m = pmt_padre.LineaM(idx)

                If tabla_origen = "LineasMedicion" Then

                    linea_m_origen = pmt_origen_temp.LineaM(idxNuevaLinea)
                    Dim tipo = linea_m_origen.GetDataInteger("tipo")
                    descripcionRef = linea_m_origen.GetDataString("descripcion")

                    ' Values from a measurement source are copied as stored, without rounding.
                    With linea_m
                        .datos.descripcion = descripcionRef
                        .datos.ud = linea_m_origen.GetDataDecimal("ud")
                        .datos.longitud = linea_m_origen.GetDataDecimal("longitud")
                        .datos.anchura = linea_m_origen.GetDataDecimal("anchura")
                        .datos.altura = linea_m_origen.GetDataDecimal("altura")
                        .datos.parcial = linea_m_origen.GetDataDecimal("parcial")
                        .datos.tipo = tipo
                        .datos.modificado = 0
                        .datos.adjuntos = ""
                    End With
                    linea_m.SetDatos()

                    ' For a measurement source, references are handled only when partida is
                    ' positive. They are re-evaluated only when the source is a different budget
                    ' file; the cyclic check runs in both cases.
                    If tipo = ETipoLinea.Formula And descripcionRef.Contains("<") And partida > 0 Then
                        rutaRef = descripcionRef.Substring(1).TrimStart
                        If pmt_origen_temp.rutaPresupuesto <> pmt_padre.rutaPresupuesto Then
                            If rutaRef.ToUpper.StartsWith("IGUAL") Then
                                rutaRef = rutaRef.Substring(5).TrimStart
                                bRefValida = True
                            ElseIf rutaRef.ToUpper.StartsWith("DOBLE") Then
                                rutaRef = rutaRef.Substring(5).TrimStart
                                bRefValida = True
                            ElseIf rutaRef.ToUpper.StartsWith("TRIPLE") Then
                                rutaRef = rutaRef.Substring(6).TrimStart
                                bRefValida = True
                            ElseIf rutaRef.ToUpper.StartsWith("A DEDUCIR") Then
                                rutaRef = rutaRef.Substring(9).TrimStart
                                bRefValida = True
                            ElseIf rutaRef.ToUpper.StartsWith("DE") Then
                                rutaRef = rutaRef.Substring(2).TrimStart
                                bRefValida = True
                            Else
                                bRefValida = False
                            End If
                            If bRefValida Then
                                ' Evaluation uses the "REAL" context, and the result is rounded to
                                ' decDS before it replaces longitud.
                                longitudRef = RoundDec(EvaluarExpresionAlgebraica(rutaRef, "REAL"), decDS)
                                linea_m.SetDataDecimal("longitud", longitudRef)
                            End If
                        End If
                        If contieneReferenciaCiclica(rutaRef, codigo_partida, "REAL") Then
                            linea_m.SetDataString("descripcion", "_error_en_referencia_")
                            linea_m.SetDataInteger("tipo", ETipoLinea.Normal)
                            parcial = 0
                        Else
                            parcial = linea_m.GetParcial()
                        End If
                    Else
                        parcial = linea_m.GetParcial()
                    End If

                Else

                    ' A certification source is also copied without rounding, and its formula
                    ' references are always re-parsed and re-evaluated, whatever the partida or
                    ' source file.
                    linea_c_origen = pmt_origen_temp.LineaC(idxNuevaLinea)
                    Dim tipo = linea_c_origen.GetDataInteger("tipo")
                    descripcionRef = linea_c_origen.GetDataString("descripcion")

                    With linea_m
                        .datos.descripcion = descripcionRef
                        .datos.ud = linea_c_origen.GetDataDecimal("ud")
                        .datos.longitud = linea_c_origen.GetDataDecimal("longitud")
                        .datos.anchura = linea_c_origen.GetDataDecimal("anchura")
                        .datos.altura = linea_c_origen.GetDataDecimal("altura")
                        .datos.parcial = linea_c_origen.GetDataDecimal("parcial")
                        .datos.tipo = tipo
                        .datos.modificado = 0
                        .datos.adjuntos = ""
                    End With
                    linea_m.SetDatos()

                    If tipo = ETipoLinea.Formula And descripcionRef.Contains("<") Then
                        rutaRef = descripcionRef.Substring(1).TrimStart
                        If rutaRef.ToUpper.StartsWith("IGUAL") Then
                            rutaRef = rutaRef.Substring(5).TrimStart
                            bRefValida = True
                        ElseIf rutaRef.ToUpper.StartsWith("DOBLE") Then
                            rutaRef = rutaRef.Substring(5).TrimStart
                            bRefValida = True
                        ElseIf rutaRef.ToUpper.StartsWith("TRIPLE") Then
                            rutaRef = rutaRef.Substring(6).TrimStart
                            bRefValida = True
                        ElseIf rutaRef.ToUpper.StartsWith("A DEDUCIR") Then
                            rutaRef = rutaRef.Substring(9).TrimStart
                            bRefValida = True
                        ElseIf rutaRef.ToUpper.StartsWith("DE") Then
                            rutaRef = rutaRef.Substring(2).TrimStart
                            bRefValida = True
                        Else
                            bRefValida = False
                        End If
                        If bRefValida Then
                            longitudRef = RoundDec(EvaluarExpresionAlgebraica(rutaRef, "REAL"), decDS)
                            linea_m.SetDataDecimal("longitud", longitudRef)
                        End If
                        ' A cyclic reference yields an error description, a Normal type and
                        ' parcial 0, exactly as in the other branch.
                        If contieneReferenciaCiclica(rutaRef, codigo_partida, "REAL") Then
                            linea_m.SetDataString("descripcion", "_error_en_referencia_")
                            linea_m.SetDataInteger("tipo", ETipoLinea.Normal)
                            parcial = 0
                        Else
                            parcial = linea_m.GetParcial()
                        End If
                    Else
                        parcial = linea_m.GetParcial()
                    End If

                End If

                ' The recomputed parcial replaces the copied one before moving to the next idx.
                linea_m.SetDataDecimal("parcial", parcial)

            End If

            lineas_idx = GetRightRoute(lineas_idx)
            posicion += 1
            numero_lineas_pegadas += 1

        Loop

        ' One final update writes every pasted line to the database.
        pmt_padre.UpdateDataSet("LineasMedicion")

    End Sub

#Region "Undo"
    ''' <summary>
    ''' Unlike the other undo recorders here, this one has no isOpen check, so it writes its entry
    ''' whenever grabar_deshacer is set.
    ''' </summary>
    Public Sub SaveUndo_Truncar()
        If grabar_deshacer Then
            LimpiarDeshacer()

            Dim campos As String = ""
            campos &= "<partida>" & partida & "</partida>"

            Dim dr As DataRow
            Dim idx As Long = pmt_padre.idx_deshacer

            dr = pmt_padre.dataset.Tables("CambiosDH").NewRow()
            dr.BeginEdit()
            dr("idx") = idx
            dr("tabla") = "LineasMedicion"
            dr("id") = numUndo
            dr("operacion") = dhTRUNCAR
            dr("subId") = numDH_subId
            dr("campos") = campos
            dr.EndEdit()
            pmt_padre.dataset.Tables("CambiosDH").Rows.Add(dr)

            pmt_padre.idx_deshacer += 1
            numDH_subId += 1
        End If
    End Sub

    ''' <summary>
    ''' Records a decrement entry with partida and posicion tags, only while frmGrid1 is open and
    ''' grabar_deshacer is set, and advances idx_deshacer and numDH_subId.
    ''' </summary>
    Public Sub SaveUndo_DecrementarPosiciones(ByVal posicion As Integer)
        If Not isOpen("frmGrid1") Then Exit Sub
        If grabar_deshacer Then
            LimpiarDeshacer()

            Dim campos As String = ""
            campos &= "<partida>" & partida & "</partida>"
            campos &= "<posicion>" & posicion & "</posicion>"

            Dim dr As DataRow
            Dim idx As Long = pmt_padre.idx_deshacer

            dr = pmt_padre.dataset.Tables("CambiosDH").NewRow()
            dr.BeginEdit()
            dr("idx") = idx
            dr("tabla") = "LineasMedicion"
            dr("id") = numUndo
            dr("operacion") = dhDECREMENTAR_POSICIONES
            dr("subId") = numDH_subId
            dr("campos") = campos
            dr.EndEdit()
            pmt_padre.dataset.Tables("CambiosDH").Rows.Add(dr)

            pmt_padre.idx_deshacer += 1
            numDH_subId += 1
        End If
    End Sub

    ''' <summary>
    ''' Records an increment entry in the same format; PegarLineas writes one for every pass of its
    ''' loop.
    ''' </summary>
    Public Sub SaveUndo_IncrementarPosiciones(ByVal posicion As Integer)
        If Not isOpen("frmGrid1") Then Exit Sub
        If grabar_deshacer Then
            LimpiarDeshacer()

            Dim campos As String = ""
            campos &= "<partida>" & partida & "</partida>"
            campos &= "<posicion>" & posicion & "</posicion>"

            Dim dr As DataRow
            Dim idx As Long = pmt_padre.idx_deshacer

            dr = pmt_padre.dataset.Tables("CambiosDH").NewRow()
            dr.BeginEdit()
            dr("idx") = idx
            dr("tabla") = "LineasMedicion"
            dr("id") = numUndo
            dr("operacion") = dhINCREMENTAR_POSICIONES
            dr("subId") = numDH_subId
            dr("campos") = campos
            dr.EndEdit()
            pmt_padre.dataset.Tables("CambiosDH").Rows.Add(dr)

            pmt_padre.idx_deshacer += 1
            numDH_subId += 1
        End If
    End Sub

#End Region

End Class
