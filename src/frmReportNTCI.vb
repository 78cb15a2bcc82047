''' <summary>
''' Collects budget header data and a client on a dialog, saves them, then builds a new Jet database
''' holding a report-shaped copy of the project's chapter tree and passes it to the preview.
''' btContinuar_Click stores the client list and the form fields, then calls CargarListado_NTCI.
''' That method creates a uniquely named .mdb and its tables, fills otrosDatos and Coeficientes from
''' the form, and writes one Capitulos row per top-level chapter. It then walks each chapter through
''' CargarPartidasListado_NTCI and AgregarPartidaListado_NTCI to fill PartidasCapitulos, and adds
''' summary rows. The tables are loaded into informe_ds, written as XML beside the database and
''' shown through CargarVistaPrevia. The insert helpers all write through informe_cnn, so they only
''' work while CargarListado_NTCI holds it open; its Finally closes it.
''' </summary>
Public Class frmReportNTCI

    ''' <summary>
    ''' Used only to create the empty .mdb file for each report run; the OleDb connection below does
    ''' all reading and writing.
    ''' </summary>
    Private informe_cat As New ADOX.Catalog
    ''' <summary>
    ''' Shared by every insert helper in this form and replaced with a new connection on each report
    ''' run.
    ''' </summary>
    Private informe_cnn As New OleDb.OleDbConnection

    ''' <summary>
    ''' Saves the client list as one pipe-joined string, saves the typed client's details under a
    ''' key equal to the client name, stores the budget fields, then builds the report.
    ''' </summary>
    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click

        Dim cadena_clientes As String
        Dim cliente As String = cbCliente.Text
        Dim datos_cliente As String = tbDatosCliente.Text

        pmt.UpdateOtrosDatos("ntci.cliente", cliente)
        pmt.UpdateOtrosDatos("ntci.datos_cliente", tbDatosCliente.Text)

        Dim num_clientes As Integer = cbCliente.Items.Count

        ' With an empty combo, the stored list is just the typed client, or stays empty when
        ' nothing was typed.
        If num_clientes = 0 Then
            cadena_clientes = ""
            If cliente <> "" Then
                cadena_clientes = cliente
            End If
        Else

            Dim cliente_repetido As Boolean = False

            ' Example: items "A" and "B" with typed "C" give "A|B|C"; typed "B" is found as a
            ' duplicate and gives "A|B".
            cadena_clientes = cbCliente.Items(0).ToString

            If cliente = cadena_clientes Then
                cliente_repetido = True
            End If

            For i As Integer = 1 To cbCliente.Items.Count - 1
                cadena_clientes &= "|" & cbCliente.Items(i).ToString

                If cliente = cbCliente.Items(i).ToString Then
                    cliente_repetido = True
                End If
            Next

            If cliente_repetido = False And cliente <> "" Then
                cadena_clientes &= "|" & cliente
            End If

        End If

        ' The whole list is rewritten each time, replacing the previously stored value.
        SaveSetting("NORNEDOR", "NTCI", "ntci.base_clientes", cadena_clientes)
        If cliente <> "" Then
            ' cbCliente_TextChanged and the Load handler read these details back with the same
            ' name as key.
            SaveSetting("NORNEDOR", "NTCI", cbCliente.Text, datos_cliente)
        End If


        ' frmReportNTCI_Load reads these values back as the field defaults the next time the
        ' dialog opens.
        pmt.SetOtrosDatos("ntci.numeroPresupuesto", tbNumeroPresupuesto.Text)
        pmt.SetOtrosDatos("ntci.fechaPresupuesto", tbFecha.Text)
        pmt.SetOtrosDatos("ntci.notas", tbNotas.Text)
        pmt.SetOtrosDatos("ntci.formaPago", tbFormaPago.Text)
        pmt.SetOtrosDatos("ntci.iva", tbIC.Text)
        pmt.SetOtrosDatos("ntci.retencion", tbRetencion.Text)

        CargarListado_NTCI()
    End Sub

    ''' <summary>
    ''' Jet's OleDb provider binds parameters by position, so the "?" name is ignored and the calls
    ''' must follow the order of the ? marks in the SQL. A Nothing value is turned into an empty
    ''' string before it is added.
    ''' </summary>
    Private Sub AgregarParametroTexto(ByVal cmd As OleDb.OleDbCommand, ByVal valor As String)
        If valor Is Nothing Then
            valor = ""
        End If
        cmd.Parameters.AddWithValue("?", valor)
    End Sub

    Public Sub CargarListado_NTCI()
        Try
            Dim random As New Random

            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' Ticks plus a random number give each run its own file name under Temp\listados in
            ' the application folder; the XML export below reuses this base path.
            ruta_informe_base = My.Application.Info.DirectoryPath & "\Temp\listados\informe_" & _
                Now.Ticks & "_" & random.Next(0, 999999) & ".mdb"
            ' Catalog.Create makes an empty Jet 4.0 file and leaves its own connection open; that
            ' connection is closed before informe_cnn opens the same file.
            informe_cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ruta_informe_base & ";")
            informe_cat.ActiveConnection.Close()
            informe_cnn = New OleDb.OleDbConnection
            informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
            informe_cnn.Open()

            ' One row per top-level chapter plus a closing total row. codigo is UNIQUE, so two
            ' chapters with the same code make the insert fail and end in the Catch.
            Dim cadena_tabla As String = "CREATE TABLE Capitulos(" & _
                                             "[codigo] TEXT(30) UNIQUE, " & _
                                             "[nombre] TEXT(100), " & _
                                             "[importe] DOUBLE, " & _
                                             "[id] LONG, " & _
                                             "[esUltimo] LOGICAL, " & _
                                             "[formula] TEXT(100))"
            Dim cmd As New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            cmd.ExecuteNonQuery()

            ' Holds every report line: chapter titles, items and summary rows. id is UNIQUE, so
            ' the ids handed out by the recursion and the summary counter must not repeat.
            cadena_tabla = "CREATE TABLE PartidasCapitulos(" & _
                                             "[idCap] TEXT(50), " & _
                                             "[capitulo] TEXT(30), " & _
                                             "[partida] TEXT(30), " & _
                                             "[ud] TEXT(3), " & _
                                             "[textocorto] TEXT(100), " & _
                                             "[textolargo] LONGTEXT, " & _
                                             "[cantidad] DOUBLE, " & _
                                             "[precio] DOUBLE, " & _
                                             "[importe] DOUBLE, " & _
                                             "[esCap] LOGICAL, " & _
                                             "[prof] LONG, " & _
                                             "[condiciones] TEXT(255), " & _
                                             "[formula] LONGTEXT, " & _
                                             "[id] LONG UNIQUE)"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            cmd.ExecuteNonQuery()

            ' The indexes on idCap and capitulo speed lookups on these columns.
            cadena_tabla = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            cmd.ExecuteNonQuery()

            cadena_tabla = "CREATE INDEX indice2 ON PartidasCapitulos(capitulo)"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            cmd.ExecuteNonQuery()


            ' Only iva and ret are filled below; the other columns stay null.
            cadena_tabla = "CREATE TABLE Coeficientes(" & _
                                             "[gg] TEXT(10), " & _
                                             "[bi] TEXT(10), " & _
                                             "[iva] TEXT(10), " & _
                                             "[hp] TEXT(10), " & _
                                             "[hdo] TEXT(10), " & _
                                             "[hdeo] TEXT(10), " & _
                                             "[ivah] TEXT(10), " & _
                                             "[baja] TEXT(10), " & _
                                             "[ret] TEXT(10), " & _
                                             "[ded] TEXT(50))"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            cmd.ExecuteNonQuery()

            ' Created but left without rows here; it is still loaded into informe_ds with the
            ' other tables.
            cadena_tabla = "CREATE TABLE Preferencias(" & _
                                             "[con_codigos] LOGICAL, " & _
                                             "[con_textolargo] LOGICAL, " & _
                                             "[con_precios] LOGICAL, " & _
                                             "[con_lineas] LOGICAL, " & _
                                             "[con_cantidad] LOGICAL, " & _
                                             "[con_porcentajes] LOGICAL, " & _
                                             "[con_logo] LOGICAL, " & _
                                             "[con_numero_pagina] LOGICAL, " & _
                                             "[con_totales] LOGICAL)"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            cmd.ExecuteNonQuery()

            cadena_tabla = "CREATE TABLE otrosDatos(" & _
                                             "[numListado] LONG, " & _
                                             "[nombrePresupuesto] TEXT(100), " & _
                                             "[cliente] LONGTEXT, " & _
                                             "[cab2] TEXT(100), " & _
                                             "[fecha] TEXT(100), " & _
                                             "[pagina] LONG, " & _
                                             "[titulo] TEXT(100), " & _
                                             "[nota] LONGTEXT)"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            cmd.ExecuteNonQuery()


            ' numListado is fixed at 0. The client details go into cliente and the payment terms
            ' into titulo, matching the order of the parameter calls.
            cadena_tabla = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cliente, fecha, titulo, nota) VALUES(0, ?, ?, ?, ?, ?)"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            AgregarParametroTexto(cmd, tbNumeroPresupuesto.Text)
            AgregarParametroTexto(cmd, tbDatosCliente.Text)
            AgregarParametroTexto(cmd, tbFecha.Text)
            AgregarParametroTexto(cmd, tbFormaPago.Text)
            AgregarParametroTexto(cmd, tbNotas.Text)
            cmd.ExecuteNonQuery()

            Dim d_iva As String = pmt.GetOtrosDatos("ntci.iva", "0")
            Dim d_ret As String = pmt.GetOtrosDatos("ntci.retencion", "0")
            ' Both coefficients are stored as the raw text box text.
            cadena_tabla = "INSERT INTO Coeficientes(iva, ret) VALUES(?, ?)"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            AgregarParametroTexto(cmd, tbIC.Text)
            AgregarParametroTexto(cmd, tbRetencion.Text)
            cmd.ExecuteNonQuery()


            ' Top-level chapters are the rows whose padre is 0, in posicion order, read through
            ' the project connection pmt.cnn rather than the report file.
            cadena_tabla = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            Dim cmd1 As New OleDb.OleDbCommand(cadena_tabla, pmt.cnn)
            Dim da1 As New OleDb.OleDbDataAdapter(cmd1)
            Dim ds1 As New DataSet
            da1.Fill(ds1, "Capitulos")

            Dim dv As New DataView(ds1.Tables("Capitulos"))
            Dim id As Long
            Dim importe As Decimal
            For i As Integer = 0 To dv.Count - 1
                ' Each row is a link (partida) whose "hijo" field names the concept; code and name
                ' come from the concept, amount and position from the link.
                Dim id_concepto As Long = dv.Item(i).Item("idx")
                Dim p As clsPartida = pmt.Partida(id_concepto)
                Dim idx As Long = p.GetDataLong("hijo")
                Dim c As clsConcepto = pmt.Concepto(idx)
                Dim codigo As String = c.GetDataCodigo
                Dim nombre As String = c.GetDataTextoCorto
                ' Any tipo_listado other than "REAL" takes the imp_tipo amounts.
                If tipo_listado = "REAL" Then
                    importe = p.GetDataDecimal("imp_real")
                Else
                    importe = p.GetDataDecimal("imp_tipo")
                End If
                id = p.GetDataPosicion
                ' The amount and position are spliced into the SQL as text. The amount is written
                ' in the current culture's decimal format, and Jet converts it to DOUBLE.
                cadena_tabla = "INSERT INTO Capitulos(codigo, nombre, importe, id, esUltimo, formula) VALUES(?, ?" & _
                ", '" & importe & "', " & id & ", False, '')"
                cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
                AgregarParametroTexto(cmd, codigo)
                AgregarParametroTexto(cmd, nombre)
                cmd.ExecuteNonQuery()
            Next


            frmMain.DesactivarBarraProgreso()

            ' Reading the chapters back ordered by id walks them in project position order.
            cadena_tabla = "SELECT * FROM Capitulos ORDER BY id"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            da1 = New OleDb.OleDbDataAdapter(cmd)
            ds1 = New DataSet
            da1.Fill(ds1, "Capitulos")

            dv = New DataView(ds1.Tables("Capitulos"))
            ' Each chapter gets 100 progress units: chapter i covers i*100 to (i+1)*100, and the
            ' recursion divides that slice among its children.
            frmMain.IniciarBarraProgreso(dv.Count * 100)
            For i As Integer = 0 To dv.Count - 1
                frmMain.AsignarPorcentajeProgreso(i * 100)

                id = TLng(dv.Item(i).Item("id").ToString)

                ' Each chapter's rows get ids from their own block. Example: position 3 starts at
                ' 30001. The recursion raises id once per item and twice per title row, so blocks
                ' stay apart while a chapter uses fewer than 10000 ids.
                Dim contador_id As Long = id * 10000 + 1
                Dim contador_sub_id As Integer = 1
                ' The chapter code is passed both as top-level parent and as the concept to
                ' expand, so the recursion starts at the chapter itself.
                Dim codigo_capitulo_padre As String = dv.Item(i).Item("codigo").ToString
                importe = TDec(dv.Item(i).Item("importe").ToString)
                ' contador_sub_id and contador_id are ByRef and advanced by the recursion. The
                ' item counter restarts at 1 for every chapter.
                CargarPartidasListado_NTCI(codigo_capitulo_padre, codigo_capitulo_padre, id, contador_sub_id, 1, contador_id, i * 100, (i + 1) * 100)
                ' DoEvents lets the window repaint and update the progress bar during the long
                ' loop.
                My.Application.DoEvents()
            Next
            frmMain.AsignarPorcentajeProgreso(dv.Count * 100)

            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            ' The closing row uses code '0', id 1000 and esUltimo True. Its amount is the value
            ' importe holds after the loop: the last chapter's amount, or 0 when there were no
            ' chapters.
            cadena_tabla = "INSERT INTO Capitulos(codigo, nombre, importe, id, esUltimo, formula) VALUES('0', '', '" & _
                importe & "', 1000, True, '')"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            cmd.ExecuteNonQuery()


            frmMain.DesactivarBarraProgreso()

            'INTENTO UNA PRUEBA A VER QUE LE PARECE
            cadena_tabla = "SELECT * FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ' This second pass adds summary rows to PartidasCapitulos with idCap and capitulo '0',
            ' numbered 1, 2, … and 1.1, 1.2, … for subchapters. It always uses imp_real, whatever
            ' tipo_listado says.
            cmd1 = New OleDb.OleDbCommand(cadena_tabla, pmt.cnn)
            da1 = New OleDb.OleDbDataAdapter(cmd1)
            ds1 = New DataSet
            da1.Fill(ds1, "Capitulos")

            dv = New DataView(ds1.Tables("Capitulos"))
            ' Summary rows take ids 1, 2, 3, … in insertion order.
            Dim contador_partida As Long = 0
            For i As Integer = 0 To dv.Count - 1
                Dim id_concepto As Long = dv.Item(i).Item("idx")
                Dim p As clsPartida = pmt.Partida(id_concepto)
                Dim idx As Long = p.GetDataLong("hijo")
                Dim c As clsConcepto = pmt.Concepto(idx)
                Dim codigo As String = c.GetDataCodigo
                Dim nombre As String = c.GetDataTextoCorto
                importe = p.GetDataDecimal("imp_real")
                contador_partida += 1
                ' A chapter with subchapters gets a title row with zero price and amount, followed
                ' by one row per direct child. Example: the second chapter with three subchapters
                ' gives "2", "2.1", "2.2" and "2.3".
                If c.contieneSubcapitulos Then
                    cadena_tabla = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, cantidad, precio, importe, esCap, ud, prof, id, condiciones, formula) VALUES('0', '0', '" & (i + 1) & "', ?" & _
                    ", '', '1,00', '0', '0', True, '', 1, " & contador_partida & ", 'last', '')" 'último capítulo completo
                    cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
                    AgregarParametroTexto(cmd, nombre)
                    cmd.ExecuteNonQuery()


                    'subcapitulos
                    cadena_tabla = "SELECT * FROM Descomposiciones WHERE [padre]=" & idx & " ORDER BY posicion"
                    cmd1 = New OleDb.OleDbCommand(cadena_tabla, pmt.cnn)
                    da1 = New OleDb.OleDbDataAdapter(cmd1)
                    ds1 = New DataSet
                    da1.Fill(ds1, "SubCapitulos" & idx)

                    Dim dv1 As New DataView(ds1.Tables("SubCapitulos" & idx))
                    For j As Integer = 0 To dv1.Count - 1
                        id_concepto = dv1.Item(j).Item("idx")
                        p = pmt.Partida(id_concepto)
                        idx = p.GetDataLong("hijo")
                        c = pmt.Concepto(idx)
                        codigo = c.GetDataCodigo
                        nombre = c.GetDataTextoCorto
                        importe = p.GetDataDecimal("imp_real")
                        contador_partida += 1
                        cadena_tabla = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, cantidad, precio, importe, esCap, ud, prof, id, condiciones, formula) VALUES('0', '0', '" & (i + 1) & "." & (j + 1) & "', ?" & _
                        ", '', '1,00', '" & importe & "', '" & importe & "', True, '', 1, " & contador_partida & ", 'last', '')"
                        cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
                        AgregarParametroTexto(cmd, nombre)
                        cmd.ExecuteNonQuery()

                    Next

                Else

                    ' A chapter without subchapters is a single summary row with its amount as
                    ' both price and total and a quantity of '1,00'.
                    cadena_tabla = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, cantidad, precio, importe, esCap, ud, prof, id, condiciones, formula) VALUES('0', '0', '" & (i + 1) & "', ?" & _
                    ", '', '1,00', '" & importe & "', '" & importe & "', True, '', 1, " & contador_partida & ", 'last', '')" 'último capítulo completo
                    cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
                    AgregarParametroTexto(cmd, nombre)
                    cmd.ExecuteNonQuery()
                End If
                My.Application.DoEvents()
            Next

            frmMain.AsignarPorcentajeProgreso(dv.Count * 100)
            frmMain.txtInfo.Text = ""

            My.Application.DoEvents()

            'CARGAMOS informe_ds

            informe_ds = New DataSet()
            informe_ds.Tables.Clear()

            ' All five tables are loaded into informe_ds under their own names for the preview.
            cadena_tabla = "SELECT * FROM Capitulos"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            da1 = New OleDb.OleDbDataAdapter(cmd)
            da1.Fill(informe_ds, "Capitulos")

            cadena_tabla = "SELECT * FROM otrosDatos"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            da1 = New OleDb.OleDbDataAdapter(cmd)
            da1.Fill(informe_ds, "otrosDatos")

            cadena_tabla = "SELECT * FROM Coeficientes"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            da1 = New OleDb.OleDbDataAdapter(cmd)
            da1.Fill(informe_ds, "Coeficientes")

            cadena_tabla = "SELECT * FROM PartidasCapitulos"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            da1 = New OleDb.OleDbDataAdapter(cmd)
            da1.Fill(informe_ds, "PartidasCapitulos")

            cadena_tabla = "SELECT * FROM Preferencias"
            cmd = New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
            da1 = New OleDb.OleDbDataAdapter(cmd)
            da1.Fill(informe_ds, "Preferencias")

            ' WriteSchema stores the column types with the data, so the XML can be read back on
            ' its own.
            informe_ds.WriteXml(ruta_informe_base & ".xml", XmlWriteMode.WriteSchema)

            frmMain.DesactivarBarraProgreso()

            CargarVistaPrevia("NTCI")
            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            ' Any failure in building the report resets the progress bar and cursor, shows a
            ' message and logs the exception text. The partly written .mdb stays on disk.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_Mediciones: " & ex.Message)
        Finally
            ' Runs on both success and failure; closing an OleDbConnection that is already closed
            ' does nothing.
            informe_cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Recursively writes the children of capitulo_hijo in decomposition order. A subchapter gets a
    ''' title row and is expanded at depth prof+1. A code containing "@" gets a title row without
    ''' expansion. Any other child becomes an item through AgregarPartidaListado_NTCI.
    ''' capitulo_padre stays the top-level chapter code at every depth. id and sub_id are ByRef
    ''' counters shared across the whole top-level chapter.
    ''' </summary>
    Private Sub CargarPartidasListado_NTCI(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, ByVal prof As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)
        Dim codigo_capitulo_hijo As String
        Dim id_descomposicion As Long
        Dim c As clsConcepto = pmt.Concepto(capitulo_hijo)
        Dim desc As clsDescomposicion = c.Descomposicion
        Dim id_concepto As Long
        Dim i As Integer
        Dim hijos As Integer = desc.numeroHijos()
        Dim intervalo_progreso As Decimal
        Dim p As clsPartida
        Dim pos As String
        Dim posicion_padre As Integer
        Dim progreso As Integer
        Dim nextProgreso As Integer
        Dim esCap As Boolean
        Dim es_capitulo As Boolean
        Dim importe As Decimal

        ' Splits the progress slice evenly among the children. Example: 0 to 100 with four
        ' children gives 25 each, so child 2 starts at 50.
        intervalo_progreso = fin_progreso - inicio_progreso

        ' With no children the loop does not run, and this guard avoids dividing by zero.
        If hijos > 0 Then
            intervalo_progreso = intervalo_progreso / hijos
        End If

        For i = 0 To hijos - 1
            progreso = inicio_progreso + Floor(i * intervalo_progreso)
            frmMain.AsignarPorcentajeProgreso(progreso)
            ' Children are read by index from desc.data_view, so numeroHijos must match the number
            ' of rows in that view.
            id_concepto = desc.data_view.Item(i).Item("idx")
            p = pmt.Partida(id_concepto)
            posicion_padre = p.GetDataPosicion
            esCap = False
            id_descomposicion = p.GetDataLong("hijo")
            c = pmt.Concepto(id_descomposicion)
            codigo_capitulo_hijo = c.GetDataCodigo

            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo_capitulo_hijo


            es_capitulo = c.esCapitulo()

            If es_capitulo Then
                esCap = True
                If esCap Then
                    Dim nombre As String = c.GetDataTextoCorto
                    If tipo_listado = "REAL" Then
                        importe = p.GetDataDecimal("imp_real")
                    Else
                        importe = p.GetDataDecimal("imp_tipo")
                    End If

                    ' The position joins the top chapter's position with this child's own
                    ' position. Example: chapter 3 and child position 2 give "3.2", at any depth.
                    pos = pos_cap_padre & "." & posicion_padre
                    ' Title rows use idCap '-', ud 'tit' and esCap True, and take the current id.
                    Dim cadena_tabla As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importe, esCap, ud, prof, id) VALUES('-', ?" & _
                    ", '" & pos & "', ?, '" & importe & "', True, 'tit', " & prof & ", " & id & ")"
                    Dim cmd As New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
                    AgregarParametroTexto(cmd, capitulo_padre)
                    AgregarParametroTexto(cmd, nombre)
                    cmd.ExecuteNonQuery()
                    ' A title row advances id here and again at the end of the loop, so its
                    ' children start two ids later.
                    id += 1

                    ' The recursive call covers only this child's share of the progress range.
                    nextProgreso = inicio_progreso + Floor((i + 1) * intervalo_progreso)

                    CargarPartidasListado_NTCI(capitulo_padre, codigo_capitulo_hijo, pos_cap_padre, sub_id, prof + 1, id, progreso, nextProgreso)
                Else
                    id += 1
                End If

            Else
                esCap = True
                If codigo_capitulo_hijo.Contains("@") Then

                    Dim nombre As String = c.GetDataTextoCorto
                    If tipo_listado = "REAL" Then
                        importe = p.GetDataDecimal("imp_real")
                    Else
                        importe = p.GetDataDecimal("imp_tipo")
                    End If
                    ' For "@" codes the code itself is stored as partida instead of a computed
                    ' position.
                    Dim cadena_tabla As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importe, esCap, ud, prof, id) VALUES('-', ?" & _
                    ", ?, ?, '" & importe & "', True, 'tit', " & prof & ", " & id & ")"
                    Dim cmd As New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
                    AgregarParametroTexto(cmd, capitulo_padre)
                    AgregarParametroTexto(cmd, codigo_capitulo_hijo)
                    AgregarParametroTexto(cmd, nombre)
                    cmd.ExecuteNonQuery()
                    id += 1
                Else
                    ' sub_id is raised after the call, so the first item of a top-level chapter is
                    ' numbered 1.
                    AgregarPartidaListado_NTCI(p, capitulo_padre, capitulo_hijo, pos_cap_padre, posicion_padre, sub_id, prof, id)
                    sub_id += 1
                End If
            End If
            ' Every child advances id at least once, including items, keeping row ids unique
            ' within the chapter's block.
            id += 1
            My.Application.DoEvents()
        Next


    End Sub

    ''' <summary>
    ''' Writes one item row. idCap joins the top chapter position with the running item number
    ''' (chapter 3, seventh item: "3.7"); partida joins the chapter position with the item's own
    ''' position.
    ''' </summary>
    Private Sub AgregarPartidaListado_NTCI(ByRef partida As clsPartida, ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As String, ByVal pos As String, ByVal sub_id As Integer, ByVal prof As Integer, ByVal id As Long)
        Dim cadena_tabla, codigo As String
        Dim imp_real, cantidad As Decimal
        Dim textocorto, textolargo As String
        Dim id_concepto_hijo As Long
        Dim unidades As String
        Dim precio As Decimal
        Dim c_actual As clsConcepto
        Dim c_padre As clsConcepto
        Dim id_cap As String = pos_cap_padre.ToString & "." & sub_id.ToString
        Dim partidaCap As String

        id_concepto_hijo = partida.GetDataLong("hijo")
        c_actual = pmt.Concepto(id_concepto_hijo)
        c_padre = pmt.Concepto(capitulo_padre)
        codigo = c_actual.GetDataCodigo
        unidades = c_actual.GetDataUnidades
        ' Double quotes are removed from both texts before they are stored.
        textocorto = c_actual.GetDataTextoCorto.Replace("""", "")
        textolargo = c_actual.GetDataTextoLargo.Replace("""", "")

        Dim conds As String

        ' When con_observaciones is set, the link's notes go to the formula column with a leading
        ' "- ". Example: "ver plano" becomes "- ver plano", while text that already starts with
        ' "-" is kept as is.
        If con_observaciones Then
            'REMOVIDO EL DATO DEL CLIENTE PARA EL LISTADO AOUT14

            conds = partida.GetDataString("notas").Replace("""", "")
            If conds <> "" And Not conds.StartsWith("-") Then
                conds = "- " & conds
            End If
        Else
            conds = ""
        End If

        Dim numero As String
        ' For price bases, condiciones gets "2", "1" or "0" from the concept's importance ("Alta",
        ' "Media" or anything else); otherwise it is empty.
        If pmt.esBasePrecios Then
            Dim importancia As String = c_actual.GetDataImportancia
            If importancia = "Alta" Then
                numero = "2"
            ElseIf importancia = "Media" Then
                numero = "1"
            Else
                numero = "0"
            End If
        Else
            numero = ""
        End If

        ' Unit price comes from the concept; quantity and amount come from the link, picked by
        ' tipo_listado like the chapter amounts.
        precio = c_actual.GetDataPrecio
        If tipo_listado = "REAL" Then

            cantidad = partida.GetDataDecimal("cant_real")
            imp_real = partida.GetDataDecimal("imp_real")
        Else

            cantidad = partida.GetDataDecimal("cant_tipo")
            imp_real = partida.GetDataDecimal("imp_tipo")
        End If


        partidaCap = pos_cap_padre & "." & pos

        ' pos is compared with the child count of capitulo_hijo, the immediate chapter. Only an
        ' item whose position equals that count is marked "last".
        If pos = pmt.Concepto(capitulo_hijo).Descomposicion.numeroHijos Then
            numero = "last"
        End If

        ' condiciones gets the number chosen above ("last", an importance digit or empty) and
        ' formula gets the notes. The ? marks bind, in order, capitulo, textocorto, textolargo, ud
        ' and formula.
        cadena_tabla = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, cantidad, precio, importe, esCap, ud, prof, id, condiciones, formula) VALUES('" & id_cap & _
        "', ?, '" & partidaCap & "', ?, ?, '" & _
                        cantidad & "', '" & precio & "', '" & imp_real & "', False, ?, " & prof & ", " & id & ", '" & numero & "', ?)"


        Dim cmd As New OleDb.OleDbCommand(cadena_tabla, informe_cnn)
        AgregarParametroTexto(cmd, capitulo_padre)
        AgregarParametroTexto(cmd, textocorto)
        AgregarParametroTexto(cmd, textolargo)
        AgregarParametroTexto(cmd, unidades)
        AgregarParametroTexto(cmd, conds)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Closes without saving anything or building the report.
    ''' </summary>
    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the stored details for the typed or chosen name; an unknown name gives an empty text,
    ''' and an empty name leaves the box unchanged.
    ''' </summary>
    Private Sub cbCliente_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCliente.TextChanged
        Dim cliente As String

        cliente = cbCliente.Text
        If cliente <> "" Then
            tbDatosCliente.Text = GetSetting("NORNEDOR", "NTCI", cbCliente.Text, "")
        End If
    End Sub

    ''' <summary>
    ''' Keeps the form hidden while UpdateDataSetPMT runs and the fields are filled, then shows it.
    ''' Saved values win over the defaults: project title, today's date (day unpadded, month two
    ''' digits, four-digit year), "A convenir", IVA 21, retention 0.
    ''' </summary>
    Private Sub frmReportNTCI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Visible = False
        UpdateDataSetPMT()

        numero_listado = 0


        tbNumeroPresupuesto.Text = pmt.GetOtrosDatos("ntci.numeroPresupuesto", pmt.titulo)
        tbFecha.Text = pmt.GetOtrosDatos("ntci.fechaPresupuesto", Now.Day & "/" & Format(Now.Month, "00") & "/" & Now.Year)
        tbFormaPago.Text = pmt.GetOtrosDatos("ntci.formaPago", "A convenir")

        Dim cliente As String = pmt.GetOtrosDatos("ntci.cliente", "")
        Dim sClientes As String = GetSetting("NORNEDOR", "NTCI", "ntci.base_clientes", "")
        ' Splitting an empty stored string gives one empty entry, so with no saved clients the
        ' combo holds a single blank item.
        Dim lClientes() As String = sClientes.Split("|"c)

        Dim i As Integer 'Combo básico
        For i = 0 To lClientes.Length - 1
            cbCliente.Items.Add(lClientes(i))
        Next

        If cliente = "" Then
            tbDatosCliente.Text = ""
            cbCliente.Text = ""
        Else
            ' Setting Text raises cbCliente_TextChanged, which loads the same details before the
            ' next line sets them again.
            cbCliente.Text = cliente
            tbDatosCliente.Text = GetSetting("NORNEDOR", "NTCI", cliente, "")
        End If

        ' Default notes, used only when the project has no saved notes.
        Dim campo_texto1 As String = "- Toda la obra está valorada según estudio proyecto de legalización." & vbNewLine & _
                                     "- El suministro de la obra no incluye en ningún caso trabajos de albañilería, apertura de zanjas o rozas, arquetas, ..." & vbNewLine & _
                                     "- Esta oferta tiene una validez de 60 días." & vbNewLine & _
                                     "- Plazo de comienzo de ejecución de obra a determinar tras firma de contrato."


        tbIC.Text = pmt.GetOtrosDatos("ntci.iva", "21")
        tbRetencion.Text = pmt.GetOtrosDatos("ntci.retencion", "0")
        tbNotas.Text = pmt.GetOtrosDatos("ntci.notas", campo_texto1)


        Me.Show()
    End Sub
    ''' <summary>Removes the shown client from the stored client list and clears its details.</summary>
    Private Sub btBorrarCliente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBorrarCliente.Click
        Dim cliente As String = cbCliente.Text
        If cliente = "" Then Exit Sub
        ' Removes the first matching entry; nothing changes in the list when the name is not in
        ' it.
        cbCliente.Items.Remove(cliente)
        Dim clientes As New List(Of String)
        For Each c As Object In cbCliente.Items
            clientes.Add(c.ToString)
        Next
        ' The remaining entries are saved again as one pipe-joined string, the same format
        ' btContinuar_Click writes.
        SaveSetting("NORNEDOR", "NTCI", "ntci.base_clientes", String.Join("|", clientes))
        ' The details are overwritten with an empty string, so the setting key remains but reads
        ' back empty.
        SaveSetting("NORNEDOR", "NTCI", cliente, "")
        cbCliente.Text = ""
        tbDatosCliente.Text = ""
    End Sub


End Class
