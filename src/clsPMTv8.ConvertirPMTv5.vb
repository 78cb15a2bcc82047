' Converts a budget stored in an older Jet database into the current model. The old data is read
' through a second OleDb connection, and concepts, decompositions, measurement lines, milestones
' and extra settings are written through this class's own creation and update members.
' ConvertirPMTv5 works in a fixed order. Concepts are created first so that decomposition rows can
' find them by code, and decompositions come next so that measurement lines can attach to their
' new indices. ActualizarProfundidadPorcentajes then gives concepts stored with depth 0 a depth
' taken from their parents. The cursor, progress bar and environment are switched off at the start
' and restored on both the success and the failure path.
Partial Public Class clsPMTv8

    ' FICHERO Y CONEXION

    ' CONJUNTOS DE REGISTROS

#Region "Conversion PMT"
    ''' <summary>
    ''' Each block reads one source table into otherSet and writes rows into the current model.
    ''' Blocks wrapped in their own Try are optional: a missing table or bad row there only skips
    ''' that block, while any other error ends the whole conversion.
    ''' </summary>
    Public Sub ConvertirPMTv5()
        ' Declared outside the Try so the Catch block can still close it.
        Dim cnnOLD As New OleDb.OleDbConnection
        Try
            '0. ACTIVACIONES INICIALES
            Dim otherSet As New DataSet

            ' A single document is reused for every concept that has attachments; LoadXml replaces
            ' its whole content each time, so nodes from an earlier concept are not carried over.
            Dim root As New Xml.XmlDocument

            frmMain.Cursor = Cursors.WaitCursor
            DesactivarEntorno()
            frmMain.ActivarBarraProgreso()
            ' The source path comes from rutaPresupuesto with ".pm7" replaced by ".pmt.v5", so
            ' "C:\obra.pm7" opens "C:\obra.pmt.v5"; a path without ".pm7" is used unchanged.
            cnnOLD.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & rutaPresupuesto.Replace(".pm7", ".pmt.v5")
            cnnOLD.Open()

            ' Each concept's files are looked for in a subfolder of this path named after the
            ' concept's code.
            Dim ruta_adjuntos_old As String = rutaAdjuntos


            ' Datos generales del proyecto
            Dim adaptador As New OleDb.OleDbDataAdapter("SELECT * FROM Partidas ORDER BY codigo", cnnOLD)
            ' Rows are ordered by codigo, so concepts are created in code order.
            adaptador.Fill(otherSet, "Partidas")
            Dim datav As New DataView(otherSet.Tables("Partidas"))

            ' ------ CONCEPTOS LOCALIZADOS EN EL ARBOL
            frmMain.IniciarBarraProgreso(datav.Count)
            For row As Integer = 0 To datav.Count - 1
                frmMain.AsignarPorcentajeProgreso(row)

                Dim fila As DataRowView = datav.Item(row)
                Dim codigo As String = fila("codigo").ToString

                frmMain.txtInfo.Text = "Leyendo conceptos... " & codigo

                ' Rows with an empty code create nothing, but the dataset flush at the end of the
                ' loop body still runs for them.
                If Not codigo = "" Then

                    ' CREAR EL CONCEPTO
                    Dim adjuntos As String
                    ' This index is also written into every attachment node as id_concepto.
                    Dim idx As Long = CrearNuevoConcepto()
                    Dim conc As clsConcepto = Concepto(idx)

                    With conc
                        .datos.codigo = codigo
                        .datos.ud = fila("ud").ToString
                        ' Apostrophes in both texts are replaced with periods, so the stored text
                        ' holds no single quote.
                        .datos.textocorto = fila("textocorto").ToString.Replace("'", ".")
                        .datos.textolargo = fila("textolargo").ToString.Replace("'", ".")
                        .datos.precio = TDec(fila("precio").ToString)
                        .datos.tipo = fila("tipo").ToString
                        ' CBool on a DBNull value throws, which ends the whole conversion in the
                        ' outer Catch.
                        .datos.es_capitulo = CBool(fila("esCap"))
                        .datos.contiene_subcapitulos = CBool(fila("CSC"))

                        ' DATOS EXTENDIDOS
                        adjuntos = fila("adjuntos").ToString

                        ' IMPORTANCIA is taken out of the extended data and kept only as a suffix
                        ' of tipo: "2" appends "A", "1" appends "B", and any other value leaves
                        ' tipo as it is. For example, tipo "M" with importancia "2" becomes "MA".
                        Dim importancia As String = GetValueXML(adjuntos, "IMPORTANCIA")
                        DelTagXML(adjuntos, "IMPORTANCIA")
                        If importancia = "2" Then
                            .datos.tipo &= "A"
                        ElseIf importancia = "1" Then
                            .datos.tipo &= "B"
                        End If

                        If adjuntos Is Nothing Then
                            .datos.observaciones = ""
                            .datos.adjuntos = ""
                        Else
                            ' Text after the first "*" becomes the observations and text before it
                            ' stays as attachment data. "<a/>*nota" gives observaciones "nota" and
                            ' adjuntos "<a/>", and "*nota" leaves adjuntos empty. Without a "*",
                            ' observaciones is not assigned here.
                            Dim i As Integer = adjuntos.IndexOf("*")
                            If i > -1 Then
                                Dim observaciones As String = adjuntos.Substring(i + 1)
                                .datos.observaciones = observaciones
                                If i = 0 Then
                                    adjuntos = ""
                                Else
                                    adjuntos = adjuntos.Substring(0, i)
                                End If
                            End If
                        End If

                        Dim ruta_adjuntos_concepto As String = ruta_adjuntos_old & "\" & codigo
                        ' The existing adjuntos text is wrapped in an XML root so that one archivo
                        ' element per file can be appended after it. GetValueXML then takes the
                        ' wrapper off again. Positions run 1, 2, 3 in the order GetFiles returns
                        ' the files. If adjuntos is not well-formed XML content, LoadXml throws
                        ' and the outer Catch ends the conversion.
                        If ExisteCarpeta(ruta_adjuntos_concepto) Then
                            root.LoadXml(XMLTag("XML", adjuntos))
                            Dim pos As Integer = 1
                            For Each archivo As String In My.Computer.FileSystem.GetFiles(ruta_adjuntos_concepto)
                                Dim node As Xml.XmlElement = root.CreateElement("archivo")
                                node.SetAttribute("id_concepto", idx.ToString)
                                node.SetAttribute("nombre", My.Computer.FileSystem.GetFileInfo(archivo).Name)
                                node.SetAttribute("posicion", pos.ToString)
                                node.SetAttribute("fecha_agregado", FormatFechaSQL(Now))
                                root.DocumentElement.AppendChild(node)
                                pos += 1
                            Next
                            adjuntos = GetValueXML(root.OuterXml, "XML")
                        End If
                        .datos.adjuntos = adjuntos

                        ' Codes containing "%" or "&" get depth 0 instead of the stored prof;
                        ' ActualizarProfundidadPorcentajes later recomputes depth-0 concepts when
                        ' this is not a price base.
                        If codigo.Contains("%") Or codigo.Contains("&") Then
                            .datos.profundidad = 0
                        Else
                            .datos.profundidad = TInt(fila("prof").ToString)
                        End If

                        ' uso counts the DP rows whose codigo equals this concept's code. The
                        ' OleDb provider binds "?" by position, so the parameter name has no
                        ' effect.
                        Dim query As String = "SELECT COUNT(*) AS total FROM DP WHERE codigo=?"
                        Dim comm As New OleDb.OleDbCommand(query, cnnOLD)
                        comm.Parameters.AddWithValue("@codigo", codigo)
                        .datos.uso = CInt(comm.ExecuteScalar)
                    End With
                    conc.SetDatos()
                    My.Application.DoEvents()
                End If
                ' Runs for every source row, skipped ones included, so Conceptos is written and
                ' emptied on each pass instead of growing across the loop.
                UpdateDataSet("Conceptos")
                dataset.Tables("Conceptos").Clear()
            Next
            frmMain.AsignarPorcentajeProgreso(datav.Count)

            ' ------ CAPITULOS REALMENTE UNITARIOS
            Try
                ' Any exception in this block is swallowed, so a source without CapitulosUnitarios
                ' converts without the "U" flags.
                adaptador = New OleDb.OleDbDataAdapter("SELECT codigo FROM CapitulosUnitarios", cnnOLD)
                adaptador.Fill(otherSet, "CapitulosUnitarios")
                datav = New DataView(otherSet.Tables("CapitulosUnitarios"))
                For row As Integer = 0 To datav.Count - 1
                    Dim fila As DataRowView = datav.Item(row)
                    Dim codigo As String = fila("codigo").ToString

                    Dim capUnitario As clsConcepto = Concepto(codigo)
                    ' "U" is appended after any A or B suffix added above, so "MA" becomes "MAU";
                    ' the lookup by code relies on the concepts created in the first loop.
                    capUnitario.SetDataString("tipo", capUnitario.GetDataTipo & "U")
                Next
            Catch ex As Exception
            End Try

            ' DESCOMPOSICIONES
            adaptador = New OleDb.OleDbDataAdapter("SELECT * FROM DP", cnnOLD)
            adaptador.Fill(otherSet, "DP")
            datav = New DataView(otherSet.Tables("DP"))

            frmMain.IniciarBarraProgreso(datav.Count)
            For row As Integer = 0 To datav.Count - 1
                frmMain.AsignarPorcentajeProgreso(row)

                Dim fila As DataRowView = datav.Item(row)
                ' partida holds the parent code and codigo the child code; a parent of "/" stands
                ' for the top level and maps to padre index 0 below.
                Dim token As String = fila("partida").ToString
                Dim hijo As String = fila("codigo").ToString

                ' An unknown parent or child code is blanked, and the row is then skipped
                ' entirely; "/" passes the parent check without a concept.
                If Not token = "/" And Not ExisteConcepto(token) Then
                    token = ""
                End If
                If Not ExisteConcepto(hijo) Then
                    hijo = ""
                End If

                If Not token = "" And Not hijo = "" Then
                    Dim hijo_c As Integer

                    ' DATOS GENERALES
                    Dim padre As clsConcepto = Concepto(hijo)
                    Dim idx_child As Long = padre.GetDataLong("idx")
                    Dim idx_padre As Long

                    If token = "/" Then
                        idx_padre = 0
                    Else
                        Dim raiz As clsConcepto = Concepto(token)
                        idx_padre = raiz.GetDataLong("idx")
                    End If

                    frmMain.txtInfo.Text = "Leyendo descomposiciones... " & token & " / " & hijo
                    ' The source row's id is passed to CrearNuevaPartida as the third argument,
                    ' hijo_c.
                    hijo_c = CInt(fila("id"))
                    Dim idx As Long = CrearNuevaPartida(idx_padre, idx_child, hijo_c)

                    Dim partdb As clsPartida = Partida(idx)
                    partdb.datos.cantidad_tipo = TDec(fila("cantidadTipo").ToString)
                    partdb.datos.cantidad_real = TDec(fila("cantidadReal").ToString)
                    partdb.datos.cantidad_cert = TDec(fila("cantidadCert").ToString)
                    partdb.datos.factor = TDec(fila("factor").ToString)
                    partdb.datos.importe_tipo = TDec(fila("importeTipo").ToString)
                    partdb.datos.importe_real = TDec(fila("importeReal").ToString)
                    partdb.datos.importe_cert = TDec(fila("importeCert").ToString)

                    ' The default of 0 stays when the modificado column is missing or cannot be
                    ' converted, because that exception is swallowed.
                    partdb.datos.modificado = 0
                    Try
                        partdb.datos.modificado = TInt(fila("modificado").ToString)
                    Catch ex As Exception
                    End Try

                    ' ACT
                    If partdb.datos.importe_real = 0 Then
                        ' With importe_real at 0 no percentage is shown, which also keeps the
                        ' division below from ever seeing a zero divisor.
                        partdb.datos.porcentaje = ""
                    Else
                        If partdb.datos.importe_cert = 0 Then
                            partdb.datos.porcentaje = "0 %"
                        Else
                            ' Certified share of the real amount, rounded to a whole number: cert
                            ' 250 and real 1000 give "25 %".
                            Dim porcentaje As Decimal = 100 * (partdb.datos.importe_cert / partdb.datos.importe_real)
                            partdb.datos.porcentaje = RoundDec(porcentaje, 0).ToString & " %"
                        End If
                    End If

                    ' Deviation of the type amount from the real amount: tipo 800 and real 1000
                    ' give 100*(1-0.8) = "20 %", while tipo 1200 gives "-20 %". It stays empty
                    ' when either amount is 0.
                    If partdb.datos.importe_tipo = 0 Or partdb.datos.importe_real = 0 Then
                        partdb.datos.desv_tipo = ""
                    Else
                        Dim porcentaje As Decimal = 100 * (1 - partdb.datos.importe_tipo / partdb.datos.importe_real)
                        partdb.datos.desv_tipo = RoundDec(porcentaje, 0).ToString & " %"
                    End If
                    partdb.SetDatos()

                    ' Only the developer build copies condiciones and formula, and it does so
                    ' after SetDatos.
                    If version_desarrolladores Then
                        partdb.SetDataString("condiciones", fila("condiciones").ToString)
                        partdb.SetDataString("formula", fila("formula").ToString)
                    End If
                    ' The new entry is written immediately, and both Conceptos and
                    ' Descomposiciones are emptied so that the next row starts from empty tables.
                    UpdateDataSet("Descomposiciones")
                    dataset.Tables("Conceptos").Clear()
                    dataset.Tables("Descomposiciones").Clear()
                End If
                My.Application.DoEvents()
            Next
            frmMain.AsignarPorcentajeProgreso(datav.Count)

            ' OTROS DATOS
            Try
                adaptador = New OleDb.OleDbDataAdapter("SELECT * FROM otrosDatos", cnnOLD)
                adaptador.Fill(otherSet, "otrosDatos")
                datav = New DataView(otherSet.Tables("otrosDatos"))

                For row As Integer = 0 To datav.Count - 1
                    Dim fila As DataRowView = datav.Item(row)
                    ' The otrosDatos columns are addressed by the names "0" and "1". The
                    ' versionNORNEDOR entry is never copied.
                    Dim field As String = datav.Item(row).Item("0").ToString
                    If Not field = "" And Not field = "versionNORNEDOR" Then
                        Dim value As String = fila("1").ToString
                        SetOtrosDatos(field, value)
                    End If
                Next
            Catch ex As Exception
            End Try

            ' PORCENTAJES DE CADA CONCEPTO
            If Not esBasePrecios Then
                ' Runs only after every decomposition has been written, because it reads each
                ' concept's parents from Descomposiciones through cnn.
                ActualizarProfundidadPorcentajes()
            End If

            ' ------ DC + DT
            If Not esBasePrecios And Not version_desarrolladores Then
                ' DT and DC are loaded whole and filtered in memory for each decomposition. Price
                ' bases and the developer build skip measurement lines altogether.
                adaptador = New OleDb.OleDbDataAdapter("SELECT * FROM DT", cnnOLD)
                adaptador.Fill(otherSet, "DT")
                adaptador = New OleDb.OleDbDataAdapter("SELECT * FROM DC", cnnOLD)
                adaptador.Fill(otherSet, "DC")

                ' MEDICIONES
                FillDataSet("Descomposiciones", "SELECT * FROM Descomposiciones")
                ' The decompositions are read back from the current database so that their new
                ' idx, padre, hijo and posicion values can be matched against the old tables.
                datav = New DataView(dataset.Tables("Descomposiciones"))
                frmMain.IniciarBarraProgreso(datav.Count)
                For row As Integer = 0 To datav.Count - 1
                    frmMain.AsignarPorcentajeProgreso(row)

                    Dim fila As DataRowView = datav.Item(row)
                    Dim idx_padre As Long = CLng(fila("padre"))
                    Dim padre_c As String
                    Dim hijo_c As String
                    Dim informacion As String
                    Dim idx_partida As Long
                    Dim datosM() As DataRow

                    frmMain.txtInfo.Text = "Leyendo mediciones..."
                    ' basta con codigo, unidad y posicion
                    If Not idx_padre <= 0 Then
                        ' Top-level entries, with padre 0 or less, get no measurement lines. Other
                        ' entries are matched by parent code, child code and position.
                        Dim idx_hijo As Long = CLng(fila("idx"))
                        Dim p As clsConcepto = Concepto(idx_padre)
                        padre_c = p.GetDataCodigo
                        Dim hijo As clsConcepto = Concepto(CLng(fila("hijo")))
                        hijo_c = hijo.GetDataCodigo

                        Dim id As Integer = CInt(fila("posicion"))

                        ' Apostrophes in the codes are doubled for the Select expression. Parent
                        ' "C01", child "E'2" and position 3 give "[padre]='C01' AND
                        ' [partida]='E''2' AND [posicion]=3".
                        informacion = "[padre]='" & padre_c.Replace("'", "''") & "' AND [partida]='" & hijo_c.Replace("'", "''") & "' AND [posicion]=" & id

                        ' LINEAS M
                        datosM = otherSet.Tables("DT").Select(informacion, "id")
                        If datosM.Length > 0 Then
                            frmMain.txtInfo.Text = "Leyendo mediciones... " & padre_c & " / " & hijo_c
                        End If
                        ' Lines are numbered from 1 in the order of the source id, so the array is
                        ' read at ln - 1 while ln is passed as the line number.
                        For ln As Integer = 1 To datosM.Length
                            Dim filaM As DataRow = datosM(ln - 1)

                            idx_partida = CrearNuevaLineaM(idx_hijo, ln)
                            Dim linea As clsLineaM = LineaM(idx_partida)
                            With linea
                                .datos.descripcion = filaM("descripcion").ToString.Replace("'", ".")
                                .datos.ud = TDec(filaM("ud").ToString)
                                .datos.longitud = TDec(filaM("longitud").ToString)
                                .datos.anchura = TDec(filaM("anchura").ToString)
                                .datos.altura = TDec(filaM("altura").ToString)
                                .datos.parcial = TDec(filaM("parcial").ToString)
                                .datos.tipo = TInt(filaM("tipo").ToString)
                                .datos.modificado = 0
                                .datos.adjuntos = ""
                            End With
                            linea.SetDatos()
                        Next

                        ' LINEAS C
                        datosM = otherSet.Tables("DC").Select(informacion, "id")
                        If datosM.Length > 0 Then
                            frmMain.txtInfo.Text = "Leyendo mediciones... " & padre_c & " / " & hijo_c
                        End If
                        For ln As Integer = 1 To datosM.Length
                            Dim filaM As DataRow = datosM(ln - 1)
                            idx_partida = CrearNuevaLineaC(idx_hijo, ln)
                            Dim linea As clsLineaC = LineaC(idx_partida)
                            With linea
                                .datos.descripcion = filaM("descripcion").ToString.Replace("'", ".")
                                .datos.ud = TDec(filaM("ud").ToString)
                                .datos.longitud = TDec(filaM("longitud").ToString)
                                .datos.anchura = TDec(filaM("anchura").ToString)
                                .datos.altura = TDec(filaM("altura").ToString)
                                .datos.parcial = TDec(filaM("parcial").ToString)
                                .datos.tipo = TInt(filaM("tipo").ToString)
                                .datos.modificado = 0
                                .datos.adjuntos = ""
                            End With
                            linea.SetDatos()
                        Next
                    End If
                    My.Application.DoEvents()
                Next
                frmMain.AsignarPorcentajeProgreso(datav.Count)
            End If

            ' HITOS
            Try
                adaptador = New OleDb.OleDbDataAdapter("SELECT * FROM Hitos", cnnOLD)
                adaptador.Fill(otherSet, "Hitos")
                datav = New DataView(otherSet.Tables("Hitos"))

                ' num_hito grows only for rows with a non-empty num, so the milestones are
                ' numbered 1..n with no gaps; OrdenarHitos reorders them after all are set.
                Dim num_hito As Long = 1
                For row As Integer = 0 To datav.Count - 1
                    Dim fila As DataRowView = datav.Item(row)
                    Dim id As String = fila("num").ToString
                    If Not id = "" Then
                        Dim texto As String = fila("descripcion").ToString
                        Dim fecha As String = fila("fecha").ToString
                        SetHito(num_hito, texto, fecha, 0)
                        num_hito += 1
                    End If
                Next
                OrdenarHitos()
            Catch ex As Exception
            End Try

            ' OPCIONES CONFIGURACION AUTOMATICO 
            Try
                adaptador = New OleDb.OleDbDataAdapter("SELECT * FROM OpcionesAutomatico", cnnOLD)
                adaptador.Fill(otherSet, "OpcionesAutomatico")
                datav = New DataView(otherSet.Tables("OpcionesAutomatico"))
                ' The rows form one list in three sections, split by the marker rows "CALIDADES DE
                ' LA CONSTRUCCIÓN" and "OTROS DATOS". If a marker is missing, reading past the
                ' last row throws; the Catch then swallows it and opciones_auto is never saved.
                opciones_auto = ""

                ' APARTADO 1
                Dim pos As Integer = 1
                ' Reading starts at index 1, so row 0 is never used. Rows [x, a, b, CALIDADES DE
                ' LA CONSTRUCCIÓN, c, OTROS DATOS, d] give OPCION 0=a, OPCION 1=b, CALIDAD 1=c and
                ' RESPUESTA 1=d.
                Dim dato As String = datav.Item(pos).Item("datos").ToString
                Dim num As Integer = 0
                Do While Not dato = "CALIDADES DE LA CONSTRUCCIÓN"
                    SetValueXML(opciones_auto, "/OPCIONES/OPCION " & num & "/", dato)
                    num += 1
                    pos += 1
                    dato = datav.Item(pos).Item("datos").ToString
                Loop
                ' Steps over the marker row so that it is not stored as a value.
                pos += 1

                ' APARTADO 2
                dato = datav.Item(pos).Item("datos").ToString
                ' Unlike the options, which start at 0, qualities and answers are numbered from 1.
                num = 1
                Do While Not dato = "OTROS DATOS"
                    SetValueXML(opciones_auto, "/CALIDADES/CALIDAD " & num & "/", dato)
                    num += 1
                    pos += 1
                    dato = datav.Item(pos).Item("datos").ToString
                Loop
                pos += 1

                ' APARTADO 3
                num = 1
                ' Every row after the second marker up to the end becomes an answer.
                Do While pos < datav.Count
                    dato = datav.Item(pos).Item("datos").ToString
                    SetValueXML(opciones_auto, "/RESPUESTAS/RESPUESTA " & num & "/", dato)
                    num += 1
                    pos += 1
                Loop

                ' Saved only once all three sections have been read.
                SetOtrosDatos("opciones_auto", opciones_auto)
            Catch ex As Exception

            End Try

            ' VERSION PARA DESARROLLADORES
            If (version_desarrolladores) Then
                ' Preguntas y calidades del automatico
                adaptador = New OleDb.OleDbDataAdapter("SELECT * FROM Preguntas", cnnOLD)
                ' Preguntas and Calidades rows are inserted straight into the current database
                ' through cnn, not through the dataset. The numeric key goes through TLng before
                ' being joined into the SQL, and the texts are passed as parameters.
                adaptador.Fill(otherSet, "Preguntas")
                datav = New DataView(otherSet.Tables("Preguntas"))

                For row As Integer = 0 To datav.Count - 1
                    Dim fila As DataRowView = datav.Item(row)
                    Dim codigo As String = fila("codigo").ToString
                    Dim nombre As String = fila("nombre").ToString

                    Dim query As String = "INSERT INTO Preguntas(id, codigo, texto) VALUES(" & TLng(fila("id").ToString) & ", ?, ?)"
                    Dim comm As New OleDb.OleDbCommand(query, cnn)
                    comm.Parameters.AddWithValue("@codigo", codigo)
                    comm.Parameters.AddWithValue("@texto", nombre)
                    comm.ExecuteNonQuery()
                Next

                adaptador = New OleDb.OleDbDataAdapter("SELECT * FROM Calidades", cnnOLD)
                adaptador.Fill(otherSet, "Calidades")
                datav = New DataView(otherSet.Tables("Calidades"))

                For row As Integer = 0 To datav.Count - 1
                    Dim fila As DataRowView = datav.Item(row)
                    Dim codigo As String = fila("codigo").ToString
                    Dim texto As String = fila("texto").ToString

                    Dim query As String = "INSERT INTO Calidades(opcion, codigo, texto) VALUES(" & TLng(fila("opcion").ToString) & ", ?, ?)"
                    Dim comm As New OleDb.OleDbCommand(query, cnn)
                    comm.Parameters.AddWithValue("@codigo", codigo)
                    comm.Parameters.AddWithValue("@texto", texto)
                    comm.ExecuteNonQuery()
                Next
            End If

            '-----------------------------------------------------
            UpdateDataSet("PMT")
            ' CorregirPorcentajes runs only after the final PMT update, once every table has been
            ' written.
            CorregirPorcentajes()
            cnnOLD.Close()

            ' OTRAS ACTIVACIONES FINALES
            frmMain.DesactivarBarraProgreso()
            ' Restores the environment that DesactivarEntorno turned off at the start.
            ActivarEntorno()
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            ' Any failure not caught above ends the conversion here. The old connection is
            ' closed, the log entry is written and the environment is reactivated; the later
            ' conversion steps do not run.
            cnnOLD.Close()
            ' The log entry pairs the exception message with the budget path being converted.
            AddLog(ex.Message & vbNewLine & "Error en ConvertirPMTv5: " & rutaPresupuesto)
            frmMain.DesactivarBarraProgreso()
            ActivarEntorno()
            frmMain.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Gives each concept stored with depth 0 a depth of one more than its deepest parent. Parents
    ''' at depths 2 and 3 give 4, and a concept whose only parent entries are top level (padre 0)
    ''' gets 1. A parent's depth is read as it stands at that moment, so a parent still at 0 and
    ''' handled later counts as 0.
    ''' </summary>
    Public Sub ActualizarProfundidadPorcentajes()
        Dim sql As String
        Dim comm As OleDb.OleDbCommand ' Comando de acceso a datos
        Dim conc As clsConcepto
        Dim padre As clsConcepto

        sql = "SELECT idx FROM Conceptos WHERE [prof]=0"
        comm = New OleDb.OleDbCommand(sql, cnn)
        Dim adaptConcepto As New OleDb.OleDbDataAdapter(comm)
        Dim adaptPadre As OleDb.OleDbDataAdapter

        ' Capitulos con profundidad=0 porque pertenecen a dos capitulos
        Dim otherSet As New DataSet()

        ' The depth-0 list is read once before the loop, so depths set during the loop do not
        ' change which concepts are visited.
        adaptConcepto.Fill(otherSet, "Conceptos")
        Dim dataHijos As New DataView(otherSet.Tables("Conceptos"))
        For i As Integer = 0 To dataHijos.Count - 1

            ' Obtener los ascendentes
            Dim idxHijo As Long = CLng(dataHijos(i).Item("idx"))
            ' idxHijo is a Long, so the concatenated SQL holds only a number.
            sql = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & idxHijo
            comm = New OleDb.OleDbCommand(sql, cnn)

            adaptPadre = New OleDb.OleDbDataAdapter(comm)
            ' Fill adds rows to an existing table, so the previous concept's parents are cleared
            ' first; otherwise they would mix into this concept's maximum.
            If otherSet.Tables.Contains("Descomposiciones") Then
                otherSet.Tables("Descomposiciones").Clear()
            End If
            adaptPadre.Fill(otherSet, "Descomposiciones")
            Dim dataPadres As New DataView(otherSet.Tables("Descomposiciones"))
            Dim mayor_prof As Integer = 0

            For j As Integer = 0 To dataPadres.Count - 1
                Dim idxPadre As Long = CLng(dataPadres(j).Item("padre"))

                If idxPadre > 0 Then
                    padre = Concepto(idxPadre)
                    Dim prof_padre As Integer = padre.GetDataInteger("prof")
                    If prof_padre > mayor_prof Then
                        mayor_prof = prof_padre
                    End If
                    My.Application.DoEvents()
                End If
            Next

            conc = Concepto(idxHijo)
            conc.SetProfundidad(mayor_prof + 1)

        Next

        ' The depth changes are written in one update after all concepts, not once per concept as
        ' in the conversion loops.
        UpdateDataSet("Conceptos")
        dataset.Tables("Conceptos").Clear()
    End Sub
#End Region

End Class
