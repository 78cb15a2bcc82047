Imports System.Data.OleDb

Partial Public Class clsPMTv8

#Region "Conversor a PMT v.3"

    ''' <summary>
    ''' Convierte un presupuesto PMT de la versión 2003-2005 al formato 2006
    ''' </summary>
    Public Sub ConvertirPMTv3()
        ' Any exception stops the conversion where it happened. It is written to the log
        ' together with the budget path, the environment is reactivated, and the later steps do
        ' not run.
        Dim cnn_old As OleDbConnection = Nothing
        ' cnn_old is declared before the Try so that the Catch can close it when Open or a later
        ' step fails. It is still Nothing if the failure comes before the connection object is
        ' created.
        Try
            'Variables para leer el presupuesto antiguo
            Dim archivo As String
            Dim da_old As OleDbDataAdapter
            Dim ds_old As DataSet
            Dim dv_old As DataView
            Dim sql As String
            Dim cmd As OleDbCommand

            'Variables para crear partidas
            Dim id_partida As Long
            Dim id_padre As Long
            Dim id_hijo As Long
            Dim id_partida_nueva As Long
            Dim partida_actual As clsPartida
            Dim FF As String
            Dim i       As Integer
            Dim desviacion As Decimal
            Dim cod_padre As String
            Dim cod_hijo As String
            Dim condicion As String


            ds_old = New DataSet

            'Para que el usuario no pueda hacer nada hasta que termine de importar
            frmMain.Cursor = Cursors.WaitCursor
            ' The environment is switched off before the loops because every loop calls
            ' My.Application.DoEvents, which lets the window process messages while the conversion
            ' is still writing rows.
            DesactivarEntorno()

            frmMain.ActivarBarraProgreso()

            'Variables para leer el presupuesto antiguo
            archivo = rutaPresupuesto.Replace(".pm7", ".pmt.v3")
            ' The old file is expected beside the current budget with the extension swapped, e.g.
            ' obra.pm7 is read from obra.pmt.v3. String.Replace changes every ".pm7" in the path,
            ' not only the final one.
            cnn_old = New OleDbConnection
            ' The Jet 4.0 OLE DB provider opens the old budget as an Access-format database file.
            cnn_old.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & archivo
            cnn_old.Open()

            'Leemos el presupuesto en el formato antiguo
            frmMain.txtInfo.Text = "Leyendo presupuesto versión 2003-2005..."
            ' This first pass over Partidas only builds concepts. The same table is read again
            ' further down to build the decompositions.
            sql = "SELECT * FROM Partidas ORDER BY codigo"
            da_old = New OleDbDataAdapter(sql, cnn_old)

            da_old.Fill(ds_old, "ConceptosPartidas")
            dv_old = New DataView(ds_old.Tables("ConceptosPartidas"))

            'Creamos los conceptos
            Dim textocorto As String
            Dim codigo As String
            Dim concepto_padre As clsConcepto
            Dim concepto_hijo As clsConcepto

            Dim id_concepto As Long
            Dim fila As DataRowView

            FF = ""
            For i = 0 To dv_old.Count - 1
                fila = dv_old(i)
                ' Apostrophes become dots here and in every later stage, so an old code maps to
                ' the same new code whichever old table it comes from, and the later lookups by
                ' code match.
                codigo = fila("codigo").ToString.Replace("'", ".")

                frmMain.txtInfo.Text = "Leyendo conceptos... " & codigo
                If codigo <> "" Then
                    ' Each code becomes one concept. A code that already exists, from this table
                    ' or an earlier stage, is skipped, so later rows with the same code add
                    ' nothing.
                    If Not ExisteConcepto(codigo) Then
                        ' CrearNuevoConcepto returns the next idx with codigo still null.
                        ' Concepto(id) then gives the object whose datos are filled here and
                        ' stored by SetDatos.
                        id_concepto = CrearNuevoConcepto()
                        concepto_hijo = Concepto(id_concepto)

                        With concepto_hijo
                            .datos.codigo = codigo
                            textocorto = fila("textocorto").ToString.Replace("'", ".").TrimStart
                            If textocorto <> "" Then
                                ' Without a space the first two characters are the unit and the
                                ' third is dropped, e.g. "m2.Excavación" gives ud "m2" and text
                                ' "Excavación". A first space after index 3 is handled the same
                                ' way. A shorter text is all unit: "m2" gives ud "m2" and no text.
                                If textocorto.IndexOf(" ") = -1 Then
                                    .datos.ud = Left(textocorto, 2)
                                    .datos.textocorto = Mid(textocorto, 4).TrimStart(".")
                                ElseIf textocorto.IndexOf(" ") > 3 Then
                                    .datos.ud = textocorto.Substring(0, 2)
                                    .datos.textocorto = textocorto.Substring(3).TrimStart(".")
                                Else
                                    ' Here the first space sits at index 1 to 3, because TrimStart
                                    ' removed any leading one, so the unit is the text before it.
                                    ' For "m2. Excavación" the space is at 3, which gives ud "m2"
                                    ' after TrimEnd and text "Excavación".
                                    .datos.ud = textocorto.Substring(0, textocorto.IndexOf(" ")).TrimEnd(".")
                                    .datos.textocorto = textocorto.Substring(textocorto.IndexOf(" ") + 1)
                                End If
                            End If
                            .datos.textolargo = fila("textolargo").ToString.Replace("'", ".")
                            .datos.precio = TDec(fila("precio").ToString)
                            ' Type, flags, attachments, depth and use count get fixed starting
                            ' values. Profundidad and uso are recomputed once all decompositions
                            ' exist, by SetProfundidad and by the COUNT pass further down.
                            .datos.tipo = ""
                            .datos.es_capitulo = False
                            .datos.contiene_subcapitulos = False
                            .datos.adjuntos = ""
                            .datos.profundidad = 0
                            .datos.uso = 0
                            concepto_hijo.SetDatos()

                            Call My.Application.DoEvents()
                        End With
                    End If
                End If
                ' These two calls run after every row, including rows with an empty or already
                ' existing code that created nothing.
                UpdateDataSet("Conceptos")
                ClearDataSet("Conceptos")
            Next

            'Creamos los conceptos
            sql = "SELECT * FROM DP"
            ' DP and DP2 rows carry the unit in their own ud column and the text in descripcion,
            ' so no unit split is needed, unlike in the Partidas pass.
            da_old = New OleDbDataAdapter(sql, cnn_old)

            da_old.Fill(ds_old, "ConceptosDP")
            dv_old = New DataView(ds_old.Tables("ConceptosDP"))


            For i = 0 To dv_old.Count - 1
                fila = dv_old(i)
                codigo = fila("codigo").ToString.Replace("'", ".")

                If codigo <> "" Then
                    If Not ExisteConcepto(codigo) Then

                        frmMain.txtInfo.Text = "Leyendo conceptos... " & codigo
                        id_concepto = CrearNuevoConcepto()
                        concepto_hijo = Concepto(id_concepto)

                        With concepto_hijo
                            .datos.codigo = codigo
                            .datos.ud = fila("ud").ToString
                            .datos.textocorto = fila("descripcion").ToString.Replace("'", ".")
                            .datos.textolargo = fila("textolargo").ToString.Replace("'", ".")
                            .datos.precio = TDec(fila("precio").ToString)
                            .datos.tipo = ""
                            .datos.es_capitulo = False
                            .datos.contiene_subcapitulos = False
                            .datos.adjuntos = ""
                            .datos.profundidad = 0
                            .datos.uso = 0
                            concepto_hijo.SetDatos()

                            Call My.Application.DoEvents()
                        End With
                    End If
                End If
                UpdateDataSet("Conceptos")
                ClearDataSet("Conceptos")
            Next

            ' DP2 is handled like DP. A code already created from Partidas or DP is skipped, so
            ' its DP2 values are not used.
            sql = "SELECT * FROM DP2"
            da_old = New OleDbDataAdapter(sql, cnn_old)

            da_old.Fill(ds_old, "ConceptosDP2")
            dv_old = New DataView(ds_old.Tables("ConceptosDP2"))

            For i = 0 To dv_old.Count - 1
                fila = dv_old(i)
                codigo = fila("codigo").ToString.Replace("'", ".")

                If codigo <> "" Then
                    If Not ExisteConcepto(codigo) Then

                        frmMain.txtInfo.Text = "Leyendo conceptos... " & codigo
                        id_concepto = CrearNuevoConcepto()
                        concepto_hijo = Concepto(id_concepto)

                        With concepto_hijo
                            .datos.codigo = codigo
                            .datos.ud = fila("ud").ToString
                            .datos.textocorto = fila("descripcion").ToString.Replace("'", ".")
                            .datos.textolargo = fila("textolargo").ToString.Replace("'", ".")
                            .datos.precio = TDec(fila("precio").ToString)
                            .datos.tipo = ""
                            .datos.es_capitulo = False
                            .datos.contiene_subcapitulos = False
                            .datos.adjuntos = ""
                            .datos.profundidad = 0
                            .datos.uso = 0
                            concepto_hijo.SetDatos()

                            Call My.Application.DoEvents()
                        End With
                    End If
                End If
                UpdateDataSet("Conceptos")
                ClearDataSet("Conceptos")
            Next

            'Creamos los capítulos
            sql = "SELECT * FROM indice ORDER BY Id"
            ' indice rows become chapter concepts (es_capitulo True) with no unit, price or long
            ' text. Each new chapter also gets a root decomposition below.
            da_old = New OleDbDataAdapter(sql, cnn_old)

            da_old.Fill(ds_old, "indice")
            dv_old = New DataView(ds_old.Tables("indice"))

            Dim posicion As Integer
            ' posicion counts only the chapters actually created, so skipped or duplicate codes
            ' leave no gaps: the third new chapter gets 3.
            posicion = 1
            For i = 0 To dv_old.Count - 1
                fila = dv_old(i)
                codigo = fila("codigo").ToString.Replace("'", ".")

                If codigo <> "" Then
                    If Not ExisteConcepto(codigo) Then

                        frmMain.txtInfo.Text = "Leyendo conceptos... " & codigo
                        id_concepto = CrearNuevoConcepto()

                        concepto_hijo = Concepto(id_concepto)
                        With concepto_hijo
                            .datos.codigo = codigo
                            .datos.textocorto = fila("textocorto").ToString.Replace("'", ".")
                            .datos.tipo = ""
                            .datos.es_capitulo = True
                            .datos.contiene_subcapitulos = False
                            .datos.adjuntos = ""
                            .datos.profundidad = 0
                            .datos.uso = 0
                            concepto_hijo.SetDatos()

                            Call My.Application.DoEvents()
                        End With

                        'Creamos la partida que corresponde al capítulo
                        id_padre = 0
                        id_hijo = id_concepto
                        ' Parent 0 marks a root decomposition. The line stage later selects only
                        ' padre>0, so chapters receive no measurement or certification lines.
                        id_partida = CrearNuevaPartida(id_padre, id_hijo, posicion)
                        partida_actual = Partida(id_partida)

                        With partida_actual
                            .datos.importe_tipo = TDec(fila("importe").ToString)
                            .datos.importe_real = TDec(fila("importeR").ToString)
                            .datos.importe_cert = TDec(fila("icertR").ToString)

                            .datos.modificado = 0

                            ' porcentaje is cert over real as a rounded whole percentage, e.g.
                            ' real 200 and cert 50 give 25, shown as "25 %". Real 0 leaves it
                            ' empty so there is no division by zero, and cert 0 gives "0 %"
                            ' directly.
                            If .datos.importe_real = 0 Then
                                .datos.porcentaje = ""
                            ElseIf .datos.importe_cert = 0 Then
                                .datos.porcentaje = "0 %"
                            Else
                                desviacion = 100 * (.datos.importe_cert / .datos.importe_real)
                                .datos.porcentaje = RoundDec(desviacion, 0) & " %"
                            End If

                            ' desv_tipo is how far tipo falls below real: tipo 90 and real 100
                            ' give 100*(1-0.9) = "10 %", and tipo 110 gives "-10 %". Either amount
                            ' at 0 leaves it empty.
                            If .datos.importe_tipo = 0 Or .datos.importe_real = 0 Then
                                .datos.desv_tipo = ""
                            Else
                                desviacion = 100 * (1 - (.datos.importe_tipo / .datos.importe_real))
                                .datos.desv_tipo = RoundDec(desviacion, 0) & " %"
                            End If

                            partida_actual.SetDatos()
                            My.Application.DoEvents()

                            posicion = posicion + 1
                        End With
                    End If

                End If

            Next
            ' Chapter concepts and root decompositions are written once, after the whole indice
            ' loop, whereas the concept stages write per row.
            UpdateDataSet("Descomposiciones")
            ClearDataSet("Descomposiciones")

            UpdateDataSet("Conceptos")
            ClearDataSet("Conceptos")

            'Creamos las partidas
            sql = "SELECT * FROM Partidas"
            da_old = New OleDbDataAdapter(sql, cnn_old)

            da_old.Fill(ds_old, "Partidas")
            dv_old = New DataView(ds_old.Tables("Partidas"))

            Dim padre As String
            Dim hijo As String
            Dim partida_nueva As clsPartida

            For i = 0 To dv_old.Count - 1
                fila = dv_old(i)
                ' Capitulo names the parent concept and codigo the child. A row is linked only
                ' when both codes are non-empty and both concepts exist; otherwise it is dropped
                ' without a log entry.
                padre = fila("Capitulo").ToString.Replace("'", ".")
                hijo = fila("codigo").ToString.Replace("'", ".")

                If padre <> "" And hijo <> "" Then
                    If ExisteConcepto(padre) And ExisteConcepto(hijo) Then
                        frmMain.txtInfo.Text = "Leyendo descomposiciones... " & padre & " / " & hijo
                        concepto_padre = Concepto(padre)
                        concepto_hijo = Concepto(hijo)

                        id_padre = concepto_padre.GetDataLong("idx")
                        id_hijo = concepto_hijo.GetDataLong("idx")
                        ' The old row's id becomes the position under the parent, so positions
                        ' follow the old ids rather than 1, 2, 3. CInt throws on a null id, which
                        ' ends the conversion in the Catch.
                        posicion = CInt(fila("id"))

                        id_partida_nueva = CrearNuevaPartida(id_padre, id_hijo, posicion)
                        partida_nueva = Partida(id_partida_nueva)

                        With partida_nueva
                            ' cantidad_tipo comes from icert, cantidad_real from totales and
                            ' cantidad_cert from tcert. Factor is fixed at 1 for every converted
                            ' decomposition.
                            .datos.cantidad_tipo = TDec(fila("icert").ToString)
                            .datos.cantidad_real = TDec(fila("totales").ToString)
                            .datos.cantidad_cert = TDec(fila("tcert").ToString)
                            .datos.factor = 1
                            .datos.importe_tipo = TDec(fila("importe").ToString)
                            .datos.importe_real = TDec(fila("importeR").ToString)
                            .datos.importe_cert = TDec(fila("icertR").ToString)

                            .datos.modificado = 0

                            If .datos.importe_real = 0 Then
                                .datos.porcentaje = ""
                            ElseIf .datos.importe_cert = 0 Then
                                .datos.porcentaje = "0 %"
                            Else
                                desviacion = 100 * (.datos.importe_cert / .datos.importe_real)
                                .datos.porcentaje = RoundDec(desviacion, 0) & " %"
                            End If

                            If .datos.importe_tipo = 0 Or .datos.importe_real = 0 Then
                                .datos.desv_tipo = ""
                            Else
                                desviacion = 100 * (1 - (.datos.importe_tipo / .datos.importe_real))
                                .datos.desv_tipo = RoundDec(desviacion, 0) & " %"
                            End If


                            partida_nueva.SetDatos()
                        End With
                    End If
                    ' These three calls run for every row with both codes set, even when a concept
                    ' is missing and no decomposition was made.
                    UpdateDataSet("Descomposiciones")
                    ClearDataSet("Descomposiciones")
                    ClearDataSet("Conceptos")
                End If
                My.Application.DoEvents()
            Next

            'Creamos las subpartidas
            sql = "SELECT * FROM DP"
            da_old = New OleDbDataAdapter(sql, cnn_old)

            da_old.Fill(ds_old, "DP")
            dv_old = New DataView(ds_old.Tables("DP"))

            Dim subpartida_nueva As clsPartida

            For i = 0 To dv_old.Count - 1
                fila = dv_old(i)
                ' In DP the parent is the old partida code. A row whose parent equals its child is
                ' skipped, so no concept is decomposed into itself.
                padre = fila("partida").ToString.Replace("'", ".")
                hijo = fila("codigo").ToString.Replace("'", ".")

                If padre <> "" And hijo <> "" And padre <> hijo Then
                    If ExisteConcepto(padre) And ExisteConcepto(hijo) Then
                        frmMain.txtInfo.Text = "Leyendo descomposiciones... " & padre & " / " & hijo
                        concepto_padre = Concepto(padre)
                        concepto_hijo = Concepto(hijo)

                        id_padre = concepto_padre.GetDataLong("idx")
                        id_hijo = concepto_hijo.GetDataLong("idx")
                        posicion = CInt(fila("id"))

                        id_partida_nueva = CrearNuevaPartida(id_padre, id_hijo, posicion)
                        subpartida_nueva = Partida(id_partida_nueva)

                        ' Only the real quantity and amount are stored, through SetDataDecimal
                        ' rather than datos and SetDatos. The tipo and cert fields stay as
                        ' CrearNuevaPartida left them.
                        subpartida_nueva.SetDataDecimal("cant_real", TDec(fila("cantidad").ToString))
                        subpartida_nueva.SetDataDecimal("imp_real", TDec(fila("importe").ToString))

                        ' Unlike in the Partidas stage, this write happens only when a
                        ' decomposition was created.
                        UpdateDataSet("Descomposiciones")
                        ClearDataSet("Descomposiciones")
                        ClearDataSet("Conceptos")
                    End If
                End If
                My.Application.DoEvents()
            Next

            'Creamos las subpartidas variables
            sql = "SELECT * FROM DP2"
            da_old = New OleDbDataAdapter(sql, cnn_old)

            da_old.Fill(ds_old, "DP2")
            dv_old = New DataView(ds_old.Tables("DP2"))

            Dim subpartida_nueva_var As clsPartida

            For i = 0 To dv_old.Count - 1
                fila = dv_old(i)
                padre = fila("partida").ToString.Replace("'", ".")
                hijo = fila("codigo").ToString.Replace("'", ".")

                If padre <> "" And hijo <> "" And padre <> hijo Then
                    If ExisteConcepto(padre) And ExisteConcepto(hijo) Then
                        frmMain.txtInfo.Text = "Leyendo descomposiciones... " & padre & " / " & hijo
                        concepto_padre = Concepto(padre)
                        concepto_hijo = Concepto(hijo)

                        id_padre = concepto_padre.GetDataLong("idx")
                        id_hijo = concepto_hijo.GetDataLong("idx")
                        posicion = CInt(fila("id"))

                        ' ExistePartida catches a parent, child and position triple already
                        ' created from DP, so a triple present in both tables yields one
                        ' decomposition.
                        If Not ExistePartida(id_padre, id_hijo, posicion) Then
                            id_partida_nueva = CrearNuevaPartida(id_padre, id_hijo, posicion)
                            subpartida_nueva_var = Partida(id_partida_nueva)

                            subpartida_nueva_var.SetDataDecimal("cant_real", TDec(fila("cantidad").ToString))
                            subpartida_nueva_var.SetDataDecimal("imp_real", TDec(fila("importe").ToString))

                            UpdateDataSet("Descomposiciones")
                            ClearDataSet("Descomposiciones")
                        End If

                        ' Conceptos is cleared even when the decomposition already existed and
                        ' nothing was written.
                        ClearDataSet("Conceptos")
                    End If
                End If
                My.Application.DoEvents()
            Next

            'Actualizamos las profundidades
            frmMain.txtInfo.Text = "Actualizando..."
            My.Application.DoEvents()

            ' SetProfundidad needs every decomposition in place, which is why it runs only after
            ' the three linking stages.
            SetProfundidad()

            sql = "SELECT idx FROM Conceptos"
            ' This reads the converted Conceptos table through cnn, not through cnn_old, so it
            ' covers every concept in the new tables.
            cmd = New OleDbCommand(sql, cnn)
            Dim da_tmp As OleDbDataAdapter
            Dim ds_tmp As DataSet

            da_tmp = New OleDbDataAdapter(cmd)
            ds_tmp = New DataSet
            da_tmp.Fill(ds_tmp, "Conceptos")
            dv_old = New DataView(ds_tmp.Tables("Conceptos"))

            For i = 0 To dv_old.Count - 1
                id_hijo = CLng(dv_old(i)("idx"))

                concepto_hijo = Concepto(id_hijo)

                ' uso is the number of decompositions that have the concept as child: a concept
                ' placed under two chapters gets 2, and each chapter gets 1 from its root
                ' decomposition.
                sql = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [hijo]=" & id_hijo
                cmd = New OleDbCommand(sql, cnn)

                concepto_hijo.SetDataInteger("uso", CInt(cmd.ExecuteScalar))
            Next

            ' The uso values from the loop are written in one UpdateDataSet afterwards.
            UpdateDataSet("Conceptos")
            ClearDataSet("Conceptos")

            'Creamos los datos de medición
            sql = "SELECT * FROM DT"
            ' DT rows become measurement lines and DC rows become certification lines. Both tables
            ' are loaded whole and then filtered per decomposition in memory.
            da_old = New OleDbDataAdapter(sql, cnn_old)

            da_old.Fill(ds_old, "DT")

            sql = "SELECT * FROM DC"
            da_old = New OleDbDataAdapter(sql, cnn_old)
            da_old.Fill(ds_old, "DC")

            ' padre>0 leaves out the root chapter decompositions, so only decompositions that have
            ' a parent concept get lines.
            sql = "SELECT idx FROM Descomposiciones WHERE [padre]>0"
            cmd = New OleDbCommand(sql, cnn)
            da_tmp = New OleDbDataAdapter(cmd)
            ds_tmp = New DataSet
            da_tmp.Fill(ds_tmp, "Descomposiciones")

            dv_old = New DataView(ds_tmp.Tables("Descomposiciones"))

            Dim linea_medicion As clsLineaM
            Dim linea_certificacion As clsLineaC
            Dim id_linea As Long
            Dim fila_linea As DataRow


            For i = 0 To dv_old.Count - 1
                id_partida = CLng(dv_old(i)("idx"))

                partida_actual = Partida(id_partida)

                id_padre = partida_actual.GetDataLong("padre")
                id_hijo = partida_actual.GetDataLong("hijo")

                concepto_padre = Concepto(id_padre)
                concepto_hijo = Concepto(id_hijo)

                ' The new ids are turned back into codes because the old DT and DC tables link
                ' their lines by chapter code and partida code, not by id.
                cod_padre = concepto_padre.GetDataCodigo
                cod_hijo = concepto_hijo.GetDataCodigo

                ' Codes created above had each apostrophe replaced by a dot, so they fit inside
                ' the quoted literals of this Select filter.
                condicion = "[capitulo]='" & cod_padre & "' AND [partida]='" & cod_hijo & "'"

                'Creamos las líneas de medición
                Dim filas_MED() As DataRow
                ' Select sorts the matches by Id, and the loop numbers them 1, 2, 3 in that order.
                ' The posicion variable is reused here as the line counter.
                filas_MED = ds_old.Tables("DT").Select(condicion, "Id")

                For posicion = 1 To filas_MED.Length
                    fila_linea = filas_MED(posicion - 1)

                    id_linea = CrearNuevaLineaM(id_partida, posicion)
                    linea_medicion = LineaM(id_linea)

                    With linea_medicion
                        .datos.descripcion = fila_linea("descripcion").ToString.Replace("'", ".")
                        ' On a line, ud is a number passed through TDec, not the unit text used on
                        ' concepts.
                        .datos.ud = TDec(fila_linea("ud").ToString)
                        .datos.longitud = TDec(fila_linea("longitud").ToString)
                        .datos.anchura = TDec(fila_linea("anchura").ToString)
                        .datos.altura = TDec(fila_linea("altura").ToString)
                        .datos.parcial = TDec(fila_linea("parcial").ToString)
                        .datos.tipo = ETipoLinea.Normal
                        .datos.modificado = 0
                        .datos.adjuntos = ""
                        linea_medicion.SetDatos()
                    End With
                Next

                'Creamos las líneas de certificación
                Dim filas_CERT() As DataRow
                ' Certification lines follow the same steps as measurement lines, ordered by the
                ' old id column and numbered from 1 within each decomposition.
                filas_CERT = ds_old.Tables("DC").Select(condicion, "id")

                For posicion = 1 To filas_CERT.Length
                    fila_linea = filas_CERT(posicion - 1)

                    id_linea = CrearNuevaLineaC(id_partida, posicion)
                    linea_certificacion = LineaC(id_linea)

                    With linea_certificacion
                        .datos.descripcion = fila_linea("descripcion").ToString.Replace("'", ".")
                        .datos.ud = TDec(fila_linea("ud").ToString)
                        .datos.longitud = TDec(fila_linea("longitud").ToString)
                        .datos.anchura = TDec(fila_linea("anchura").ToString)
                        .datos.altura = TDec(fila_linea("altura").ToString)
                        .datos.parcial = TDec(fila_linea("parcial").ToString)
                        .datos.tipo = ETipoLinea.Normal
                        .datos.modificado = 0
                        .datos.adjuntos = ""
                        linea_certificacion.SetDatos()
                    End With
                Next
            Next


            'Guardamos el dataset al completo
            UpdateDataSet("PMT")

            'Comprobamos los porcentajes
            CorregirPorcentajes()

            ' UpdateDataSet("PMT") and CorregirPorcentajes run before this Close, so an exception
            ' in either reaches the Catch with the old file still open, and the Catch closes it.
            cnn_old.Close()

            frmMain.DesactivarBarraProgreso()

            'Para que el usuario pueda volver a calcular
            ActivarEntorno()
            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            ' The message only goes to the log, so the caller sees no exception. Rows created by
            ' earlier stages are not removed here.
            AddLog(ex.Message & vbNewLine & "Error en ConvertirPMTv3: " & rutaPresupuesto)
            If cnn_old IsNot Nothing Then cnn_old.Close()
            frmMain.DesactivarBarraProgreso()
            ActivarEntorno()
            frmMain.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region "Funciones generales de actualizar PMT"

#Region "Grabar y borrar"
    ''' <summary>
    ''' Hands out idx_conceptos and then adds one, so successive calls return consecutive ids, e.g.
    ''' 120 then 121.
    ''' </summary>
    Public Function CrearNuevoConcepto() As Long
        Dim id_concepto_nuevo As Long
        Dim fila_nueva As DataRow
        Dim db As String = "Conceptos"

        id_concepto_nuevo = idx_conceptos

        fila_nueva = dataset.Tables(db).NewRow

        fila_nueva.BeginEdit()

        fila_nueva("idx") = id_concepto_nuevo
        fila_nueva("codigo") = DBNull.Value
        fila_nueva("fecha") = Now

        fila_nueva.EndEdit()


        dataset.Tables(db).Rows.Add(fila_nueva)

        idx_conceptos = idx_conceptos + 1

        ' The undo entry is saved before the row is written.
        SaveUndo_AñadirConcepto(id_concepto_nuevo)

        CrearNuevoConcepto = id_concepto_nuevo

        ' The row is written at once through UpdateDataSet and then taken out of the in-memory
        ' table with Rows.Remove, so the table does not keep it. Callers then reach the concept
        ' through Concepto(id), as the conversion does.
        Call UpdateDataSet(db)

        dataset.Tables(db).Rows.Remove(fila_nueva)
    End Function

    ''' <summary>
    ''' Adds a concept row under an idx chosen by the caller, leaving idx_conceptos and the undo log
    ''' untouched. It writes through da_conceptos.Update instead of UpdateDataSet, then removes the
    ''' row from the table as CrearNuevoConcepto does.
    ''' </summary>
    Public Sub CrearConcepto(ByVal id_concepto_anterior As Long)
        Dim db As String = "Conceptos"
        Dim fila_nueva As DataRow
        fila_nueva = dataset.Tables(db).NewRow

        fila_nueva.BeginEdit()


        fila_nueva("idx") = id_concepto_anterior
        fila_nueva("codigo") = DBNull.Value
        fila_nueva("fecha") = Now

        fila_nueva.EndEdit()

        dataset.Tables(db).Rows.Add(fila_nueva)

        da_conceptos.Update(dataset.Tables(db))

        dataset.Tables(db).Rows.Remove(fila_nueva)
    End Sub


    ''' <summary>
    ''' Unlike the concept creators, this leaves the new decomposition row in the Descomposiciones
    ''' table and does not write it. The conversion calls UpdateDataSet("Descomposiciones")
    ''' afterwards.
    ''' </summary>
    Public Function CrearNuevaPartida(ByVal id_padre As Long, ByVal id_hijo As Long, ByVal pos As Integer) As Long
        Dim idx_partida As Long
        Dim fila_nueva As DataRow

        ' The counter is raised only after Rows.Add succeeds, so an exception from Add leaves
        ' idx_descomposiciones unchanged.
        idx_partida = idx_descomposiciones

        Dim db As String

        db = "Descomposiciones"

        fila_nueva = dataset.Tables(db).NewRow

        fila_nueva.BeginEdit()
        fila_nueva("idx") = idx_partida
        fila_nueva("padre") = id_padre
        fila_nueva("hijo") = id_hijo
        fila_nueva("posicion") = pos
        fila_nueva("fecha") = Now
        fila_nueva.EndEdit()


        dataset.Tables(db).Rows.Add(fila_nueva)

        idx_descomposiciones = idx_descomposiciones + 1

        SaveUndo_AñadirPartida(idx_partida, id_padre, id_hijo, pos)

        CrearNuevaPartida = idx_partida

    End Function

    ''' <summary>
    ''' Adds a decomposition row under an idx given by the caller, with no counter change, no undo
    ''' entry and no write.
    ''' </summary>
    Public Sub CrearPartida(ByVal id_partida_anterior As Long, ByVal id_padre As Long, ByVal id_hijo As Long, ByVal pos As Integer)
        Dim db As String
        Dim fila_nueva As DataRow

        db = "Descomposiciones"

        fila_nueva = dataset.Tables(db).NewRow

        fila_nueva.BeginEdit()
        fila_nueva("idx") = id_partida_anterior
        fila_nueva("padre") = id_padre
        fila_nueva("hijo") = id_hijo
        fila_nueva("posicion") = pos
        fila_nueva("fecha") = Now
        fila_nueva.EndEdit()

        dataset.Tables(db).Rows.Add(fila_nueva)
    End Sub

    ''' <summary>
    ''' Measurement line rows get only idx, partida and posicion, with no fecha, unlike concepts and
    ''' decompositions. The remaining columns are filled later through LineaM(id) and SetDatos.
    ''' </summary>
    Public Function CrearNuevaLineaM(ByVal id_partida As Long, ByVal pos As Integer) As Long
        Dim idx_linea As Long
        Dim db As String
        Dim fila_nueva As DataRow

        db = "LineasMedicion"

        idx_linea = idx_lineas_medicion

        fila_nueva = dataset.Tables(db).NewRow

        fila_nueva.BeginEdit()
        fila_nueva("idx") = idx_linea
        fila_nueva("partida") = id_partida
        fila_nueva("posicion") = pos
        fila_nueva.EndEdit()

        dataset.Tables(db).Rows.Add(fila_nueva)

        idx_lineas_medicion = idx_lineas_medicion + 1

        SaveUndo_AñadirLineaM(idx_linea, id_partida, pos)

        CrearNuevaLineaM = idx_linea
    End Function

    ''' <summary>
    ''' Builds the same row as CrearNuevaLineaM under a caller-given idx, without touching
    ''' idx_lineas_medicion or the undo log.
    ''' </summary>
    Public Sub CrearLineaM(ByVal id_linea_anterior As Long, ByVal id_partida As Long, ByVal pos As Integer)
        Dim db As String
        Dim fila_nueva As DataRow

        db = "LineasMedicion"

        fila_nueva = dataset.Tables(db).NewRow

        fila_nueva.BeginEdit()
        fila_nueva("idx") = id_linea_anterior
        fila_nueva("partida") = id_partida
        fila_nueva("posicion") = pos
        fila_nueva.EndEdit()

        dataset.Tables(db).Rows.Add(fila_nueva)
    End Sub

    ''' <summary>
    ''' Mirrors CrearNuevaLineaM for LineasCertificacion, with its own counter
    ''' idx_lineas_certificacion and its own undo entry.
    ''' </summary>
    Public Function CrearNuevaLineaC(ByVal id_partida As Long, ByVal pos As Integer) As Long
        Dim idx_linea As Long
        Dim db As String
        Dim fila_nueva As DataRow

        db = "LineasCertificacion"

        idx_linea = idx_lineas_certificacion

        fila_nueva = dataset.Tables(db).NewRow

        fila_nueva.BeginEdit()
        fila_nueva("idx") = idx_linea
        fila_nueva("partida") = id_partida
        fila_nueva("posicion") = pos
        fila_nueva.EndEdit()

        dataset.Tables(db).Rows.Add(fila_nueva)

        idx_lineas_certificacion = idx_lineas_certificacion + 1

        SaveUndo_AñadirLineaC(idx_linea, id_partida, pos)

        CrearNuevaLineaC = idx_linea
    End Function

    ''' <summary>
    ''' Caller-given idx variant for certification lines, with no counter change and no undo entry.
    ''' </summary>
    Public Sub CrearLineaC(ByVal id_linea_anterior As Long, ByVal id_partida As Long, ByVal pos As Integer)
        Dim db As String
        Dim fila_nueva As DataRow

        db = "LineasCertificacion"

        fila_nueva = dataset.Tables(db).NewRow

        fila_nueva.BeginEdit()
        fila_nueva("idx") = id_linea_anterior
        fila_nueva("partida") = id_partida
        fila_nueva("posicion") = pos
        fila_nueva.EndEdit()

        dataset.Tables(db).Rows.Add(fila_nueva)
    End Sub

    ''' <summary>
    ''' Attachment rows get all their columns in one step, with fecha stored as the string form of
    ''' Now rather than a date value. Unlike the other Nuevo creators, no undo entry is saved.
    ''' </summary>
    Public Function CrearNuevoAdjunto(ByVal id_concepto As Long, ByVal posicion As Integer, ByVal id_referencia As Long, ByVal nombre_archivo As String, ByVal md5 As String, ByVal titulo As String, ByVal url As String) As Long
        Dim idx_adjunto As Long
        Dim fila_nueva As DataRow

        idx_adjunto = idx_adjuntos

        fila_nueva = dataset.Tables("Adjuntos").NewRow

        fila_nueva.BeginEdit()
        fila_nueva("idx") = idx_adjunto
        fila_nueva("id_concepto") = id_concepto
        fila_nueva("posicion") = posicion
        fila_nueva("id_referencia") = id_referencia
        fila_nueva("nombre_archivo") = nombre_archivo
        fila_nueva("titulo") = titulo
        fila_nueva("url") = url
        fila_nueva("fecha") = Now.ToString
        fila_nueva("md5") = md5
        fila_nueva.EndEdit()

        dataset.Tables("Adjuntos").Rows.Add(fila_nueva)

        idx_adjuntos = idx_adjuntos + 1

        CrearNuevoAdjunto = idx_adjunto
    End Function
#End Region

#Region "Referencias a los datasets"
#End Region

#End Region

End Class
