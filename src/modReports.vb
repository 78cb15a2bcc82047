' Builds the data behind a measurements report and then opens it. CargarListado_Mediciones reads
' print options from the budget's stored settings (pmt.GetOtrosDatos) and colours from the
' registry. It fills the report tables through the shared informe_cnn connection, writing one
' Capitulos row per chosen chapter, and hands each chapter to CargarPartidasListado_Mediciones for
' its items. It then copies the tables into informe_ds, writes them as XML beside
' ruta_informe_base and calls CargarVistaPrevia with a layout code. That call comes last because
' CargarVistaPrevia first closes informe_cnn, so all report reads and writes must be done before
' it runs.
Imports C1.Win.C1FlexGrid
Imports System.Xml
Imports System.Drawing.Text
Imports ADOX
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine

Partial Module modReports

    ''' <summary>
    ''' Replaced with a new DataSet on every listing run and filled with the six report tables just
    ''' before the XML copy is written, so it only holds the last run's data.
    ''' </summary>
    Public informe_ds As DataSet

    Private informe_cat As New ADOX.Catalog
    ''' <summary>
    ''' Shared by every INSERT, SELECT and DELETE on the report tables in this module;
    ''' CargarVistaPrevia closes it, so it must be open again before the next run writes to it.
    ''' </summary>
    Private informe_cnn As New OleDb.OleDbConnection

    Private con_nulos, con_cantidades, con_textos, con_precios, con_lineas As Boolean
    Private con_porcentajes, con_importes, con_fechas As Boolean
    Private con_hitos, con_certificados, con_observaciones, con_adjuntos As Boolean
    Private con_titulo, con_orden, con_codigo As Boolean
    Private con_textocorto, con_textolargo, con_lineasD, con_lineasM, con_lineasC As Boolean
    Private con_capitulos, con_subcapitulos, con_logo, con_imagen, con_incidencias As Boolean
    Private con_total_en_letra, con_totales As Boolean
    Private con_memoria, con_nota_inferior As Boolean
    Private filtro_cc As Boolean, solo_ultima_certificacion As Boolean
    Private formato_compacto As Boolean
    Private add_gg_bi As Boolean
    Private formato_imagenes As Integer
    Private indices_por_codigo As Boolean

    Private cabecera1, cabecera2, cabecera3, fecha As String
    Private numero_pagina As Integer
    Private nombre_presupuesto, nota_inferior As String, nota_superior As String
    Private titulo As String
    Private pieIzqTop, pieIzqBot As String, pieCenTop As String, pieCenBot As String
    Private pieDerTop, pieDerBot As String
    Private capitulos_seleccionados As String
    Private partidas_introducidas, auxiliares_introducidos, descompuestos_introducidos As String
    Private fecha_final_anterior As Date

    Private rutaB, rutaC As String
    Private pmtB, pmtC As clsPMTv8
    Private tipoA, tipoB, tipoC As String
    Private partidas_seleccionadas As String


#Region "Selecciones de datos (para impresión)"

    ''' <summary>
    ''' Closes informe_cnn before anything else, so callers must finish their report work first.
    ''' Code "PT" goes to the Excel export and returns without showing the viewer; other codes are
    ''' stored in codigo_listado and the viewer form is shown.
    ''' </summary>
    Public Sub CargarVistaPrevia(ByVal codigo As String)
        informe_cnn.Close()
        codigo_listado = codigo
        If codigo_listado = "PT" Then
            ExportarExcelPT()
            Exit Sub
        End If

        Try
            ' Any exception from showing the viewer is discarded and the frmInstall_CR form is
            ' shown in its place.
            frmReportViewer.Show()
        Catch ex As Exception
            frmInstall_CR.Show()
        End Try
    End Sub


    ''' <summary>
    ''' Builds and shows the measurements listing. comparativa_ofertas picks layout code "CO" over
    ''' "MC" when the compact format is on, and is copied into add_gg_bi. Any exception resets the
    ''' progress bar and cursor, shows a message and is logged, and rows already written to the
    ''' report tables stay in place.
    ''' </summary>
    Public Sub CargarListado_Mediciones(ByVal comparativa_ofertas As Boolean)
        Dim cmd As OleDbCommand
        Dim cod_tmp As String
        Dim colorR1, colorG1, colorB1, colorR2, colorG2, colorB2 As Integer
        Dim colorR3, colorG3, colorB3, colorR4, colorG4, colorB4 As Integer
        Dim concepto As clsConcepto
        Dim fila As DataRow
        Dim vista As DataView
        Dim i As Integer
        Dim fila_pri, hijoN, idEstructuraPartida As Long
        Dim importe As Decimal
        Dim posicion As Integer
        Dim nota As String
        Dim partida As clsPartida
        Dim nro_capitulo As Long
        Dim sql As String
        Dim nro_orden As Integer
        Dim nombreHijo As String
        Dim cmdBuilder As OleDbCommandBuilder
        Dim da As OleDbDataAdapter
        Dim ds As DataSet

        Try
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' Each GetOtrosDatos call returns the stored option or the given default; the third
            ' header falls back to the budget title when no NombreCabecera is stored.
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha", "")
            ' The stored text is converted to Integer on assignment, so a non-numeric value throws
            ' and ends up in the outer Catch.
            numero_pagina = pmt.GetOtrosDatos("pagina", "1")

            ' A stored "#Null#" marker means no budget name, so the report gets an empty name
            ' instead of the marker text.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If

            nota = pmt.GetOtrosDatos("nota_inferior0", "")

            ' Each flag is True only when the stored text is exactly "SI"; any other value,
            ' lowercase "si" included, turns the option off.
            formato_compacto = pmt.GetOtrosDatos("formato_compacto", "NO") = "SI"
            con_textos = pmt.GetOtrosDatos("con_textolargo", "SI") = "SI"
            con_precios = pmt.GetOtrosDatos("con_precios", "SI") = "SI"
            con_lineas = pmt.GetOtrosDatos("con_lineas", "NO") = "SI"
            con_codigo = pmt.GetOtrosDatos("con_codigos", "NO") = "SI"
            con_observaciones = pmt.GetOtrosDatos("con_observaciones", "NO") = "SI"
            indices_por_codigo = pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI"
            con_nulos = pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI"
            con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")
            add_gg_bi = comparativa_ofertas

            ' Colour components come from the registry with per-colour defaults, for example
            ' colour 2 defaults to 0,0,128 and colour 4 to 255,128,64; they are later written into
            ' the Preferencias rows.
            colorR1 = GetSetting("NORNEDOR", "CfgImp", "red1", 255)
            colorG1 = GetSetting("NORNEDOR", "CfgImp", "green1", 255)
            colorB1 = GetSetting("NORNEDOR", "CfgImp", "blue1", 255)
            colorR2 = GetSetting("NORNEDOR", "CfgImp", "red2", 0)
            colorG2 = GetSetting("NORNEDOR", "CfgImp", "green2", 0)
            colorB2 = GetSetting("NORNEDOR", "CfgImp", "blue2", 128)
            colorR3 = GetSetting("NORNEDOR", "CfgImp", "red3", 0)
            colorG3 = GetSetting("NORNEDOR", "CfgImp", "green3", 0)
            colorB3 = GetSetting("NORNEDOR", "CfgImp", "blue3", 0)
            colorR4 = GetSetting("NORNEDOR", "CfgImp", "red4", 255)
            colorG4 = GetSetting("NORNEDOR", "CfgImp", "green4", 128)
            colorB4 = GetSetting("NORNEDOR", "CfgImp", "blue4", 64)

            filtro_cc = pmt.GetOtrosDatos("filtro_columnas_control", "NO") = "SI"
            ' Runs after filtro_cc is read and before the first INSERT on informe_cnn below.
            CrearInformeBase_Mediciones()

            ' Logo lookup order: the global registry image when imgLogoAll is "SI", otherwise the
            ' budget's own imagenLogo. If that file is missing, the attachments subfolder "0" with
            ' nombreImagenLogo is tried. When nothing exists, the temp logo copy is deleted so an
            ' earlier logo is not printed; otherwise the file is copied over it.
            If con_logo Then
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")

                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If
                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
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

            'Insertar otrosDatos: 
            sql = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, " & _
                            "cab1, cab2, fecha, pagina, titulo, nota" & _
                            ") VALUES(0, ?, ?, ?, ?, " & _
                            numero_pagina & ", '', ?)"
            ' OleDb binds "?" placeholders by position, not by name, so the AddWithValue calls
            ' must keep the order name, cab1, cab2, fecha, nota. If(x, "") turns a Nothing value
            ' into an empty string.
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            cmd.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
            cmd.Parameters.AddWithValue("@cab1", If(cabecera1, ""))
            cmd.Parameters.AddWithValue("@cab2", If(cabecera2, ""))
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@nota", If(nota, ""))
            cmd.ExecuteNonQuery()

            ' Totals stay on for every selection mode except SELECCION_PARTIDAS.
            con_totales = True

            If tipo_seleccion = "TODO" Then

                ' padre=0 picks the top-level chapters in the order of their position.
                sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ElseIf tipo_seleccion = "INTERVALO" Then
                ' Both bounds are inclusive: capitulo_inicial 2 and capitulo_final 4 select
                ' positions 2, 3 and 4.
                sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & " AND [posicion]<=" _
                                            & capitulo_final & " ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_CAPITULOS" Then
                ' The condition starts with False so that each selected chapter can be appended as
                ' " OR ..." in the same way; with no selection the query returns no rows and the
                ' report has no chapters.
                sql = "SELECT idx FROM Descomposiciones WHERE (False"
                ' Grid rows from 2 to Count-2 are scanned, skipping the first two rows and the
                ' last one, and only selected rows with a positive idx are added.
                For i = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    idEstructuraPartida = frmGrid1.FlexGrid.GetData(i, "idx")
                    If (idEstructuraPartida > 0 And frmGrid1.FlexGrid.Rows(i).Selected) Then
                        sql = sql & " OR ([idx]=" & idEstructuraPartida & ")"
                    End If
                Next
                sql = sql & ") ORDER BY posicion"

            ElseIf tipo_seleccion = "SELECCION_PARTIDAS" Then
                ' Only the single structure row whose hijo is the last node of the current grid
                ' path is listed.
                sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & CLng(GetLastNode(ruta_grid1))
                con_totales = False
            End If

            ' The root selection runs on the budget's own connection pmt.cnn; the rows found are
            ' written to the report database.
            cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            ds = New DataSet()
            da.Fill(ds, "Capitulos")
            vista = New DataView(ds.Tables("Capitulos"))

            For posicion = 0 To vista.Count - 1
                idEstructuraPartida = vista(posicion).Item("idx")
                partida = pmt.Partida(idEstructuraPartida)
                hijoN = partida.GetDataLong("hijo")
                concepto = pmt.Concepto(hijoN)
                cod_tmp = concepto.GetDataCodigo
                nombreHijo = concepto.GetDataTextoCorto

                ' With the column filter on, chapters that fail CumpleFiltro are left out, and the
                ' amount is the filtered sum of the real or type column. Without the filter, the
                ' chapter's stored amount is used directly.
                If filtro_cc Then
                    If concepto.Descomposicion.CumpleFiltro Then
                        If tipo_listado = "REAL" Then
                            importe = concepto.Descomposicion.CalcularSumaFiltro("imp_real")
                        Else
                            importe = concepto.Descomposicion.CalcularSumaFiltro("imp_tipo")
                        End If
                        nro_capitulo = partida.GetDataPosicion
                        ' The chapter position is written as id, and later orders the chapters and
                        ' sets their row numbering. esUltimo starts False for every chapter and is
                        ' set once all chapters are known.
                        sql = "INSERT INTO Capitulos(codigo, nombre, importe, id, esUltimo, formula) VALUES(?, ?, ?, " & _
                                    nro_capitulo & ", False, '')"
                        cmd = New OleDb.OleDbCommand(sql, informe_cnn)
                        cmd.Parameters.AddWithValue("@codigo", If(cod_tmp, ""))
                        cmd.Parameters.AddWithValue("@nombre", If(nombreHijo, ""))
                        ' The amount is stored as text and read back with TDec when the chapters
                        ' are reloaded below.
                        cmd.Parameters.AddWithValue("@importe", CStr(importe))
                        cmd.ExecuteNonQuery()
                    End If
                Else
                    If tipo_listado = "REAL" Then
                        importe = partida.GetDataDecimal("imp_real")
                    Else
                        importe = partida.GetDataDecimal("imp_tipo")
                    End If
                    nro_capitulo = partida.GetDataPosicion
                    sql = "INSERT INTO Capitulos(codigo, nombre, importe, id, esUltimo, formula) VALUES(?, ?, ?, " & _
                                nro_capitulo & ", False, '')"
                    cmd = New OleDb.OleDbCommand(sql, informe_cnn)
                    cmd.Parameters.AddWithValue("@codigo", If(cod_tmp, ""))
                    cmd.Parameters.AddWithValue("@nombre", If(nombreHijo, ""))
                    cmd.Parameters.AddWithValue("@importe", CStr(importe))
                    cmd.ExecuteNonQuery()
                End If
            Next

            frmMain.DesactivarBarraProgreso()

            'Cargar posiciones de capítulos:
            sql = "SELECT * FROM Capitulos ORDER BY id"

            ' Chapters are reloaded from the report table so that the per-chapter pass follows id,
            ' the chapter position.
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)

            da = New OleDb.OleDbDataAdapter(cmd)
            ds = New DataSet
            da.Fill(ds, "Capitulos")
            vista = New DataView(ds.Tables("Capitulos"))

            ' The progress scale gives 100 units to each chapter: with 3 chapters the maximum is
            ' 300 and the second chapter reports between 100 and 200.
            frmMain.IniciarBarraProgreso(vista.Count * 100)

            For posicion = 0 To vista.Count - 1
                frmMain.AsignarPorcentajeProgreso(posicion * 100)
                nro_capitulo = TLng(vista(posicion).Item("id").ToString)
                ' Row numbering starts at position × 10000 + 1; a chapter at position 3 starts at
                ' 30001.
                fila_pri = nro_capitulo * 10000 + 1
                nro_orden = 1
                cod_tmp = vista(posicion).Item("codigo").ToString
                importe = TDec(vista(posicion).Item("importe").ToString)
                ' Zero-amount chapters are skipped unless null concepts are requested or the
                ' budget is a price base.
                If (con_nulos Or pmt.esBasePrecios Or importe <> 0) Then

                    CargarPartidasListado_Mediciones(cod_tmp, cod_tmp, nro_capitulo, nro_orden, 1, fila_pri, posicion * 100, (posicion + 1) * 100)

                End If
                ' Lets the form repaint and update the progress bar between chapters.
                My.Application.DoEvents()
            Next

            frmMain.AsignarPorcentajeProgreso(vista.Count * 100)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            'Eliminar capítulos vacíos:
            sql = "DELETE * FROM Capitulos WHERE NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos)"
            ' Removes every chapter whose code never appears as capitulo in PartidasCapitulos,
            ' including the zero-amount chapters skipped above.
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            'Marcar el último capítulo:
            sql = "SELECT * FROM Capitulos ORDER BY id DESC"
            ' Descending order puts the highest id in row 0. The command builder derives the
            ' UPDATE statement that da.Update uses to save the esUltimo flag.
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(cmd)
            cmdBuilder = New OleDbCommandBuilder(da)
            ds = New DataSet
            da.Fill(ds, "Capitulos")
            ' With no chapters left, no row is marked.
            If ds.Tables("Capitulos").Rows.Count > 0 Then
                fila = ds.Tables("Capitulos").Rows(0)
                fila.Item("esUltimo") = True
                da.Update(ds, "Capitulos")
            End If

            'Cargar valores en preferencias: 
            sql = "INSERT INTO Preferencias(con_codigos, con_textolargo, con_precios," & _
                                    " con_lineas, con_cantidad, con_porcentajes, con_logo," & _
                                    " con_numero_pagina, con_totales, colorR1, colorG1, colorB1," & _
                                    "colorR2, colorG2, colorB2, colorR3, colorG3, colorB3," & _
                                    " colorR4, colorG4, colorB4" & _
                                    ") VALUES(" & _
                                    con_codigo & ", " & _
                                    con_textos & ", " & _
                                    con_precios & ", " & _
                                    con_lineas & ", " & _
                                    "False, " & _
                                    "False, " & _
                                    con_logo & ", " & _
                                    "True, " & _
                                    con_totales & ", " & _
                                    colorR1 & ", " & _
                                    colorG1 & ", " & _
                                    colorB1 & ", " & _
                                    colorR2 & ", " & _
                                    colorG2 & ", " & _
                                    colorB2 & ", " & _
                                    colorR3 & ", " & _
                                    colorG3 & ", " & _
                                    colorB3 & ", " & _
                                    colorR4 & ", " & _
                                    colorG4 & ", " & _
                                    colorB4 & _
                                    ")"
            ' Booleans are joined into the SQL as True/False text. Quantities and percentages are
            ' always off here, and page numbering is on; the PreferenciasSP row below differs only
            ' by page numbering off.
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            sql = "INSERT INTO PreferenciasSP(con_codigos, con_textolargo, con_precios," & _
                                    " con_lineas, con_cantidad, con_porcentajes, con_logo," & _
                                    " con_numero_pagina, con_totales, colorR1, colorG1, colorB1," & _
                                    "colorR2, colorG2, colorB2, colorR3, colorG3, colorB3," & _
                                    " colorR4, colorG4, colorB4" & _
                                    ") VALUES(" & _
                                    con_codigo & ", " & _
                                    con_textos & ", " & _
                                    con_precios & ", " & _
                                    con_lineas & ", " & _
                                    "False, " & _
                                    "False, " & _
                                    con_logo & ", " & _
                                    "False, " & _
                                    con_totales & ", " & _
                                    colorR1 & ", " & _
                                    colorG1 & ", " & _
                                    colorB1 & ", " & _
                                    colorR2 & ", " & _
                                    colorG2 & ", " & _
                                    colorB2 & ", " & _
                                    colorR3 & ", " & _
                                    colorG3 & ", " & _
                                    colorB3 & ", " & _
                                    colorR4 & ", " & _
                                    colorG4 & ", " & _
                                    colorB4 & _
                                    ")"
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            cmd.ExecuteNonQuery()

            ' The tables are loaded under their own names, so the report data holds Capitulos,
            ' LineasMedicion, otrosDatos, PartidasCapitulos, Preferencias and PreferenciasSP.
            informe_ds = New DataSet
            informe_ds.Tables.Clear()

            sql = "SELECT * FROM Capitulos"
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "Capitulos")

            sql = "SELECT * FROM LineasMedicion"
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "LineasMedicion")

            sql = "SELECT * FROM otrosDatos"
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "otrosDatos")

            sql = "SELECT * FROM PartidasCapitulos"
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "PartidasCapitulos")

            sql = "SELECT * FROM Preferencias"
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "Preferencias")

            sql = "SELECT * FROM PreferenciasSP"
            cmd = New OleDb.OleDbCommand(sql, informe_cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            da.Fill(informe_ds, "PreferenciasSP")

            ' WriteSchema stores the column types together with the rows in the XML file.
            informe_ds.WriteXml(ruta_informe_base & ".xml", XmlWriteMode.WriteSchema)

            frmMain.DesactivarBarraProgreso()

            ' The layout code is chosen last: compact with offer comparison gives "CO", compact
            ' alone gives "MC", and the detailed format gives "MD".
            If formato_compacto Then
                If comparativa_ofertas Then
                    CargarVistaPrevia("CO")
                Else
                    CargarVistaPrevia("MC")
                End If
            Else
                CargarVistaPrevia("MD")
            End If

            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_Mediciones: " & ex.Message)

        End Try
    End Sub

#End Region

End Module
