' Builds the certification report for the current budget. It reads the print options, starts the
' report's working tables with CrearInformeBase_Mediciones, and writes one Capitulos row per
' selected top-level item with its certified amount and its percentage of the real amount. It then
' expands each chapter's items through CargarPartidasListado_Certificaciones. Chapters that end up
' without items are removed, and the last remaining one is flagged. Finally it writes the
' preference rows, loads every report table into informe_ds and opens the compact or detailed
' preview. The option flags, informe_cnn and informe_ds are module-level state shared with those
' helpers.
Imports System.Diagnostics.Process
Imports System.Globalization.CultureInfo
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Linq
Imports System.Xml.Serialization

Partial Module modReports

    '*******************************************************************************************
    Public Sub CargarListado_Certificaciones()
        ' Any exception restores the progress bar and cursor, shows a generic message and logs the
        ' text, so no partial preview is opened.
        Try
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' TLeft cuts each header to at most 100 characters. The third header falls back to the
            ' budget title when no NombreCabecera is stored.
            Dim cab1 As String = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            Dim cab2 As String = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            Dim fecha As String = pmt.GetOtrosDatos("fecha", "")
            ' CInt throws on a non-numeric stored page number, which sends control straight to the
            ' Catch block.
            Dim pagina As Integer = CInt(pmt.GetOtrosDatos("pagina", "1"))

            ' The "#Null#" marker stands for no name, so the budget name row gets an empty string
            ' instead of the marker text.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If

            titulo = pmt.GetOtrosDatos("tituloCert", "")
            ' Options are stored as "SI"/"NO" text, and any value other than exactly "SI" counts
            ' as off.
            formato_compacto = (pmt.GetOtrosDatos("formato_compacto", "NO") = "SI")
            con_textos = (pmt.GetOtrosDatos("con_textolargo", "NO") = "SI")
            con_precios = (pmt.GetOtrosDatos("con_precios", "NO") = "SI")
            con_lineas = (pmt.GetOtrosDatos("con_lineas", "NO") = "SI")
            con_porcentajes = (pmt.GetOtrosDatos("con_porcentajes", "NO") = "SI")
            con_cantidades = (pmt.GetOtrosDatos("con_cantidades", "NO") = "SI")
            indices_por_codigo = (pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI")
            con_nulos = (pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI")
            ' Unlike the neighbouring options, this one comes from the application's registry
            ' settings and not from the budget, so it applies to every budget.
            solo_ultima_certificacion = (GetSetting("NORNEDOR", "Variables", "mostrar_ultima_cert", "NO") = "SI")
            con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")
            filtro_cc = (pmt.GetOtrosDatos("filtro_columnas_control", "NO") = "SI")

            ' Called before any write to informe_cnn, because every INSERT below targets that
            ' connection.
            CrearInformeBase_Mediciones()

            ' The logo path is chosen in order: the global setting when imgLogoAll is "SI",
            ' otherwise the budget's own path. If that file is missing, the attachments folder
            ' "\0\" plus the stored file name is tried. When nothing exists, the temporary
            ' logo.jpg is deleted so no earlier logo is left behind.
            If con_logo Then
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If
                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = pmt.rutaAdjuntos + "\0\" + pmt.GetOtrosDatos("nombreImagenLogo", "")
                End If
                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = ""
                    EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
                Else
                    CopiarArchivo(ruta_logo, "C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
                End If
            Else
                ruta_logo = ""
                EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
            End If

            ' The page number is concatenated directly, since it is already an Integer and holds
            ' only digits. The text values go through positional "?" parameters, so the
            ' AddWithValue calls must stay in the same order as the placeholders.
            Dim str As String = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo) VALUES(2, ?, ?, ?, ?, " + CStr(pagina) + ", ?)"
            Dim cmdwrt As OleDb.OleDbCommand = New OleDb.OleDbCommand(str, informe_cnn)
            cmdwrt.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
            cmdwrt.Parameters.AddWithValue("@cab1", If(cab1, ""))
            cmdwrt.Parameters.AddWithValue("@cab2", If(cab2, ""))
            cmdwrt.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmdwrt.Parameters.AddWithValue("@titulo", If(titulo, ""))
            cmdwrt.ExecuteNonQuery()

            ' Totals stay on for every mode except SELECCION_PARTIDAS, which switches them off
            ' below.
            con_totales = True

            If tipo_seleccion = "TODO" Then
                str = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ElseIf tipo_seleccion = "INTERVALO" Then
                str = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" + CStr(capitulo_inicial) + "AND [posicion]<=" + CStr(capitulo_final) + " ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_CAPITULOS" Then
                Dim i As Integer
                Dim idx As Long
                ' Starting with "(False" lets each selected row add an OR term while an empty
                ' selection still gives valid SQL with no rows. For example, selected idx 7 and 12
                ' give "WHERE (False OR ([idx]=7) OR ([idx]=12)) ORDER BY posicion".
                str = "SELECT idx FROM Descomposiciones WHERE (False"
                ' The loop skips the first two grid rows and the last one, and only rows with a
                ' positive idx are taken.
                For i = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    idx = CLng(frmGrid1.FlexGrid.GetData(i, "idx"))
                    If idx > 0 And frmGrid1.FlexGrid.Rows(i).Selected Then
                        str += " OR ([idx]=" + CStr(idx) + ")"
                    End If
                Next
                str += ") ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_PARTIDAS" Then
                Dim id_padre As Long
                id_padre = GetLastNode(ruta_grid1)
                ' This mode lists just the row whose hijo is the last node of the grid path.
                str = "SELECT idx FROM Descomposiciones WHERE [hijo]=" + CStr(id_padre)
                con_totales = False
            End If

            Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(str, pmt.cnn)

            Dim adapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(cmd)
            Dim ds As DataSet = New DataSet()

            adapter.Fill(ds, "Capitulos")
            Dim row As DataRow
            Dim dv As DataView
            dv = New DataView(ds.Tables("Capitulos"))

            Dim p As Integer
            Dim pt As clsPartida
            Dim pdid As Long
            Dim cdid As Long
            Dim cod, name As String
            Dim c As clsConcepto
            Dim imp As String
            Dim simp, cert As Decimal
            Dim orden As Long

            ' Each selected row is resolved to its partida and then to the child concept, which
            ' supplies the code and short text.
            For p = 0 To dv.Count - 1
                pdid = CLng(dv(p).Item("idx"))
                pt = pmt.Partida(pdid)
                cdid = pt.GetDataLong("hijo")
                c = pmt.Concepto(cdid)
                cod = c.GetDataCodigo
                name = c.GetDataTextoCorto

                ' With the control-column filter on, the sums cover only the filtered lines of the
                ' decomposition. A concept that fails the filter gets zero in both amounts. With
                ' solo_ultima_certificacion on, the certified amount comes from the partida's last
                ' certification on either path.
                If filtro_cc Then
                    If c.Descomposicion.CumpleFiltro Then
                        simp = c.Descomposicion.CalcularSumaFiltro("imp_real")
                        If solo_ultima_certificacion Then
                            cert = pt.GetDataImporteUC
                        Else
                            cert = c.Descomposicion.CalcularSumaFiltro("imp_cert")
                        End If
                    Else
                        simp = 0
                        cert = 0
                    End If

                    orden = pt.GetDataPosicion

                    ' Empty when there is no real amount, which also avoids dividing by zero, and
                    ' "0%" when nothing is certified. For example, cert 2500 and simp 10000 give
                    ' RoundDec(25, 0) = "25%".
                    If simp = 0 Then
                        imp = ""
                    ElseIf cert = 0 Then
                        imp = "0%"
                    Else
                        imp = CStr(RoundDec(100 * (cert / simp), 0)) + "%"
                    End If

                    ' The id column receives the item's posicion, which later orders the chapters
                    ' and is used as their number. esUltimo starts False and is set afterwards on
                    ' a single row.
                    str = "INSERT INTO Capitulos(codigo, nombre, importe, id, esUltimo, formula) VALUES(?, ?, ?, " + CStr(orden) + ", False, ?)"
                    cmdwrt = New OleDb.OleDbCommand(str, informe_cnn)
                    cmdwrt.Parameters.AddWithValue("@codigo", If(cod, ""))
                    cmdwrt.Parameters.AddWithValue("@nombre", If(name, ""))
                    cmdwrt.Parameters.AddWithValue("@importe", CStr(cert))
                    cmdwrt.Parameters.AddWithValue("@formula", imp)
                    cmdwrt.ExecuteNonQuery()
                Else
                    simp = pt.GetDataDecimal("imp_real")
                    If solo_ultima_certificacion Then
                        cert = pt.GetDataImporteUC
                    Else
                        cert = pt.GetDataDecimal("imp_cert")
                    End If
                    orden = pt.GetDataPosicion

                    If simp = 0 Then
                        imp = ""
                    ElseIf cert = 0 Then
                        imp = "0%"
                    Else
                        imp = CStr(RoundDec(100 * (cert / simp), 0)) + "%"
                    End If

                    str = "INSERT INTO Capitulos(codigo, nombre, importe, id, esUltimo, formula) VALUES(?, ?, ?, " + CStr(orden) + ", False, ?)"
                    cmdwrt = New OleDb.OleDbCommand(str, informe_cnn)
                    cmdwrt.Parameters.AddWithValue("@codigo", If(cod, ""))
                    cmdwrt.Parameters.AddWithValue("@nombre", If(name, ""))
                    cmdwrt.Parameters.AddWithValue("@importe", CStr(cert))
                    cmdwrt.Parameters.AddWithValue("@formula", imp)
                    cmdwrt.ExecuteNonQuery()
                End If
            Next p

            ' The chapters just written are read back in position order, so items are loaded
            ' chapter by chapter.
            str = "SELECT * FROM Capitulos ORDER BY id"
            cmd = New OleDb.OleDbCommand(str, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(cmd)
            ds = New DataSet()

            adapter.Fill(ds, "Capitulos")
            dv = New DataView(ds.Tables("Capitulos"))

            Dim num, indice As Long
            Dim cod_capitulo As String
            Dim importe_capitulo As Decimal
            Dim linea, nivel As Integer

            ' The bar gets 100 units per chapter, and each chapter's helper call receives its own
            ' slice p*100 to (p+1)*100.
            frmMain.IniciarBarraProgreso(dv.Count * 100)
            For p = 0 To dv.Count - 1
                frmMain.AsignarPorcentajeProgreso(p * 100)
                num = TLng(dv(p).Item("id").ToString)
                ' Line indices are numbered within a block per chapter. For example, chapter
                ' position 3 starts at 30001, with line and level counters reset to 1.
                indice = num * 10000 + 1
                linea = 1
                nivel = 1
                cod_capitulo = dv(p).Item("codigo").ToString
                importe_capitulo = TDec(dv(p).Item("importe").ToString)
                ' Chapters whose certified amount is zero are skipped unless null concepts were
                ' requested.
                If con_nulos Or Not importe_capitulo = 0 Then
                    CargarPartidasListado_Certificaciones(cod_capitulo, cod_capitulo, num, linea, nivel, indice, (p * 100), (p + 1) * 100)
                End If
                ' Lets the window repaint the progress bar and stay responsive during long loads.
                System.Windows.Forms.Application.DoEvents()
            Next p
            frmMain.AsignarPorcentajeProgreso(dv.Count * 100)

            frmMain.txtInfo.Text = ""

            ' Removes chapters that received no row in PartidasCapitulos, such as the skipped zero
            ' chapters, so the report only shows chapters with content.
            str = "DELETE * FROM Capitulos WHERE NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos)"
            cmdwrt = New OleDb.OleDbCommand(str, informe_cnn)
            cmdwrt.ExecuteNonQuery()

            ' actualizacion del ultimo capítulo
            str = "SELECT * FROM Capitulos ORDER BY id DESC"
            ' Descending id order puts the last chapter at Rows(0). The command builder supplies
            ' the update command that adapter.Update needs to save the esUltimo flag.
            cmd = New OleDb.OleDbCommand(str, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(cmd)
            Dim commandBuilder As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(adapter)
            ds = New DataSet()
            adapter.Fill(ds, "Capitulos")

            If ds.Tables("Capitulos").Rows.Count > 0 Then
                row = ds.Tables("Capitulos").Rows(0)
                row("esUltimo") = True
                adapter.Update(ds, "Capitulos")
            End If

            ' CStr of a Boolean writes True or False literally into the SQL. The two preference
            ' rows differ only in con_numero_pagina, which is True here and False in
            ' PreferenciasSP.
            str = "INSERT INTO Preferencias(con_codigos, con_textolargo, con_precios, con_lineas, con_cantidad, con_porcentajes, con_logo, con_numero_pagina, con_totales) VALUES(True, " + CStr(con_textos) + ", " + CStr(con_precios) + ", " + CStr(con_lineas) + ", " + CStr(con_cantidades) + ", " + CStr(con_porcentajes) + ", " + CStr(con_logo) + ", True, " + CStr(con_totales) + ")"
            cmdwrt = New OleDb.OleDbCommand(str, informe_cnn)
            cmdwrt.ExecuteNonQuery()

            str = "INSERT INTO PreferenciasSP(con_codigos, con_textolargo, con_precios, con_lineas, con_cantidad, con_porcentajes, con_logo, con_numero_pagina, con_totales) VALUES(True, " + CStr(con_textos) + ", " + CStr(con_precios) + ", " + CStr(con_lineas) + ", " + CStr(con_cantidades) + ", " + CStr(con_porcentajes) + ", " + CStr(con_logo) + ", False, " + CStr(con_totales) + ")"
            cmdwrt = New OleDb.OleDbCommand(str, informe_cnn)
            cmdwrt.ExecuteNonQuery()

            ' A fresh DataSet is filled with the six report tables under the names the preview
            ' uses.
            informe_ds = New DataSet()
            informe_ds.Tables.Clear()

            str = "SELECT * FROM Capitulos"
            cmd = New OleDb.OleDbCommand(str, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(cmd)
            adapter.Fill(informe_ds, "Capitulos")

            str = "SELECT * FROM LineasMedicion"
            cmd = New OleDb.OleDbCommand(str, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(cmd)
            adapter.Fill(informe_ds, "LineasMedicion")

            str = "SELECT * FROM otrosDatos"
            cmd = New OleDb.OleDbCommand(str, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(cmd)
            adapter.Fill(informe_ds, "otrosDatos")

            str = "SELECT * FROM PartidasCapitulos"
            cmd = New OleDb.OleDbCommand(str, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(cmd)
            adapter.Fill(informe_ds, "PartidasCapitulos")

            str = "SELECT * FROM Preferencias"
            cmd = New OleDb.OleDbCommand(str, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(cmd)
            adapter.Fill(informe_ds, "Preferencias")

            str = "SELECT * FROM PreferenciasSP"
            cmd = New OleDb.OleDbCommand(str, informe_cnn)
            adapter = New OleDb.OleDbDataAdapter(cmd)
            adapter.Fill(informe_ds, "PreferenciasSP")

            frmMain.DesactivarBarraProgreso()

            ' "CC" selects the compact layout and "CD" the detailed one.
            If formato_compacto Then
                CargarVistaPrevia("CC")
            Else
                CargarVistaPrevia("CD")
            End If
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_Certificaciones: " + ex.Message)
        End Try
    End Sub
End Module
