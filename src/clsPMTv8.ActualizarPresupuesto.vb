' Copies a concept and, recursively, its whole decomposition from another clsPMTv8 budget into
' this one, then keeps references, loop checks and amounts consistent. DescargarConcepto creates
' the copy and copies its attachments and variables. For each child line it first downloads the
' child, or reuses, renames or replaces an existing one, then adds the line and its amounts,
' splitting its progress range among the children as it recurses. ExisteEstructuraCiclica and
' esDescendiente walk Descomposiciones rows in the database to tell whether linking two concepts
' would close a loop. The Reemplazar methods rewrite "<code>" references in measurement and
' certification lines, ActualizarReferencias_LineasMedicion pushes a new value into such lines and
' their partida, and ActualizarPresupuesto recalculates every concept flagged esNuevo. State is
' shared through class fields such as total_tipo, total_real, total_cert, dp_comparadas,
' idx_variables and contiene_referencia_ciclica.
Partial Public Class clsPMTv8

    ''' <summary>
    ''' Copies concept codigo_origen of pmt_origen into this budget under nuevo_codigo, recursing
    ''' for each child not yet present. inicio_progreso..fin_progreso is the part of the progress
    ''' bar this call may use, and its children get consecutive equal slices of it. Codes containing
    ''' "$" take a simpler path in which existing children are linked as they are.
    ''' </summary>
    Public Sub DescargarConcepto(ByRef pmt_origen As clsPMTv8, ByVal codigo_origen As String, ByVal nuevo_codigo As String, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)
        Dim cmd As OleDb.OleDbCommand
        Dim codigo, codigo_capitulo, codigo_parametrico As String
        Dim concepto_origen, concepto_hijo, concepto_hijo_destino, concepto_destino As clsConcepto
        Dim idx_concepto_origen, idx_concepto_destino, idx_hijo_destino, idx_partida_origen, idx_partida_destino, id_hijo As Long
        Dim posicion, num_hijos, uso_temp, len_ref As Integer
        Dim subconcepto As clsDescomposicion
        Dim data_view As New DataView
        Dim row As DataRow
        Dim partida_origen, partida_destino As clsPartida
        Dim idx_hijos() As Long
        Dim dif, raux, precio As Decimal
        Dim inicio, fin As Integer
        Dim nombre_archivo, titulo, url, pmt_origen_adjuntos As String
        Dim adapter As OleDb.OleDbDataAdapter
        Dim ds As DataSet
        Dim i As Integer
        Dim f As String
        Dim id_ref As Long
        Dim ubicacion_anterior As Rectangle
        Dim idx_temp As Integer
        Dim r As Decimal

        '---- Creo una copia del concepto en el presupuesto
        frmMain.txtInfo.Text = nuevo_codigo
        concepto_origen = pmt_origen.Concepto(codigo_origen)
        ' Unless codificacion_dll is "1", a parametric source passes its descripParamDLL value on
        ' to this budget, but only when that value is not empty, so an existing value here is
        ' never cleared.
        If codificacion_dll <> "1" Then
            If concepto_origen.esParametrico Then
                codigo_parametrico = pmt_origen.GetOtrosDatos("descripParamDLL", "")
                If codigo_parametrico <> "" Then
                    SetOtrosDatos("descripParamDLL", codigo_parametrico)
                End If
            End If
        End If
        ' The source's idx is kept because the attachment and variable queries below key on the
        ' source's own ids, not on the new copy's.
        idx_concepto_origen = concepto_origen.GetDataLong("idx")
        idx_concepto_destino = CrearNuevoConcepto()
        concepto_destino = Concepto(idx_concepto_destino)
        concepto_destino.SetDataString("codigo", nuevo_codigo)
        With concepto_destino
            .datos.codigo = nuevo_codigo
            .datos.ud = concepto_origen.GetDataUnidades
            ' Every apostrophe in the copied texts becomes a dot, so "d'obra" arrives as "d.obra".
            .datos.textocorto = concepto_origen.GetDataTextoCorto.Replace("'", ".")
            .datos.resumen = concepto_origen.GetDataString("resumen").Replace("'", ".")
            .datos.textolargo = concepto_origen.GetDataTextoLargo.Replace("'", ".")
            .datos.precio = concepto_origen.GetDataPrecio
            .datos.es_capitulo = concepto_origen.esCapitulo
            .datos.contiene_subcapitulos = concepto_origen.contieneSubcapitulos
            .datos.tipo = concepto_origen.GetDataTipo
            ' Depth starts at 0 and attachments start empty and are added below; uso starts at 1,
            ' the copy's first appearance.
            .datos.profundidad = 0
            .datos.adjuntos = ""
            .datos.info = concepto_origen.GetDataString("info").Replace("'", ".")
            .datos.formato = concepto_origen.GetDataString("formato").Replace("'", ".")
            .datos.uso = 1
        End With

        ' Configuracion si se ha de copiar el ambito adjunto de la APU asociada
        concepto_destino.SetDatos()
        ' Attachments are copied only when both the user setting confCopiarAA and this budget's
        ' confEnviarAA are "SI"; each counts as "SI" when unset.
        If GetSetting("NORNEDOR", "CfgUser", "confCopiarAA", "SI") = "SI" And GetOtrosDatos("confEnviarAA", "SI") = "SI" Then
            ' A stored CopyPaste setting for the source's attachment folder wins over
            ' pmt_origen.rutaAdjuntos.
            pmt_origen_adjuntos = GetSetting("NORNEDOR", "CopyPaste", "pmt_origen_adjuntos", pmt_origen.rutaAdjuntos)
            ' Descarga de archivos adjuntos si los hubiera
            cmd = New OleDb.OleDbCommand("SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx_concepto_origen & " ORDER BY [posicion]", pmt_origen.cnn)
            adapter = New OleDb.OleDbDataAdapter(cmd)
            ds = New DataSet
            adapter.Fill(ds, "Adjuntos")
            data_view = New DataView(ds.Tables("Adjuntos"))
            len_ref = data_view.Count
            For i = 0 To data_view.Count - 1
                nombre_archivo = data_view(i)("nombre_archivo")
                id_ref = data_view(i)("id_referencia")
                titulo = data_view(i)("titulo")
                ' A title of "#" marks an entry whose nombre_archivo is used as the path itself,
                ' with no URL. Otherwise the path is folder\id_referencia\file, so folder D,
                ' reference 12 and plano.pdf give D\12\plano.pdf.
                If titulo = "#" Then
                    f = nombre_archivo
                    url = ""
                Else
                    f = pmt_origen_adjuntos & "\" & id_ref & "\" & nombre_archivo
                    url = data_view(i)("url")
                End If
                ' Entries are added in the source's posicion order, since the query sorts by it.
                concepto_destino.AñadirArchivoAdjunto(0, f, 0, titulo, url)
            Next
            ' When at least one attachment was copied, showAA is set on pmt. On working areas 1024
            ' pixels wide or less, the tipo columns are switched off first.
            If len_ref > 0 Then
                ubicacion_anterior = My.Computer.Screen.WorkingArea
                If ubicacion_anterior.Width <= 1024 Then ' Lleva a cabo la comprobacion para resoluciones bajas
                    If frmMain.mnuViewColsTipo.Checked Then
                        frmMain.mnuViewColsTipo.Checked = False
                        pmt.SetOtrosDatos("con_columnas_tipo", "NO")
                        con_columnas_tipo = False
                    End If
                End If
                pmt.SetOtrosDatos("showAA", "SI")
            End If
            ' Fin copia Adjuntos
        End If
        concepto_destino.SetDataInteger("acta_pc", concepto_origen.GetDataInteger("acta_pc"))
        concepto_destino.SetDataString("referencia", concepto_origen.GetDataString("referencia"))
        '---- Busco las posiciones dentro de la descomposicion del concepto a descargar
        subconcepto = concepto_origen.Descomposicion
        num_hijos = subconcepto.numeroHijos
        ' Progress slicing: dif/num_hijos is each child's width, so 0..100 over 4 children gives
        ' slices 0-25, 25-50, 50-75 and 75-100, each passed to the recursive call for that child.
        dif = fin_progreso - inicio_progreso
        If num_hijos > 0 Then
            raux = dif / num_hijos
            ' Almaceno los idx de los hijos porque en el bucle se van a realizar actualizaciones del dataview 
            ReDim idx_hijos(num_hijos - 1)
            For i = 0 To num_hijos - 1
                idx_hijos(i) = subconcepto.data_view(i)("idx")
            Next
            ' For a "$" code, each child is downloaded only if missing and then linked as it is. A
            ' line whose hijo is 0 or less gets a child idx of 0, and only fecha, formula and
            ' condiciones are copied onto the new line.
            If nuevo_codigo.Contains("$") Then
                For i = 0 To num_hijos - 1
                    inicio = inicio_progreso + Floor(i * raux)
                    frmMain.AsignarPorcentajeProgreso(inicio)
                    fin = inicio_progreso + Floor((i + 1) * raux)
                    idx_partida_origen = idx_hijos(i)
                    partida_origen = pmt_origen.Partida(idx_partida_origen)
                    id_hijo = partida_origen.GetDataLong("hijo")
                    If id_hijo > 0 Then
                        concepto_hijo = pmt_origen.Concepto(id_hijo)
                        codigo = concepto_hijo.GetDataCodigo
                        If Not ExisteConcepto(codigo) Then
                            ' The recursion copies the child under its own code, within this
                            ' child's progress slice.
                            DescargarConcepto(pmt_origen, codigo, codigo, inicio, fin)
                        End If
                        concepto_hijo_destino = Concepto(codigo)
                        idx_hijo_destino = concepto_hijo_destino.GetDataLong("idx")
                    Else
                        idx_hijo_destino = 0
                    End If
                    ' The source line is fetched again after the recursion, which clears the
                    ' source's datasets.
                    idx_partida_origen = idx_hijos(i)
                    partida_origen = pmt_origen.Partida(idx_partida_origen)
                    posicion = partida_origen.GetDataPosicion
                    ' The new line sits at the same posicion as in the source and links the copy
                    ' to the child's idx in this budget.
                    idx_partida_destino = CrearNuevaPartida(idx_concepto_destino, idx_hijo_destino, posicion)
                    partida_destino = Partida(idx_partida_destino)
                    partida_destino.SetDataString("fecha", Now.ToString)
                    partida_destino.SetDataString("formula", partida_origen.GetDataString("formula"))
                    partida_destino.SetDataString("condiciones", partida_origen.GetDataString("condiciones"))
                    My.Application.DoEvents()
                    UpdateDataSet("Conceptos")
                    ClearDataSet("Conceptos")
                    UpdateDataSet("Descomposiciones")
                    ClearDataSet("Descomposiciones")
                    My.Application.DoEvents()
                Next
                ' In this branch the source tables are cleared once, after the loop; the other
                ' branch clears them after every child.
                pmt_origen.ClearDataSet("Conceptos")
                pmt_origen.ClearDataSet("Descomposiciones")
            Else
                '----------------------------------------
                For i = 0 To num_hijos - 1
                    ' For a normal code, the children are walked in stored order with the same
                    ' progress slices as in the "$" branch.
                    inicio = inicio_progreso + Floor(i * raux)
                    frmMain.AsignarPorcentajeProgreso(inicio)
                    fin = inicio_progreso + Floor((i + 1) * raux)
                    idx_partida_origen = idx_hijos(i)
                    partida_origen = pmt_origen.Partida(idx_partida_origen)
                    id_hijo = partida_origen.GetDataLong("hijo")
                    ' A line whose child is missing from the source jumps to error_concepto. This
                    ' and all later children stay unlinked, but the parent's price is still
                    ' recalculated there.
                    If Not pmt_origen.ExisteConcepto(id_hijo) Then
                        GoTo error_concepto
                    End If
                    concepto_hijo = pmt_origen.Concepto(id_hijo)
                    codigo = concepto_hijo.GetDataCodigo
                    ' There are three cases for the child. If it is missing here, it is downloaded
                    ' under its own code. If it exists and is a chapter, it is downloaded again
                    ' under a suffixed code. If it exists and is not a chapter, it is reused with
                    ' one more appearance.
                    If Not ExisteConcepto(codigo) Then
                        DescargarConcepto(pmt_origen, codigo, codigo, inicio, fin)
                        concepto_hijo_destino = Concepto(codigo)
                    Else
                        If concepto_hijo.esCapitulo Then

                            ' Picks the first free code among X_0, X_1 and so on. If X_0 exists,
                            ' the loop tests X_0 once more and then X_1, so with X_0 taken and X_1
                            ' free the chapter becomes X_1.
                            idx_temp = 0
                            codigo_capitulo = codigo & "_0"
                            Do While ExisteConcepto(codigo_capitulo)
                                codigo_capitulo = codigo & "_" & idx_temp
                                idx_temp = idx_temp + 1
                            Loop
                            DescargarConcepto(pmt_origen, codigo, codigo_capitulo, inicio, fin)
                            concepto_hijo_destino = Concepto(codigo_capitulo)
                        Else
                            concepto_hijo_destino = Concepto(codigo)
                            concepto_hijo_destino.Sumar1Aparicion()
                            ' An existing non-chapter is checked further only for super users, and
                            ' only when this budget's rutaOriginal differs from both the source's
                            ' and db_pmt's.
                            If version_super_usuario And rutaOriginal <> pmt_origen.rutaOriginal And rutaOriginal <> db_pmt.rutaOriginal Then
                                If pegado_especial Then
                                    ' In pegado especial, codes starting with codigo_especial are
                                    ' replaced outright by a fresh download instead of being
                                    ' compared.
                                    If codigo.StartsWith(codigo_especial) Then
                                        ' The uso and idx of the concept being replaced are read
                                        ' before Eliminar, so they can be put back on the new
                                        ' copy.
                                        uso_temp = concepto_hijo_destino.GetDataInteger("uso")
                                        idx_hijo_destino = concepto_hijo_destino.GetDataLong("idx")
                                        concepto_hijo_destino.Eliminar()
                                        ' The deletion is saved before the same code is downloaded
                                        ' again.
                                        UpdateDataSet("PMT")
                                        DescargarConcepto(pmt_origen, codigo, codigo, inicio, fin)
                                        concepto_hijo_destino = Concepto(codigo)
                                        concepto_hijo_destino.SetDataInteger("uso", uso_temp)
                                        ' Restoring the old idx keeps every line elsewhere that
                                        ' points at the replaced item attached to the new copy,
                                        ' and restoring uso keeps its count of appearances. The
                                        ' copy's own lines, attachments and parameters follow it to that idx.
                                        ReasignarLineasAdjuntos(concepto_hijo_destino, idx_hijo_destino)
                                        concepto_hijo_destino.SetDataLong("idx", idx_hijo_destino)
                                    End If
                                Else
                                    ' dp_comparadas is a running list of "<code>" markers, so each
                                    ' code is compared with the source at most once while the list
                                    ' lasts. The brackets keep "<10>" from matching "<101>".
                                    If Not dp_comparadas.Contains("<" & codigo & ">") Then
                                        If Not esIgualDescomposicion(pmt_origen, Me, codigo) Then
                                            frmMain.Cursor = Cursors.Default
                                            ' When the decompositions differ, frmReplaceDP is
                                            ' shown and this method waits, pumping messages, until
                                            ' codigo_destino is empty; if it is empty already,
                                            ' there is no wait. The child is then looked up again
                                            ' by code.
                                            frmReplaceDP.Show()
                                            frmReplaceDP.CargarDatos(pmt_origen, codigo)
                                            Do While codigo_destino <> ""
                                                My.Application.DoEvents()
                                            Loop
                                            dp_comparadas = dp_comparadas & "<" & codigo & ">"
                                            frmMain.Cursor = Cursors.WaitCursor
                                            concepto_hijo_destino = Concepto(codigo)
                                        Else
                                            dp_comparadas = dp_comparadas & "<" & codigo & ">"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' All three cases end here: the parent copy is linked to the child as resolved
                    ' above, at the source's posicion, using the child's current price here.
                    idx_partida_origen = idx_hijos(i)
                    partida_origen = pmt_origen.Partida(idx_partida_origen)
                    idx_hijo_destino = concepto_hijo_destino.GetDataLong("idx")
                    precio = concepto_hijo_destino.GetDataPrecio
                    posicion = partida_origen.GetDataPosicion
                    idx_partida_destino = CrearNuevaPartida(idx_concepto_destino, idx_hijo_destino, posicion)
                    partida_destino = Partida(idx_partida_destino)
                    ' A chapter line carries the chapter's totals instead of quantities; price
                    ' bases (esBasePrecios) skip this block.
                    If concepto_hijo_destino.esCapitulo Then
                        'actualizar importes. CUIDADO con crear capitulos casi vacios...
                        If Not esBasePrecios Then

                            ' The block reads total_tipo, total_real and total_cert right after
                            ' CalcularTotales, so it depends on that call having set them.
                            concepto_hijo_destino.Descomposicion.CalcularTotales()
                            With partida_destino
                                .datos.importe_tipo = total_tipo
                                .datos.importe_real = total_real
                                .datos.importe_cert = total_cert
                                ' desv_tipo is 100*(1-tipo/real) passed through RoundDec(r, 0),
                                ' and is blank if either total is 0; tipo 80 and real 100 give "20
                                ' %".
                                If total_tipo = 0 Or total_real = 0 Then
                                    .datos.desv_tipo = ""
                                Else
                                    r = 100 * (1 - (total_tipo / total_real))
                                    .datos.desv_tipo = RoundDec(r, 0).ToString & " %"
                                End If
                                ' porcentaje is cert as a share of real. It is blank when real is
                                ' 0 and "0 %" when cert is 0; otherwise, for example, cert 50 of
                                ' real 200 gives "25 %".
                                If total_real = 0 Then
                                    .datos.porcentaje = ""
                                Else
                                    If total_cert = 0 Then
                                        .datos.porcentaje = "0 %"
                                    Else
                                        r = 100 * (total_cert / total_real)
                                        .datos.porcentaje = RoundDec(r, 0).ToString & " %"
                                    End If
                                End If
                                .datos.modificado = 0
                                .datos.adjuntos = ""
                            End With
                        End If
                    Else ' SI NO ES CAPITULO ---------------------------------
                        With partida_destino
                            ' Quantities come from the source line, and each amount is quantity
                            ' times the child's price here, rounded to decDC decimals; 2.5 at
                            ' 10.40 gives 26.00.
                            .datos.factor = partida_origen.GetDataDecimal("factor")
                            .datos.cantidad_tipo = partida_origen.GetDataDecimal("cant_tipo")
                            .datos.importe_tipo = RoundDec(.datos.cantidad_tipo * precio, decDC)
                            .datos.cantidad_real = partida_origen.GetDataDecimal("cant_real")
                            .datos.importe_real = RoundDec(.datos.cantidad_real * precio, decDC)
                            .datos.cantidad_cert = partida_origen.GetDataDecimal("cant_cert")
                            .datos.importe_cert = RoundDec(.datos.cantidad_cert * precio, decDC)
                            ' The amounts are copied into the shared total_* fields so the same
                            ' deviation and percentage rules as for chapters apply; the fields
                            ' keep these values after the method returns.
                            total_tipo = .datos.importe_tipo
                            total_real = .datos.importe_real
                            total_cert = .datos.importe_cert
                            If total_tipo = 0 Or total_real = 0 Then
                                .datos.desv_tipo = ""
                            Else
                                r = 100 * (1 - (total_tipo / total_real))
                                .datos.desv_tipo = RoundDec(r, 0).ToString & " %"
                            End If
                            If total_real = 0 Then
                                .datos.porcentaje = ""
                            Else
                                If total_cert = 0 Then
                                    .datos.porcentaje = "0 %"
                                Else
                                    r = 100 * (total_cert / total_real)
                                    .datos.porcentaje = RoundDec(r, 0).ToString & " %"
                                End If
                            End If
                            .datos.modificado = 0
                            .datos.observaciones = ""
                        End With
                    End If
                    ' SetDatos is called on the line before the tables are saved and cleared for
                    ' this child.
                    partida_destino.SetDatos()
                    My.Application.DoEvents()
                    UpdateDataSet("Conceptos")
                    ClearDataSet("Conceptos")
                    UpdateDataSet("Descomposiciones")
                    ClearDataSet("Descomposiciones")
                    ' Unlike the "$" branch, the source tables are cleared after every child here.
                    pmt_origen.ClearDataSet("Conceptos")
                    pmt_origen.ClearDataSet("Descomposiciones")
                Next
error_concepto:
                ' Reached both after the loop and from the missing-child jump. A parent that is
                ' not a chapter gets its price recalculated from the lines added so far, and PMT
                ' is saved.
                concepto_destino = Concepto(idx_concepto_destino)
                If num_hijos > 0 Then
                    If Not concepto_destino.esCapitulo Then
                        concepto_destino.ActualizarPrecio()
                        UpdateDataSet("PMT")
                    End If
                End If
            End If
        End If

        ' Fetched again by idx, since the tables were cleared during the loop.
        concepto_destino = Concepto(idx_concepto_destino)
        '---- Descargo las variables. ----------------------------------------
        If concepto_destino.esParametrico Then
            ' A parametric "$" code takes over the source's Variables rows. A plain parametric
            ' code instead makes sure that the concept formed by its first six characters plus "$"
            ' exists, downloading it with the full 0-100 progress range if not.
            If nuevo_codigo.Contains("$") Then
                cmd = New OleDb.OleDbCommand("SELECT * FROM Variables WHERE [id_concepto]=" & idx_concepto_origen, pmt_origen.cnn)
                adapter = New OleDb.OleDbDataAdapter(cmd)
                ds = New DataSet
                adapter.Fill(ds, "Variables")
                data_view = New DataView(ds.Tables("Variables"))
                For i = 0 To data_view.Count - 1

                    ' Each copied variable is attached to the new copy and gets the next idx from
                    ' the idx_variables counter, which is advanced once per row.
                    row = dataset.Tables("Variables").NewRow
                    row.BeginEdit()
                    row("idx") = idx_variables
                    row("id_concepto") = idx_concepto_destino
                    row("titulo") = data_view(i)("titulo").ToString
                    row("nombre") = data_view(i)("nombre").ToString
                    row("valores") = data_view(i)("valores").ToString
                    row("dimension") = data_view(i)("dimension").ToString
                    row.EndEdit()
                    dataset.Tables("Variables").Rows.Add(row)
                    idx_variables = idx_variables + 1


                Next
                UpdateDataSet("Variables")
                ClearDataSet("Variables")
            Else
                ' Ver si existe el concepto $ y si no existe descargarlo
                If codificacion_dll <> "1" Then
                    ' Substring(0, 6) needs a code of at least six characters; for "ABC123X" it
                    ' looks for "ABC123$".
                    codigo_parametrico = nuevo_codigo.Substring(0, 6) & "$"
                    If Not ExisteConcepto(codigo_parametrico) Then
                        DescargarConcepto(pmt_origen, codigo_parametrico, codigo_parametrico, 0, 100)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tells whether putting id_hijo under id_padre would close a loop. It is true if the two are
    ''' equal, if id_padre already lies under id_hijo, or if any concept holding id_padre as a child
    ''' is id_hijo or lies under it. A padre of 0 is never cyclic, and a child with no children of
    ''' its own ends the search as false.
    ''' </summary>
    Public Function ExisteEstructuraCiclica(ByVal id_padre As Long, ByVal id_hijo As Long) As Boolean
        If id_padre = 0 Then Return False
        If id_padre = id_hijo Then Return True
        If Concepto(id_hijo).Descomposicion.numeroHijos = 0 Then Return False
        If esDescendiente(id_padre, id_hijo) Then Return True
        ' Only the direct parents of id_padre are read here, and each is then searched with
        ' esDescendiente. Both queries read the database through cnn, so rows not yet saved are
        ' not seen.
        Dim cmd1 As New OleDb.OleDbCommand("SELECT padre FROM Descomposiciones WHERE [hijo]=" & id_padre, cnn)
        Dim adaptador1 As New OleDb.OleDbDataAdapter(cmd1)
        Dim ds1 As New DataSet
        adaptador1.Fill(ds1, "Descomposiciones")
        Dim data_view1 As New DataView(ds1.Tables("Descomposiciones"))
        Dim i1 As Integer
        Dim c As Long
        Dim estructura_ciclica As Boolean
        i1 = 0
        estructura_ciclica = False
        Do While estructura_ciclica = False And i1 < data_view1.Count
            c = data_view1(i1)("padre")
            ' Parent values of 0 or less are skipped.
            If c > 0 Then
                If c = id_hijo Then
                    estructura_ciclica = True
                Else
                    estructura_ciclica = esDescendiente(c, id_hijo)
                End If
            End If
            i1 = i1 + 1
        Loop
        Return estructura_ciclica
    End Function

    ''' <summary>
    ''' Depth-first search down Descomposiciones from id_concepto2: it returns true as soon as
    ''' id_concepto1 turns up among its children or theirs, and the loop stops at the first hit.
    ''' With A over B over C, esDescendiente(C, A) is true and esDescendiente(A, C) is false.
    ''' </summary>
    Public Function esDescendiente(ByVal id_concepto1 As Long, ByVal id_concepto2 As Long) As Boolean
        ' Funcion que determina si un concepto es descendiente de otro
        Dim cmd2 As New OleDb.OleDbCommand("SELECT hijo FROM Descomposiciones WHERE [padre]=" & id_concepto2, cnn)
        Dim adaptador2 As New OleDb.OleDbDataAdapter(cmd2)
        Dim ds2 As New DataSet
        adaptador2.Fill(ds2, "Descomposiciones")
        Dim data_view2 As New DataView(ds2.Tables("Descomposiciones"))
        Dim i2 As Integer
        Dim h As Long
        Dim es_descendiente As Boolean
        i2 = 0
        es_descendiente = False
        Do While es_descendiente = False And i2 < data_view2.Count
            h = data_view2(i2)("hijo")
            If h = id_concepto1 Then
                es_descendiente = True
            Else
                es_descendiente = esDescendiente(id_concepto1, h)
            End If
            i2 = i2 + 1
        Loop
        Return es_descendiente
    End Function

    ''' <summary>
    ''' Renames "&lt;antiguo&gt;" to "&lt;nuevo&gt;" in tipo 3 measurement lines that belong to a
    ''' partida. A line whose new reference would be cyclic is left unchanged and
    ''' contiene_referencia_ciclica is set instead; this method only ever sets that flag and never
    ''' clears it.
    ''' </summary>
    Public Sub ReemplazarCodigosReferenciasLineasMedicion(ByVal antiguo As String, ByVal nuevo As String)
        Dim expr As String = "<" & antiguo & ">" 'El > nos ahorra confundir un codigo con el de otro : 10 y 101
        Dim cmd6 As New OleDb.OleDbCommand("SELECT idx FROM LineasMedicion WHERE [partida]>0 AND [tipo]=3 AND [descripcion] LIKE ?", cnn)
        ' The LIKE pattern is passed as a parameter and only narrows the rows; Replace then swaps
        ' every occurrence in each description.
        cmd6.Parameters.AddWithValue("@descripcion", "%" & expr & "%")
        Dim adaptador6 As New OleDb.OleDbDataAdapter(cmd6)
        Dim ds6 As New DataSet
        adaptador6.Fill(ds6, "LineasMedicion")
        Dim data_view6 As New DataView(ds6.Tables("LineasMedicion"))
        Dim idx_hijo, idx_concepto, idx_partida As Long
        Dim i6 As Integer
        Dim linea As clsLineaM
        Dim partida_linea As clsPartida
        Dim concepto_partida As clsConcepto
        Dim clase, descr As String
        For i6 = 0 To data_view6.Count - 1
            idx_hijo = data_view6(i6)("idx")
            linea = LineaM(idx_hijo)
            descr = linea.GetDataString("descripcion")
            descr = descr.Replace("<" & antiguo & ">", "<" & nuevo & ">")
            ' clase drops the first character, the leading spaces and one leading keyword (IGUAL,
            ' DOBLE, TRIPLE, A DEDUCIR or DE), matched regardless of case. Text of "x IGUAL <205>"
            ' becomes "<205>".
            clase = descr.Substring(1).TrimStart
            If clase.ToUpper.StartsWith("IGUAL") Then
                clase = clase.Substring(5).TrimStart
            ElseIf clase.ToUpper.StartsWith("DOBLE") Then
                clase = clase.Substring(5).TrimStart
            ElseIf clase.ToUpper.StartsWith("TRIPLE") Then
                clase = clase.Substring(6).TrimStart
            ElseIf clase.ToUpper.StartsWith("A DEDUCIR") Then
                clase = clase.Substring(9).TrimStart
            ElseIf clase.ToUpper.StartsWith("DE") Then
                clase = clase.Substring(2).TrimStart
            End If
            ' The cycle test uses the code of the concept that the line's partida points to, in
            ' "REAL" mode.
            idx_partida = linea.GetDataLong("partida")
            partida_linea = Partida(idx_partida)
            idx_concepto = partida_linea.GetDataLong("hijo")
            concepto_partida = Concepto(idx_concepto)
            Dim codigo1 As String = concepto_partida.GetDataCodigo
            If contieneReferenciaCiclica(clase, codigo1, "REAL") Then
                contiene_referencia_ciclica = True
            Else
                linea.SetDataString("descripcion", descr)
            End If
        Next
        ' Changes are saved once, after all lines.
        UpdateDataSet("LineasMedicion")
    End Sub

    ''' <summary>
    ''' The same rename for certification lines, except that clase only loses its first character
    ''' and leading spaces, with no keywords removed, and the cycle test runs in "CERT" mode.
    ''' </summary>
    Public Sub ReemplazarCodigosReferenciasLineasCertificacion(ByVal antiguo As String, ByVal nuevo As String)
        Dim data_view_partidas As New DataView
        Dim expr As String = "<" & antiguo & ">" 'El > nos ahorra confundir un codigo con el de otro : 10 y 101
        Dim cmd7 As New OleDb.OleDbCommand("SELECT idx FROM LineasCertificacion WHERE [partida]>0 AND [tipo]=3 AND [descripcion] LIKE ?", cnn)
        cmd7.Parameters.AddWithValue("@descripcion", "%" & expr & "%")
        Dim adaptador7 As New OleDb.OleDbDataAdapter(cmd7)
        Dim ds7 As New DataSet
        adaptador7.Fill(ds7, "LineasCertificacion")
        data_view_partidas = New DataView(ds7.Tables("LineasCertificacion"))
        Dim idx_hijo, idx_concepto, idx_partida As Long
        Dim i7 As Integer
        Dim linea As clsLineaC
        Dim partida_linea As clsPartida
        Dim concepto_partida As clsConcepto
        Dim clase, descr As String
        For i7 = 0 To data_view_partidas.Count - 1
            idx_hijo = data_view_partidas(i7)("idx")
            linea = LineaC(idx_hijo)
            descr = linea.GetDataString("descripcion")
            descr = descr.Replace("<" & antiguo & ">", "<" & nuevo & ">")
            clase = descr.Substring(1).TrimStart
            idx_partida = linea.GetDataLong("partida")
            partida_linea = Partida(idx_partida)
            idx_concepto = partida_linea.GetDataLong("hijo")
            concepto_partida = Concepto(idx_concepto)
            Dim codigo1 As String = concepto_partida.GetDataCodigo
            If contieneReferenciaCiclica(clase, codigo1, "CERT") Then
                contiene_referencia_ciclica = True
            Else
                linea.SetDataString("descripcion", descr)
            End If
        Next
        UpdateDataSet("LineasCertificacion")
    End Sub

    ''' <summary>
    ''' Recalculates every concept flagged esNuevo, in order of highest prof first, clearing each
    ''' flag as it goes.
    ''' </summary>
    Public Sub ActualizarPresupuesto()
        ' Pending changes are saved before the flagged concepts are queried.
        UpdateDataSet("Conceptos")
        UpdateDataSet("Descomposiciones")
        Dim codigo As String
        Dim concepto_nuevo As clsConcepto
        Dim view As DataView
        Dim idx As Long
        FillDataSet("Conceptos", "SELECT * FROM Conceptos WHERE [esNuevo]=True ORDER BY prof DESC")
        view = New DataView(dataset.Tables("Conceptos"))
        view.RowFilter = "[esNuevo]=True"
        view.Sort = "[prof] DESC"
        ' The view always yields the flagged row with the highest prof. Clearing esNuevo and
        ' reapplying the filter drops that row, so the loop ends only when no flagged row is left,
        ' including any row flagged while the loop runs.
        Do While view.Count > 0
            idx = view(0)("idx")
            concepto_nuevo = Concepto(idx)
            codigo = concepto_nuevo.GetDataCodigo
            ' The progress text with the remaining count is shown only to super users.
            If version_super_usuario Then
                frmMain.txtInfo.Text = "Actualizando presupuesto (" & view.Count & "): " & codigo
                My.Application.DoEvents()
            End If
            concepto_nuevo.ActualizarImportes()
            concepto_nuevo.SetDataBoolean("esNuevo", False)
            view.RowFilter = "[esNuevo]=True"
            view.Sort = "[prof] DESC"
            My.Application.DoEvents()
        Loop
        If version_super_usuario Then
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' For each measurement line that references "&lt;codigo&gt;", sets longitud to nuevo_valor
    ''' when the text starts with a keyword, recomputes parcial, then sets the partida's cant_real
    ''' to the sum of its measurement lines and refreshes that partida in frmGrid1.
    ''' </summary>
    Public Sub ActualizarReferencias_LineasMedicion(ByVal codigo As String, ByVal nuevo_valor As Decimal)
        Dim cmd6 As New OleDb.OleDbCommand("SELECT idx FROM LineasMedicion WHERE [partida]>0 AND [tipo]=3 AND [descripcion] LIKE ?", cnn)
        cmd6.Parameters.AddWithValue("@descripcion", "%<" & codigo & ">%")
        Dim adaptador6 As New OleDb.OleDbDataAdapter(cmd6)
        Dim ds6 As New DataSet
        adaptador6.Fill(ds6, "LineasMedicion")
        Dim data_view6 As New DataView(ds6.Tables("LineasMedicion"))
        Dim idx_hijo, idx_partida As Long
        Dim i6 As Integer
        Dim linea As clsLineaM
        Dim partida_linea As clsPartida
        Dim clase As String
        For i6 = 0 To data_view6.Count - 1
            idx_hijo = data_view6(i6)("idx")
            linea = LineaM(idx_hijo)
            ' A database hit is checked again against the line's current description, and lines
            ' whose text no longer holds the reference are skipped.
            If Not linea.GetDataString("descripcion").Contains("<" & codigo & ">") Then Continue For
            idx_partida = linea.GetDataLong("partida")
            partida_linea = Partida(idx_partida)
            clase = linea.GetDataString("descripcion").Substring(1).TrimStart
            ' Here the keywords must be upper case, unlike in the rename above. A line without a
            ' keyword keeps its longitud but still gets parcial recomputed.
            If clase.StartsWith("IGUAL") Or clase.StartsWith("DOBLE") Or clase.StartsWith("TRIPLE") Or clase.StartsWith("A DEDUCIR") _
            Or clase.StartsWith("DE") Then
                linea.SetDataDecimal("longitud", nuevo_valor)
            End If
            Dim resultado As Decimal = linea.GetParcial()
            linea.SetDataDecimal("parcial", resultado)
            ' The partida total is recomputed after each line, so a partida with several matching
            ' lines is summed and refreshed once per line.
            Dim importe As Decimal = partida_linea.LineasMedicion.GetSuma
            partida_linea.SetDataCantidad("cant_real", importe)
            frmGrid1.ActualizarPartidaConReferencia(idx_partida)
        Next
    End Sub

    ''' <summary>
    ''' Pegado especial: before the downloaded copy takes back the idx of the concept it replaces, its
    ''' own decomposition lines, attachments and parameters are moved to that idx, where the replaced
    ''' concept's own parameters are removed first.
    ''' </summary>
    Friend Sub ReasignarLineasAdjuntos(ByVal copia As clsConcepto, ByVal idx As Long)
        ' The target idx's own variables are deleted first, so that idx does not end up holding
        ' both sets.
        Dim borrar As New OleDb.OleDbCommand("DELETE FROM Variables WHERE [id_concepto]=?", cnn)
        borrar.Parameters.AddWithValue("@idx", idx)
        borrar.ExecuteNonQuery()
        ' Each statement moves rows keyed on the copy's idx over to idx: the copy's child lines
        ' (padre), its attachments and its variables. Rows in which the copy is the child are not
        ' touched.
        For Each sql As String In {"UPDATE Descomposiciones SET [padre]=? WHERE [padre]=?", "UPDATE Adjuntos SET [id_concepto]=? WHERE [id_concepto]=?", "UPDATE Variables SET [id_concepto]=? WHERE [id_concepto]=?"}
            Dim cmd As New OleDb.OleDbCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@idx", idx)
            ' OleDb parameters are positional, so idx fills the SET value and the copy's idx fills
            ' the WHERE value; idx 40 and copy 75 turn padre 75 into 40. The copy's idx is read
            ' here, so this must run before that idx is overwritten.
            cmd.Parameters.AddWithValue("@copia", copia.GetDataLong("idx"))
            cmd.ExecuteNonQuery()
        Next
    End Sub

End Class
