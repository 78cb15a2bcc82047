' Builds the auxiliary data behind the invoice reports and an HTML listing of images per chapter.
' CrearInformeBase_Factura calls CrearInformeBase first, then opens the module-level informe_cnn
' on the file at ruta_informe_base and creates the tables that carry report parameters, leaving
' that connection open for later steps. GuardarCabeceras keeps short per-user histories of two
' header texts in the NORNEDOR settings. CargarListado_Imagenes reads top-level entries through
' pmt.cnn according to tipo_seleccion, collects each entry's HTML from Listado_Imagenes_Capitulo,
' writes one page under pmt.rutaAdjuntos and opens it with Run_Explorer, setting the shared con_*
' flags on the way.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports C1.Win.C1FlexGrid

Partial Module modReports


    ''' <summary>
    ''' Has no error handling, so a failed CREATE (for example a table that already exists) raises
    ''' out of this method with informe_cnn left open.
    ''' </summary>
    Private Sub CrearInformeBase_Factura()

        'Se crea un documento base para generar los informes
        'Este informe base contiene varias tablas que se usan para pasar parámetros al informe
        CrearInformeBase()

        ' The connection is stored in informe_cnn and is not closed here, so callers can keep
        ' using it to fill these tables.
        informe_cnn = New OleDbConnection
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        Dim sql As String
        Dim com As OleDbCommand

        ' UNIQUE on codigo makes inserting the same chapter code twice fail.
        sql = "CREATE TABLE Capitulos([codigo] TEXT(30) UNIQUE, [nombre] TEXT(100), [importe] DOUBLE, " & _
               "[id] LONG)"
        com = New OleDbCommand(sql, informe_cnn)
        com.ExecuteNonQuery()

        ' Here uniqueness is on id, so one chapter code may appear in many rows; the index on
        ' capitulo serves lookups by chapter.
        sql = "CREATE TABLE PartidasCapitulos([capitulo] TEXT(30), [partida] TEXT(30), [textocorto] TEXT(100), " & _
               "[importe] DOUBLE, [id] LONG UNIQUE)"
        com = New OleDbCommand(sql, informe_cnn)
        com.ExecuteNonQuery()

        sql = "CREATE INDEX indice1 ON PartidasCapitulos(capitulo)"
        com = New OleDbCommand(sql, informe_cnn)
        com.ExecuteNonQuery()

        ' Every coefficient and label is a text column, so values arrive at the report already
        ' formatted as strings.
        sql = "CREATE TABLE Coeficientes([gg] TEXT(10), [bi] TEXT(10), [iva] TEXT(10), [hp] TEXT(10), " & _
               "[hdo] TEXT(10), [hdeo] TEXT(10), [ivah] TEXT(10), [baja] TEXT(10), [ret] TEXT(10), [ded] TEXT(50), " & _
               "[textoNP1] TEXT(100), [textoNP2] TEXT(100), [ambitoNP1] TEXT(10), [ambitoNP2] TEXT(10), [np1] TEXT(10), [np2] TEXT(10), " & _
               "[textoND1] TEXT(100), [textoND2] TEXT(100), [ambitoND1] TEXT(10), [ambitoND2] TEXT(10), [nd1] TEXT(10), [nd2] TEXT(10), " & _
               "[tGG] TEXT(100), [tBI] TEXT(100), [tBaja] TEXT(100), [tIVA] TEXT(100))"
        com = New OleDbCommand(sql, informe_cnn)
        com.ExecuteNonQuery()

        sql = "CREATE TABLE Preferencias([con_logo] LOGICAL, [con_puntos] LOGICAL)"
        com = New OleDbCommand(sql, informe_cnn)
        com.ExecuteNonQuery()

        ' Same two flags as Preferencias, kept in a separate table of identical shape.
        sql = "CREATE TABLE PreferenciasSP([con_logo] LOGICAL, [con_puntos] LOGICAL)"
        com = New OleDbCommand(sql, informe_cnn)
        com.ExecuteNonQuery()

        ' LONGTEXT (memo) holds the free-length, possibly multi-line fields; the rest are bounded
        ' TEXT columns.
        sql = "CREATE TABLE otrosDatos([datos_emisor] LONGTEXT, [cliente] TEXT(100), " & _
               "[datos_cliente] LONGTEXT, [asunto] TEXT(100), " & _
               "[numero_factura] TEXT(20), [referencia] TEXT(20), " & _
               "[notaInferior] LONGTEXT, [notaSuperior] LONGTEXT, [pie_pagina] TEXT(100), " & _
               "[tipo_obra] TEXT(255), [num_cert] TEXT(100), " & _
               "[emplazamiento] LONGTEXT, [fecha] TEXT(100), " & _
               "[total_en_letra] TEXT(255), [forma_pago] LONGTEXT)"
        com = New OleDbCommand(sql, informe_cnn)
        com.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Each header owns four settings slots (ImpCabOpc1, 1a, 1b, 1c for cab1; the 2-series for
    ''' cab2). A value already in any slot changes nothing, a new one fills the first empty slot,
    ''' and when all four are full it goes to the front while the others shift back and the oldest
    ''' is dropped.
    ''' </summary>
    Public Sub GuardarCabeceras(ByVal cab1 As String, ByVal cab2 As String)
        Dim cab1_a, cab1_b, cab1_c, cab1_d As String
        Dim cab2_a, cab2_b, cab2_c, cab2_d As String
        Dim bool As Boolean

        ' Empty headers are never recorded.
        bool = (cab1 <> "")

        If bool Then
            cab1_a = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
            cab1_b = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
            cab1_c = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
            cab1_d = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
            bool = ((cab1 = cab1_a) Or (cab1 = cab1_b) Or (cab1 = cab1_c) Or (cab1 = cab1_d))
            If bool Then
            Else
                ' While slots remain empty, a new value takes the first free one, so slot order
                ' reflects recency only after all four are in use.
                bool = (cab1_a = "")
                If bool Then
                    SaveSetting("NORNEDOR", "Variables", "ImpCabOpc1", cab1)
                Else
                    bool = (cab1_b = "")
                    If bool Then
                        SaveSetting("NORNEDOR", "Variables", "ImpCabOpc1a", cab1)
                    Else
                        bool = (cab1_c = "")
                        If bool Then
                            SaveSetting("NORNEDOR", "Variables", "ImpCabOpc1b", cab1)
                        Else
                            bool = (cab1_d = "")
                            If bool Then
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc1c", cab1)
                            Else
                                ' Worked case: slots hold A, B, C, D and cab1 is E; the writes
                                ' give 1c=C, 1b=B, 1a=A, 1=E, so D is discarded. Writing from the
                                ' back avoids overwriting a value before it is copied.
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc1c", cab1_c)
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc1b", cab1_b)
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc1a", cab1_a)
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc1", cab1)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Same procedure for the second header, using its own keys.
        bool = (cab2 <> "")

        If bool Then
            cab2_a = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
            cab2_b = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
            cab2_c = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
            cab2_d = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
            bool = ((cab2 = cab2_a) Or (cab2 = cab2_b) Or (cab2 = cab2_c) Or (cab2 = cab2_d))
            If bool Then
            Else
                bool = (cab2_a = "")
                If bool Then
                    SaveSetting("NORNEDOR", "Variables", "ImpCabOpc2", cab2)
                Else
                    bool = (cab2_b = "")
                    If bool Then
                        SaveSetting("NORNEDOR", "Variables", "ImpCabOpc2a", cab2)
                    Else
                        bool = (cab2_c = "")
                        If bool Then
                            SaveSetting("NORNEDOR", "Variables", "ImpCabOpc2b", cab2)
                        Else
                            bool = (cab2_d = "")
                            If bool Then
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc2c", cab2)
                            Else
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc2c", cab2_c)
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc2b", cab2_b)
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc2a", cab2_a)
                                SaveSetting("NORNEDOR", "Variables", "ImpCabOpc2", cab2)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the HTML image listing: one dark heading per selected entry followed by whatever
    ''' Listado_Imagenes_Capitulo returns for it, then saves the page and opens it. Any exception is
    ''' caught, the progress bar and cursor are reset, and the message goes to the log.
    ''' </summary>
    Public Sub CargarListado_Imagenes()

        Dim sql, ctsf As String
        Dim cmd As OleDbCommand
        Dim numero_orden_partida As Long
        Dim numero_orden_partida2 As Integer
        Dim texto, codigo_desc_lista As String
        Dim argumentos As String
        Dim path_informe As String
        Dim texto_final As String
        Dim i As Integer
        Dim concepto As clsConcepto
        Dim partida As clsPartida
        Dim concepto_hijo As Long
        Dim dv_capitulos As DataView
        Dim capitulo_id As Long
        Dim numero_orden_capitulo As Long
        Dim dap_capitulos As OleDbDataAdapter
        Dim ds_capitulos As DataSet
        Dim textoCorto As String


        Try

            ' If tipo_seleccion matches none of the four cases, sql stays Nothing, the Fill below
            ' throws and the Catch block handles it.
            sql = Nothing

            'Inicio barra de progreso
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' Obtener formato de las imágenes
            formato_imagenes = TInt(pmt.GetOtrosDatos("formato_imagenes", "2"))

            'Lista de partidas
            con_codigo = pmt.GetOtrosDatos("con_codigos", "SI") = "SI"
            ' Only the exact string "SI" turns a flag on; codes default to shown, the other
            ' options to hidden.
            con_textocorto = pmt.GetOtrosDatos("con_textocorto", "NO") = "SI"
            con_precios = pmt.GetOtrosDatos("con_precios", "NO") = "SI"
            con_textolargo = pmt.GetOtrosDatos("con_textolargo", "NO") = "SI"
            con_titulo = pmt.GetOtrosDatos("con_titulo_imagen", "NO") = "SI"


            ' CONTENIDO DEL INFORME
            If tipo_seleccion = "TODO" Then

                ' padre=0 picks the top-level entries, in their stored order.
                sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"

            ElseIf tipo_seleccion = "INTERVALO" Then

                ' The bounds are inclusive on posicion.
                sql = "SELECT idx FROM Descomposiciones " & _
                      "WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & "AND [posicion]<=" & capitulo_final & " " & _
                      "ORDER BY posicion"

            ElseIf tipo_seleccion = "SELECCION_CAPITULOS" Then

                ' Starting with False lets each selected row append an OR term. Rows with idx 7
                ' and 12 selected give "WHERE (False OR ([idx]=7) OR ([idx]=12)) ORDER BY
                ' posicion"; with none selected, no rows come back.
                sql = "SELECT idx FROM Descomposiciones WHERE (False"
                Dim fila As Integer
                Dim cid As Long

                ' Grid rows below index 2 and the last row are not examined.
                For fila = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    ' CLng throws on a non-numeric cell, which ends in the Catch block.
                    cid = CLng(frmGrid1.FlexGrid.GetData(fila, "idx"))

                    ' Rows need a positive idx and must be selected in the grid.
                    If cid > 0 And frmGrid1.FlexGrid.Rows(fila).Selected Then
                        sql = sql & " OR ([idx]=" & cid & ")"
                    End If
                Next

                sql = sql & ") ORDER BY posicion"

            ElseIf tipo_seleccion = "SELECCION_PARTIDAS" Then

                ' A single entry is listed, the one whose hijo is the last node of ruta_grid1, and
                ' totals are switched off for it.
                sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & CLng(GetLastNode(ruta_grid1))
                con_totales = False

            End If

            ' The markup is written with placeholder tokens: [=] for a line break, ['] for a
            ' double quote, [»] for a tab and [ ] for &nbsp;. The replacements near the end apply
            ' to the whole text, including codes and short texts taken from the data.
            texto_final = "<HTML><HEAD><TITLE>Listado de imágenes</TITLE><HEAD>[=]"
            texto_final = texto_final & "<BODY style=[']background:white[']>[=]"

            ' Entries are read from the project connection pmt.cnn, not from informe_cnn.
            cmd = New OleDbCommand(sql, pmt.cnn)
            dap_capitulos = New OleDbDataAdapter(cmd)
            ds_capitulos = New DataSet
            dap_capitulos.Fill(ds_capitulos, "Capitulos")

            dv_capitulos = New DataView(ds_capitulos.Tables("Capitulos"))

            For i = 0 To dv_capitulos.Count - 1
                capitulo_id = CLng(dv_capitulos(i)("idx"))
                ' Each row's idx gives the partida; its hijo gives the concepto that supplies the
                ' heading code and short text.
                partida = pmt.Partida(capitulo_id)
                concepto_hijo = partida.GetDataLong("hijo")
                concepto = pmt.Concepto(concepto_hijo)
                codigo_desc_lista = concepto.GetDataCodigo
                textoCorto = concepto.GetDataTextoCorto
                numero_orden_capitulo = partida.GetDataPosicion
                ' Example: posicion 3 yields 30001. The last two arguments give row i the band
                ' i*100 to (i+1)*100, so the third row (i=2) passes 200 and 300.
                numero_orden_partida = numero_orden_capitulo * 10000 + 1
                numero_orden_partida2 = 1

                texto = Listado_Imagenes_Capitulo(codigo_desc_lista, codigo_desc_lista, _
                                                  numero_orden_capitulo, _
                                                  numero_orden_partida2, 1, numero_orden_partida, _
                                                  i * 100, (i + 1) * 100)

                ' An entry whose listing comes back empty gets no heading.
                If (texto <> "") Then
                    texto_final = texto_final & "<div style=[']padding:3px;background:darkblue;color:white;width:900px;text-indent:10px;[']>"
                    texto_final = texto_final & "<span style=[']font-family:tahoma;font-size:18px;font-weight:bold[']>[=]"
                    texto_final = texto_final & codigo_desc_lista & " " & textoCorto & "</span></div><BR><BR>[=]"
                    texto_final = texto_final & texto
                End If

                ' Lets the window repaint during long listings.
                Application.DoEvents()
            Next

            ' The progress value is computed from capitulo_inicial and capitulo_final whatever
            ' tipo_seleccion was.
            frmMain.AsignarPorcentajeProgreso(capitulo_final - capitulo_inicial + 1)
            frmMain.txtInfo.Text = ""
            Application.DoEvents()

            texto_final = texto_final & "</BODY></HTML>"
            texto_final = texto_final.Replace("[»]", vbTab).Replace("[']", Chr(34)).Replace("[=]", vbNewLine)
            texto_final = texto_final.Replace("[ ]", "&nbsp;")
            If Not ExisteCarpeta(pmt.rutaAdjuntos) Then CrearCarpeta(pmt.rutaAdjuntos)
            path_informe = pmt.rutaAdjuntos & "\listado_imagenes.html"
            ' Opening with FileMode.Create empties or creates the file; it is then reopened for
            ' writing.
            Dim fs As FileStream = New FileStream(path_informe, FileMode.Create, FileAccess.Write)
            fs.Close()
            fs = New System.IO.FileStream(path_informe, FileMode.Open, FileAccess.Write)
            ' Code page 1252 is the Windows ANSI code page. The page declares no charset, so
            ' accented text displays correctly only if the browser assumes the same code page.
            Dim sw As StreamWriter = New StreamWriter(fs, System.Text.Encoding.GetEncoding(1252))

            ' Grabar documento HTML
            sw.Write(texto_final)
            ' Closing the writer also closes fs, so the later fs.Close does nothing more.
            sw.Close()
            fs.Close()

            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            Application.DoEvents()
            ctsf = ""
            argumentos = ""
            ' Opens the saved page with empty extra arguments.
            Run_Explorer(path_informe, ctsf, argumentos)


        Catch ex As Exception

            ' Restores the UI before the message so the wait cursor is not left behind.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_Imagenes: " & ex.Message)

        End Try


    End Sub

End Module
