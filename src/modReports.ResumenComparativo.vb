' Builds the comparative summary report. It gathers settings from pmt and the NORNEDOR registry
' section, has CrearInformeBase_ResumenComparativo create a Jet database and open informe_cnn, and
' writes header, coefficient, signature and chapter rows through that connection. It then copies
' every table into informe_ds and opens the preview with CargarVistaPrevia("RP"). The helper must
' run before any INSERT, since every command uses the informe_cnn it opens. State passes between
' the two routines through module-level fields such as informe_cnn, con_logo and the header and
' signature strings.
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Imaging

Partial Module modReports

#Region "Resumen comparativo"

    ''' <summary>
    ''' Fills the report database and shows the preview. Chapters are taken by position from
    ''' capitulo_inicial to capitulo_final in the breakdown of pmt.Concepto(0), so both bounds must
    ''' be set before the call.
    ''' </summary>
    Public Sub CargarListado_ResumenComparativo()

        ' Any failure, including a duplicate chapter code or a non-numeric page setting, ends up
        ' in the Catch. The Catch resets the progress bar and cursor, then shows a message and
        ' logs the error.
        Try

            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor

            ' The 100-character limit matches the TEXT(100) columns that cab1 and cab2 are written
            ' to.
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha", "")
            ' CInt throws if the stored "pagina" value is not numeric, and the whole listing then
            ' fails through the Catch.
            numero_pagina = CInt(pmt.GetOtrosDatos("pagina", "1"))
            nombre_presupuesto = pmt.titulo
            titulo = pmt.GetOtrosDatos("tituloRes", "")

            ' Each flag is True only when the stored text is exactly "SI". A missing key counts as
            ' "NO".
            con_nulos = pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI"
            con_logo = pmt.GetOtrosDatos("con_logo", "NO") = "SI"

            ' Top values become the signature titles and Bottom values the signature names in the
            ' Firmas table.
            pieIzqTop = TLeft(pmt.GetOtrosDatos("firmaITop", ""), 50)
            pieIzqBot = TLeft(pmt.GetOtrosDatos("firmaIBottom", ""), 50)
            pieCenTop = TLeft(pmt.GetOtrosDatos("firmaCTop", ""), 50)
            pieCenBot = TLeft(pmt.GetOtrosDatos("firmaCBottom", ""), 50)
            pieDerTop = TLeft(pmt.GetOtrosDatos("firmaDTop", ""), 50)
            pieDerBot = TLeft(pmt.GetOtrosDatos("firmaDBottom", ""), 50)

            'Coeficientes de gastos generales, BI, IVA, etc
            Dim gg As String = pmt.GetOtrosDatos("GG", "0")
            ' Coefficients stay as strings and are stored as text in Coeficientes, whose columns
            ' are TEXT(10). Each one defaults to "0".
            Dim bi As String = pmt.GetOtrosDatos("BI", "0")
            Dim iva As String = pmt.GetOtrosDatos("IVA", "0")
            Dim baja As String = pmt.GetOtrosDatos("BAJA", "0")
            Dim hdo As String = pmt.GetOtrosDatos("HDO", "0")
            Dim hdeo As String = pmt.GetOtrosDatos("HDEO", "0")
            Dim ivah As String = pmt.GetOtrosDatos("IVAH", "0")

            Dim np1 As String = pmt.GetOtrosDatos("NP1", "0")
            Dim nd1 As String = pmt.GetOtrosDatos("ND1", "0")
            Dim nuevo_porcen1 As String = pmt.GetOtrosDatos("factura.nuevo_porcentaje1", "")
            Dim nuevo_desc1 As String = pmt.GetOtrosDatos("factura.nuevo_descuento1", "")

            'Notas
            If GetSetting("NORNEDOR", "Variables", "con_nota_sup5", "NO") = "SI" Then
                nota_superior = GetSetting("NORNEDOR", "Variables", "NotaSuperior", "")
            Else
                nota_superior = ""
            End If
            If GetSetting("NORNEDOR", "Variables", "con_nota_inf5", "NO") = "SI" Then
                nota_inferior = GetSetting("NORNEDOR", "Variables", "Nota", "")
            Else
                nota_inferior = ""
            End If

            ' Creates the tables and opens informe_cnn. It must come before the INSERT statements
            ' below.
            CrearInformeBase_ResumenComparativo()

            'Logo
            If con_logo Then
                ' The logo path is chosen in order: the global registry image when imgLogoAll is
                ' "SI", otherwise the per-budget image. If that file does not exist, the image
                ' named nombreImagenLogo in the "\0\" attachments folder is tried.
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
                End If
                If Not ExisteArchivo(ruta_logo) Then ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
                ' When no candidate exists, the temp logo is deleted so an image from an earlier
                ' run does not stay at the fixed path. Otherwise the chosen file is copied over
                ' it.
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

            Dim Consulta As String
            Dim comando As OleDbCommand

            ' con_logo is concatenated as a Boolean, which VB turns into True or False, and Jet
            ' accepts those as literals. Preferencias turns page numbering on, while
            ' PreferenciasSP gets the same logo flag with numbering off.
            Consulta = "INSERT INTO Preferencias(con_logo, con_numero_pagina) VALUES(" & con_logo & ", True)"
            comando = New OleDbCommand(Consulta, informe_cnn)
            comando.ExecuteNonQuery()

            Consulta = "INSERT INTO PreferenciasSP(con_logo, con_numero_pagina) VALUES(" & con_logo & ", False)"
            comando = New OleDbCommand(Consulta, informe_cnn)
            comando.ExecuteNonQuery()

            ' OleDb ignores parameter names and binds by position, so the AddWithValue calls must
            ' follow the column order. The numListado value 5 is fixed in the SQL. Appending ""
            ' turns a Nothing string into an empty string.
            Consulta = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, nota, notaSup) VALUES(5, ?, ?, ?, ?, ?, ?, ?, ?)"
            comando = New OleDbCommand(Consulta, informe_cnn)
            comando.Parameters.AddWithValue("?", nombre_presupuesto & "")
            comando.Parameters.AddWithValue("?", cabecera1 & "")
            comando.Parameters.AddWithValue("?", cabecera2 & "")
            comando.Parameters.AddWithValue("?", fecha & "")
            comando.Parameters.AddWithValue("?", numero_pagina)
            comando.Parameters.AddWithValue("?", titulo & "")
            comando.Parameters.AddWithValue("?", nota_inferior & "")
            comando.Parameters.AddWithValue("?", nota_superior & "")
            comando.ExecuteNonQuery()

            ' hp is written as the literal '0', so eleven parameters fill the remaining twelve
            ' columns, in the order listed in the SQL.
            Consulta = "INSERT INTO Coeficientes(gg, bi, iva, hp, hdo, hdeo, ivah, baja, np1, nd1, textoNP1, textoND1) VALUES(?, ?, ?, '0', ?, ?, ?, ?, ?, ?, ?, ?)"
            comando = New OleDbCommand(Consulta, informe_cnn)
            comando.Parameters.AddWithValue("?", gg & "")
            comando.Parameters.AddWithValue("?", bi & "")
            comando.Parameters.AddWithValue("?", iva & "")
            comando.Parameters.AddWithValue("?", hdo & "")
            comando.Parameters.AddWithValue("?", hdeo & "")
            comando.Parameters.AddWithValue("?", ivah & "")
            comando.Parameters.AddWithValue("?", baja & "")
            comando.Parameters.AddWithValue("?", np1 & "")
            comando.Parameters.AddWithValue("?", nd1 & "")
            comando.Parameters.AddWithValue("?", nuevo_porcen1 & "")
            comando.Parameters.AddWithValue("?", nuevo_desc1 & "")
            comando.ExecuteNonQuery()

            ' Order is left, centre, right: first the three Top texts as titles, then the three
            ' Bottom texts as names.
            Consulta = "INSERT INTO Firmas(tituloI, tituloC, tituloD, nombreI, nombreC, nombreD) VALUES(?, ?, ?, ?, ?, ?)"
            comando = New OleDbCommand(Consulta, informe_cnn)
            comando.Parameters.AddWithValue("?", pieIzqTop & "")
            comando.Parameters.AddWithValue("?", pieCenTop & "")
            comando.Parameters.AddWithValue("?", pieDerTop & "")
            comando.Parameters.AddWithValue("?", pieIzqBot & "")
            comando.Parameters.AddWithValue("?", pieCenBot & "")
            comando.Parameters.AddWithValue("?", pieDerBot & "")
            comando.ExecuteNonQuery()


            Dim cap As clsConcepto
            Dim par As clsConcepto
            Dim capitulos As clsDescomposicion
            Dim desc As clsDescomposicion
            Dim codigo As String
            Dim linea As Long
            Dim factura As Decimal
            Dim cert As Decimal
            Dim capitulo As Long
            Dim partida As Long
            Dim i As Integer
            Dim j As Integer
            Dim codpartida As String
            Dim textocorto As String
            Dim clasepar As clsPartida
            Dim pos As Integer
            Dim adapter As OleDbDataAdapter

            ' Each row of this breakdown is one top-level chapter. Its "idx" column points to a
            ' pmt.Partida, whose "hijo" gives the concept.
            capitulos = pmt.Concepto(0).Descomposicion
            linea = 1

            ' The progress range counts the selected chapters. For example, capitulo_inicial 3 and
            ' capitulo_final 5 give 3 steps, and i runs 2 to 4 because data_view is zero-based.
            frmMain.IniciarBarraProgreso(capitulo_final - capitulo_inicial + 1)

            For i = capitulo_inicial - 1 To capitulo_final - 1

                ' With the same example, i = 2 reports step 0 and i = 4 reports step 2. The final
                ' step is set after the loop.
                frmMain.AsignarPorcentajeProgreso(i - capitulo_inicial + 1)

                capitulo = capitulos.data_view.Item(i)("idx")
                clasepar = pmt.Partida(capitulo)
                partida = clasepar.GetDataLong("hijo")
                cap = pmt.Concepto(partida)
                codigo = cap.GetDataCodigo()
                textocorto = cap.GetDataTextoCorto()
                ' The Partida link carries the amounts: imp_real goes to importe and imp_cert to
                ' importeCert.
                cert = clasepar.GetDataDecimal("imp_cert")
                factura = clasepar.GetDataDecimal("imp_real")
                pos = clasepar.GetDataPosicion()

                ' Capitulos.codigo is UNIQUE, so two selected chapters with the same code make
                ' this insert fail and abort the report. Here id is the chapter's position, not
                ' linea.
                Consulta = "INSERT INTO Capitulos(codigo, nombre, importe, importeCert, id) VALUES(?, ?, ?, ?, ?)"
                comando = New OleDbCommand(Consulta, informe_cnn)
                comando.Parameters.AddWithValue("?", codigo & "")
                comando.Parameters.AddWithValue("?", textocorto & "")
                comando.Parameters.AddWithValue("?", factura)
                comando.Parameters.AddWithValue("?", cert)
                comando.Parameters.AddWithValue("?", pos)
                comando.ExecuteNonQuery()

                ' Only children that are chapters themselves are listed. Plain items inside a
                ' chapter are skipped.
                If cap.contieneSubcapitulos() Then

                    desc = cap.Descomposicion()

                    For j = 0 To desc.numeroHijos - 1

                        capitulo = desc.data_view.Item(j)("idx")
                        clasepar = pmt.Partida(capitulo)
                        partida = clasepar.GetDataLong("hijo")
                        par = pmt.Concepto(partida)
                        codpartida = par.GetDataCodigo()

                        If par.esCapitulo Then

                            textocorto = par.GetDataTextoCorto()
                            factura = clasepar.GetDataDecimal("imp_real")
                            cert = clasepar.GetDataDecimal("imp_cert")

                            ' When zero rows are not wanted, only the certified amount decides. A
                            ' subchapter with cert 0 is skipped even if its factura amount is
                            ' non-zero.
                            If con_nulos Or cert <> 0 Then
                                Consulta = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, importeCert, id) VALUES(?, ?, ?, ?, ?, ?)"
                                comando = New OleDbCommand(Consulta, informe_cnn)
                                comando.Parameters.AddWithValue("?", codigo & "")
                                comando.Parameters.AddWithValue("?", codpartida & "")
                                comando.Parameters.AddWithValue("?", textocorto & "")
                                comando.Parameters.AddWithValue("?", factura)
                                comando.Parameters.AddWithValue("?", cert)
                                ' linea is shared across all chapters, so id stays unique in
                                ' PartidasCapitulos as its UNIQUE constraint requires. With two
                                ' chapters of three rows each, the ids run 1 to 6.
                                comando.Parameters.AddWithValue("?", linea)
                                comando.ExecuteNonQuery()
                                linea += 1
                            End If
                        End If
                    Next
                Else

                    ' A chapter without subchapters still gets one row in PartidasCapitulos, with
                    ' empty partida and text, importe '0' and importeCert left null. linea is a
                    ' Long, so concatenating it into the SQL is enough.
                    Consulta = "INSERT INTO PartidasCapitulos(capitulo, partida, textocorto, importe, id) VALUES(?, '', '', '0', " & linea & ")"
                    comando = New OleDbCommand(Consulta, informe_cnn)
                    comando.Parameters.AddWithValue("?", codigo & "")
                    comando.ExecuteNonQuery()
                    linea += 1
                End If

                ' Lets the form repaint and update the progress bar between chapters.
                My.Application.DoEvents()
            Next
            frmMain.AsignarPorcentajeProgreso(capitulo_final - capitulo_inicial + 1)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            ' A new DataSet is made on each run. Each Fill below names its DataTable after its
            ' source table.
            informe_ds = New DataSet
            informe_ds.Tables.Clear()


            Consulta = "SELECT * FROM Capitulos"
            comando = New OleDbCommand(Consulta, informe_cnn)
            adapter = New OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "Capitulos")

            Consulta = "SELECT * FROM PartidasCapitulos"
            comando = New OleDbCommand(Consulta, informe_cnn)
            adapter = New OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "PartidasCapitulos")

            Consulta = "SELECT * FROM Coeficientes"
            comando = New OleDbCommand(Consulta, informe_cnn)
            adapter = New OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "Coeficientes")

            Consulta = "SELECT * FROM Firmas"
            comando = New OleDbCommand(Consulta, informe_cnn)
            adapter = New OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "Firmas")

            Consulta = "SELECT * FROM otrosDatos"
            comando = New OleDbCommand(Consulta, informe_cnn)
            adapter = New OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "otrosDatos")

            Consulta = "SELECT * FROM Preferencias"
            comando = New OleDbCommand(Consulta, informe_cnn)
            adapter = New OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "Preferencias")

            Consulta = "SELECT * FROM PreferenciasSP"
            comando = New OleDbCommand(Consulta, informe_cnn)
            adapter = New OleDbDataAdapter(comando)
            adapter.Fill(informe_ds, "PreferenciasSP")

            frmMain.DesactivarBarraProgreso()

            ' The preview is opened only after all seven tables are in informe_ds.
            CargarVistaPrevia("RP")

            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            ' The log entry names this routine, so failures can be told apart from those of other
            ' listings.
            AddLog("modReports.CargarListado_ResumenComparativo: " & ex.Message())
        End Try

    End Sub

    ''' <summary>
    ''' Calls CrearInformeBase, then opens a Jet 4.0 connection to ruta_informe_base and creates the
    ''' seven tables used by the listing. The connection is left open in informe_cnn for the
    ''' caller's inserts and selects.
    ''' </summary>
    Private Sub CrearInformeBase_ResumenComparativo()

        CrearInformeBase()

        informe_cnn = New OleDbConnection
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        'Capitulos
        Dim Consulta As String = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, [nombre] TEXT(100), [importe] DOUBLE, [importeCert] DOUBLE, [id] LONG)"
        ' Chapter codes are limited to 15 characters and names to 100.
        Dim comando As New OleDbCommand(Consulta, informe_cnn)
        comando.ExecuteNonQuery()

        'Partidas capitulos
        Consulta = "CREATE TABLE PartidasCapitulos([capitulo] TEXT(15), [partida] TEXT(15), [textocorto] TEXT(100), [importe] DOUBLE, [importeCert] DOUBLE, [id] LONG UNIQUE)"
        comando = New OleDbCommand(Consulta, informe_cnn)
        comando.ExecuteNonQuery()

        ' Indexes subchapter rows by their parent chapter code.
        Consulta = "CREATE INDEX indice1 ON PartidasCapitulos(capitulo)"
        comando = New OleDbCommand(Consulta, informe_cnn)
        comando.ExecuteNonQuery()

        'Coeficientes
        Consulta = "CREATE TABLE Coeficientes([gg] TEXT(10), [bi] TEXT(10), [iva] TEXT(10), [hp] TEXT(10), [hdo] TEXT(10), [hdeo] TEXT(10), [ivah] TEXT(10), [baja] TEXT(10), [textoNP1] TEXT(50), [np1] TEXT(10), [textoND1] TEXT(50), [nd1] TEXT(10))"
        comando = New OleDbCommand(Consulta, informe_cnn)
        comando.ExecuteNonQuery()

        'Firmas
        Consulta = "CREATE TABLE Firmas([tituloI] TEXT(100), [tituloC] TEXT(100), [tituloD] TEXT(100), [nombreI] TEXT(100), [nombreC] TEXT(100), [nombreD] TEXT(100))"
        comando = New OleDbCommand(Consulta, informe_cnn)
        comando.ExecuteNonQuery()

        'Otros DAtos
        Consulta = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100), [nota] LONGTEXT, [notaSup] LONGTEXT, [porcentaje] TEXT(50))"
        ' The notes are LONGTEXT, so, unlike the other text fields, they are not trimmed before
        ' insert.
        comando = New OleDbCommand(Consulta, informe_cnn)
        comando.ExecuteNonQuery()

        'Condiciones
        Consulta = "CREATE TABLE Preferencias([con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
        ' The two preference tables share one layout and differ only in the values the caller
        ' inserts.
        comando = New OleDbCommand(Consulta, informe_cnn)
        comando.ExecuteNonQuery()

        Consulta = "CREATE TABLE PreferenciasSP([con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
        comando = New OleDbCommand(Consulta, informe_cnn)
        comando.ExecuteNonQuery()

    End Sub

#End Region

End Module
