Imports System.IO
Imports Xunit

''' <summary>
''' Tests that drive the super-user DALRODEX menu entries of the main window with simulated clicks,
''' against budgets and bases that BaseTests.CrearArchivo builds in a temporary folder. Each test
''' starts with IniciarSuperUsuario and calls Terminar in its Finally, which closes the forms and
''' resets the shared globals Respuesta, RutaDialogo and version_super_usuario so the next test
''' starts clean. Work on forms and on pmt runs through EnUI. Message boxes and file dialogs take
''' their answers from Respuesta and RutaDialogo, while ConRespuestas answers input boxes and folder
''' dialogs from a timer. Results are read from Mensajes, from the files written, and from the open
''' file through Valores.
''' </summary>
Public Class DalrodexWebTests

    ''' <summary>The start with the super-user argument after the licence check, as DalrodexTests.</summary>
    Private Shared Sub IniciarSuperUsuario()
        ' Unlike the DalrodexTests start, no argument can be chosen and the flags are not
        ' asserted; only the DALRODEX menu's availability is checked below.
        IniciarTrasLicencia("<superuser-argument>")
        EnUI(Sub()
                 ' The start menu may be showing or not; btPrincipal is clicked only when it is
                 ' open, so both states lead to the main window.
                 If isOpen("frmStart") Then Formas.frmStart.btPrincipal.PerformClick()
                 ' The menus are rebuilt here, so mnuDALRODEX's availability reflects the state
                 ' after the start rather than whatever the form held before.
                 Formas.frmMain.InicializarMenusBotones()
                 Assert.True(Formas.frmMain.mnuDALRODEX.Available)
             End Sub)
    End Sub

    Private Shared Sub Terminar()
        ' Any message box raised while the forms close below is answered OK, not with a value a
        ' test left behind.
        Respuesta = DialogResult.OK
        ' Clearing this stops a later file dialog from silently reusing the last path a test
        ' chose.
        RutaDialogo = Nothing
        EnUI(Sub()
                 ' Only forms that are actually open are closed; Application.OpenForms is indexed
                 ' by form name.
                 For Each nombre As String In {"frmWeb", "frmReportViewer", "frmGrid1"}
                     If isOpen(nombre) Then Application.OpenForms(nombre).Close()
                 Next
                 ' Resetting the flag keeps later tests from starting with the super-user menus.
                 version_super_usuario = False
             End Sub)
    End Sub

    ''' <summary>A budget or base made by BaseTests.CrearArchivo at dir\nombre, opened in frmGrid1.</summary>
    Private Shared Function AbrirObra(ByVal dir As String, ByVal nombre As String, Optional ByVal esBase As Boolean = False) As String
        Dim ruta As String = Path.Combine(dir, nombre)
        ' The optional esBase chooses between a budget and a price base; the DalrodexTests helper
        ' passes a third argument that this one leaves out.
        BaseTests.CrearArchivo(ruta, esBase)
        EnUI(Sub() AbrirPresupuesto(ruta))
        ' The open runs on the UI thread, so the test waits 300 ms before it relies on pmt.
        Esperar(300)
        Return ruta
    End Function

    ''' <summary>The values of the first column that sql reads from the open file.</summary>
    Private Shared Function Valores(ByVal sql As String) As String
        ' The query runs on pmt's connection, so it reads whatever file is open at that moment.
        Dim cmd = pmt.cnn.CreateCommand()
        cmd.CommandText = sql
        Dim lista As New List(Of String)
        ' Only column 0 of each row is kept, and rows are joined in reader order, so callers add
        ' ORDER BY for a stable string; two rows 1 and 2 give "1,2", and no rows give an empty
        ' string.
        Using lector = cmd.ExecuteReader()
            While lector.Read()
                lista.Add(lector(0).ToString)
            End While
        End Using
        Return String.Join(",", lista)
    End Function

    ''' <summary>A small JPEG image at ruta.</summary>
    Private Shared Sub CrearImagen(ByVal ruta As String, Optional ByVal ancho As Integer = 40)
        ' The blank bitmap is ancho wide and 30 high; Catalogar passes 10*i, so f2.jpg is 20
        ' pixels wide and its thumbnail width can be checked against that.
        Using b As New Bitmap(ancho, 30)
            b.Save(ruta, Drawing.Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    ''' <summary>
    ''' Runs accion on the UI thread while the input box the program shows gets texto and OK, and
    ''' the folder dialog gets carpeta and OK (the test environment answers only message boxes
    ''' and file dialogs).
    ''' </summary>
    Private Shared Sub ConRespuestas(ByVal texto As String, ByVal carpeta As String, ByVal accion As Action)
        EnUI(Sub()
                 ' A WinForms Timer ticks on the UI thread even while a modal dialog runs its own
                 ' message loop, so the handler can answer the dialog that accion opens.
                 Dim reloj As New Timer With {.Interval = 150}
                 AddHandler reloj.Tick, Sub()
                                            ' The open forms are copied to a list first, because
                                            ' answering a dialog closes it and changes
                                            ' Application.OpenForms during the loop.
                                            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                                ' A form whose private owner field holds a
                                                ' FolderBrowserDialog is taken as that dialog's
                                                ' window; forms without the field give Nothing and
                                                ' go on to the input-box test.
                                                Dim campo = f.GetType.GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                                Dim dialogo = If(campo Is Nothing, Nothing, TryCast(campo.GetValue(f), FolderBrowserDialog))
                                                If dialogo IsNot Nothing Then
                                                    ' Writing the private selectedPath, then setting the
                                                    ' form's DialogResult, ends the modal loop with
                                                    ' carpeta as the chosen folder.
                                                    GetType(FolderBrowserDialog).GetField("selectedPath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(dialogo, carpeta)
                                                    f.DialogResult = DialogResult.OK
                                                ElseIf f.GetType Is GetType(Form) AndAlso f.Controls.OfType(Of TextBox).Any Then
                                                    f.Controls.OfType(Of TextBox).First.Text = texto
                                                    ' The OK button is found by its DialogResult, not
                                                    ' its caption.
                                                    f.Controls.OfType(Of Button).First(Function(b) b.DialogResult = DialogResult.OK).PerformClick()
                                                End If
                                            Next
                                        End Sub
                 ' The timer starts before accion, so it is already ticking when accion's dialog
                 ' blocks the thread.
                 reloj.Start()
                 Try
                     accion()
                 Finally
                     ' Disposing it in Finally stops the ticks, so dialogs shown after accion are
                     ' no longer answered.
                     reloj.Dispose()
                 End Try
             End Sub)
    End Sub

    ' From a previous base, "Recuperar vínculos" copies each resumen, "Recuperar importancia"
    ' the tipo of the concepts marked A or B, and "Recuperar archivos adjuntos" the attachments,
    ' to the concepts of the same code in the open base.
    <Fact>
    Public Sub Recuperar_de_la_base_anterior()
        IniciarSuperUsuario()
        Dim anterior As clsPMTv8 = db_pmt
        Try
            Dim dir As String = CarpetaTemporal()
            Dim origen As String = Path.Combine(dir, "anterior.pm7")
            ' The previous base is built and edited through its own clsPMTv8 instance, outside the
            ' UI.
            BaseTests.CrearArchivo(origen, True)
            File.WriteAllText(Path.Combine(dir, "plano.txt"), "plano E01")
            Dim p As New clsPMTv8(origen, origen)
            p.Concepto("E02").SetDataString("resumen", "enlace E02")
            p.Concepto("E01").SetDataString("tipo", "A")
            ' E02 is marked C, which is neither A nor B, so its tipo must not reach the new base.
            p.Concepto("E02").SetDataString("tipo", "C")
            p.UpdateDataSet("Conceptos")
            p.Concepto("E01").AñadirArchivoAdjunto(0, Path.Combine(dir, "plano.txt"), 0, "Plano", "")
            p.Cerrar()
            ' Recuperar vínculos is given this .pmc copy, while the other two recoveries read the
            ' .pm7 file.
            File.Copy(origen, Path.Combine(dir, "anterior.pmc"))
            Dim ruta As String = Path.Combine(dir, "nueva.pm7")
            BaseTests.CrearArchivo(ruta, True)
            EnUI(Sub()
                     ' Without a grid open, the base is opened here (not in another instance).
                     Assert.False(isOpen("frmGrid1"))
                     db_pmt = New clsPMTv8(ruta, ruta)
                     db_pmt.SetBasePrecios(True)
                     Mensajes.Clear()
                     ' RutaDialogo answers the file dialog in which each recovery asks for the
                     ' previous base.
                     RutaDialogo = origen
                     Formas.frmMain.mnuDALRODEX_RecuperarImportancia.PerformClick()
                     Assert.Equal(ruta, pmt.rutaOriginal)
                     Assert.Equal("A", pmt.Concepto("E01").GetDataTipo)
                     ' E02 keeps an empty tipo, because only concepts marked A or B are copied.
                     Assert.Equal("", pmt.Concepto("E02").GetDataTipo)
                     RutaDialogo = Path.Combine(dir, "anterior.pmc")
                     Formas.frmMain.mnuDALRODEX_RecuperarVinculos.PerformClick()
                     Assert.Equal("enlace E02", pmt.Concepto("E02").GetDataString("resumen"))
                     RutaDialogo = origen
                     Formas.frmMain.mnuDALRODEX_RecuperarAA.PerformClick()
                     Dim id As Long = pmt.Concepto("E01").GetDataLong("idx")
                     ' The attached file lands under rutaAdjuntos in a folder named after the
                     ' destination E01's idx, which need not match the source's idx.
                     Assert.Equal("plano E01", File.ReadAllText(Path.Combine(pmt.rutaAdjuntos, id.ToString, "plano.txt")))
                     ' Exactly one Adjuntos row shows the attachment was recorded once for the
                     ' destination concept.
                     Assert.Equal("1", Valores("SELECT COUNT(*) FROM Adjuntos WHERE [id_concepto]=" & id))
                 End Sub)
        Finally
            Terminar()
            ' db_pmt is restored on the UI thread only after Terminar has closed the forms.
            EnUI(Sub() db_pmt = anterior)
        End Try
    End Sub

    ' The recoveries need the destination open in frmGrid1, and the open file is never its
    ' own source.
    <Fact>
    Public Sub Recuperar_pide_el_destino_abierto_y_otro_origen()
        IniciarSuperUsuario()
        Try
            Dim dir As String = CarpetaTemporal()
            EnUI(Sub()
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_RecuperarVinculos.PerformClick()
                     Formas.frmMain.mnuDALRODEX_RecuperarAA.PerformClick()
                     ' Both recoveries refuse while no destination is open; on failure the
                     ' assertion text lists the messages and the open forms with their visibility.
                     Assert.True(2 = Mensajes.Where(Function(m) m = "Debe abrir el presupuesto/base destino").Count, String.Join("|", Mensajes) & " // " & String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(f) f.Name & ":" & f.Visible)))
                 End Sub)
            Dim ruta As String = AbrirObra(dir, "obra.pm7")
            EnUI(Sub()
                     Mensajes.Clear()
                     ' The source chosen is the open file itself.
                     RutaDialogo = ruta
                     Formas.frmMain.mnuDALRODEX_RecuperarAA.PerformClick()
                     ' Choosing the open file as its own source ends the recovery without showing
                     ' any message.
                     Assert.Empty(Mensajes)
                 End Sub)
        Finally
            Terminar()
        End Try
    End Sub

    ' "Generar archivos adjuntos" copies each attachment (and an image's thumbnail) to
    ' adjuntos\<date>\<code>\, "Generar URL" points each url there, and "Corregir posiciones"
    ' renumbers the attachments from 1.
    <Fact>
    Public Sub Adjuntos_publicados_con_sus_URL()
        IniciarSuperUsuario()
        ' urlAdjuntos is read here and written back in Finally, so whatever the test run stores
        ' there is undone.
        Dim url As String = GetSetting("NORNEDOR", "Settings", "urlAdjuntos", "")
        Try
            Dim dir As String = CarpetaTemporal()
            ' The '+' in the name is dropped from the published copy, which is expected as
            ' foto1.jpg, while Adjuntos keeps nombre_archivo as foto+1.jpg.
            CrearImagen(Path.Combine(dir, "foto+1.jpg"))
            File.WriteAllText(Path.Combine(dir, "nota.txt"), "nota")
            AbrirObra(dir, "base.pm7", True)
            Dim fecha As String = Now.ToString("yyyyMMdd")
            ' The input box gets the base URL; the folder answer is empty because no folder dialog
            ' is expected.
            ConRespuestas("http://web.example/adj", "", Sub()
                     Dim e01 As clsConcepto = pmt.Concepto("E01")
                     e01.AñadirArchivoAdjunto(0, Path.Combine(dir, "foto+1.jpg"), 0, "Foto", "")
                     e01.AñadirArchivoAdjunto(0, Path.Combine(dir, "nota.txt"), 0, "Nota", "")
                     ' Multiplying by 5 leaves gaps between the positions, which Corregir
                     ' posiciones must close; the check expects 1,2.
                     pmt.Ejecutar("UPDATE Adjuntos SET [posicion]=[posicion]*5")
                     Formas.frmMain.mnuDALRODEX_GenerarAA.PerformClick()
                     Dim carpeta As String = Path.Combine(dir, "adjuntos", fecha, "E01")
                     Assert.True(File.Exists(Path.Combine(carpeta, "foto1.jpg")))
                     ' Only the image gets a thumbnail, named by appending .thumb.jpg to the
                     ' published name.
                     Assert.True(File.Exists(Path.Combine(carpeta, "foto1.jpg.thumb.jpg")))
                     Assert.Equal("nota", File.ReadAllText(Path.Combine(carpeta, "nota.txt")))
                     Formas.frmMain.mnuDALRODEX_GenerarURLs.PerformClick()
                     ' The url is the base URL, the concept code and the published name, with no
                     ' date folder.
                     Assert.Equal("http://web.example/adj/E01/foto1.jpg", Valores("SELECT [url] FROM Adjuntos WHERE [nombre_archivo]='foto+1.jpg'"))
                     Formas.frmMain.mnuDALRODEX_CorregirPosicionesAA.PerformClick()
                     Assert.Equal("1,2", Valores("SELECT posicion FROM Adjuntos ORDER BY posicion"))
                 End Sub)
        Finally
            SaveSetting("NORNEDOR", "Settings", "urlAdjuntos", url)
            Terminar()
        End Try
    End Sub
    ' "Generación Web" with mask "E0*" writes the catalogue's update script for the codes it
    ' covers, and, with BC3 checked, a partial BC3 file and an HTML page for each decomposed item.
    <Fact>
    Public Sub Generacion_web_escribe_el_catalogo()
        IniciarSuperUsuario()
        Try
            Dim dir As String = CarpetaTemporal()
            AbrirObra(dir, "base.pm7", True)
            Dim fecha As String = Now.ToString("yyyyMMdd")
            EnUI(Sub()
                     ' M01 becomes a child of E01, so E01 is decomposed; the checks expect a BC3
                     ' folder for E01 and none for E02.
                     Dim m01 As clsConcepto = pmt.Concepto(pmt.CrearNuevoConcepto())
                     m01.SetDataString("codigo", "M01")
                     m01.SetDataString("textocorto", "Mortero")
                     m01.SetDataDecimal("precio", 5D)
                     pmt.UpdateDataSet("Conceptos")
                     pmt.CrearNuevaPartida(pmt.Concepto("E01").GetDataLong("idx"), m01.GetDataLong("idx"), 1)
                     pmt.UpdateDataSet("Descomposiciones")
                     ' The visits the published catalogue counted, in the table the program made with the base.
                     pmt.Ejecutar("INSERT INTO Visitas VALUES ('E01', 7)")
                     Formas.frmMain.mnuDALRODEX_GeneracionWeb.PerformClick()
                     Assert.True(isOpen("frmWeb"))
                     ' The mask's * becomes the SQL wildcard %: "E0*" yields LIKE 'E0%' and the
                     ' script name update_base_E0%.sql.
                     Formas.frmWeb.tbMascara.Text = "E0*"
                     Formas.frmWeb.cbBC3.Checked = True
                     Mensajes.Clear()
                     Formas.frmWeb.btContinuar.PerformClick()
                     Assert.Contains("Finalizado", Mensajes)
                 End Sub)
            ' The script is read after EnUI returns, under updates\<yyyyMMdd>\AAA.
            Dim script As String = File.ReadAllText(Path.Combine(dir, "updates", fecha, "AAA", "update_base_E0%.sql"))
            Assert.Contains("DELETE FROM AAA_Conceptos WHERE codigo LIKE 'E0%';", script)
            Assert.Contains("'E01', '', 'Concepto E01'", script)
            Assert.Contains("'E02', '', 'Concepto E02'", script)
            ' E01's 7 visits come from the Visitas row inserted above.
            Assert.Contains("INSERT INTO AAA_Busqueda(codigo, palabra, visitas) VALUES('E01', 'concepto', 7);", script)
            ' E02 has no Visitas row, so it is written with 0 visits.
            Assert.Contains("INSERT INTO AAA_Busqueda(codigo, palabra, visitas) VALUES('E02', 'concepto', 0);", script)
            ' C01 lies outside the mask and does not appear.
            Assert.DoesNotContain("'C01'", script)
            Assert.Contains("~D|RAIZ##|E01\1\0\|", File.ReadAllText(Path.Combine(dir, "updates", fecha, "BC3", "E01", "E01.bc3")))
            ' The HTML page lists the child's short text, Mortero.
            Assert.Contains("Mortero", File.ReadAllText(Path.Combine(dir, "updates", fecha, "BC3", "E01", "E01.html")))
            Assert.False(Directory.Exists(Path.Combine(dir, "updates", fecha, "BC3", "E02")))
        Finally
            Terminar()
        End Try
    End Sub

    ' "Catalogar directorio de imágenes" without a catalogue open makes a new one and turns
    ' each folder into a chapter whose images are its attachments; a file that is no image is
    ' reported. "Crear miniaturas" then makes the thumbnails, and "Sincronizar" asks for the
    ' catalogue first.
    <Fact>
    Public Sub Catalogar_directorio_de_imagenes()
        IniciarSuperUsuario()
        Try
            Dim dir As String = CarpetaTemporal()
            Dim fotos As String = Path.Combine(dir, "fotos", "01 Fachadas")
            Directory.CreateDirectory(fotos)
            For i As Integer = 1 To 3
                CrearImagen(Path.Combine(fotos, "f" & i & ".jpg"), 10 * i)
            Next
            File.WriteAllText(Path.Combine(fotos, "leeme.txt"), "x")
            EnUI(Sub()
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_SincronizarDirectorio.PerformClick()
                     ' Sincronizar needs a catalogue open, so with none it only shows this
                     ' message.
                     Assert.Contains("Abra primero el catálogo a sincronizar", Mensajes)
                     Mensajes.Clear()
                     ' RutaDialogo gives the path where the new catalogue is saved.
                     RutaDialogo = Path.Combine(dir, "catalogo.pm7")
                 End Sub)
            ' The folder dialog is answered with the fotos folder, whose subfolders become
            ' chapters.
            ConRespuestas("", Path.Combine(dir, "fotos"), Sub() Formas.frmMain.mnuDALRODEX_CatalogarDirectorio.PerformClick())
            EnUI(Sub()
                     Assert.Equal(Path.Combine(dir, "catalogo.pm7"), pmt.rutaOriginal)
                     Dim cap As clsConcepto = pmt.Concepto("FP01")
                     ' The folder "01 Fachadas" gives chapter FP01, whose short text drops the
                     ' leading number.
                     Assert.Equal("Fachadas", cap.GetDataTextoCorto)
                     ' The images are titled after the chapter with an index from 0 in position
                     ' order; leeme.txt is not among them.
                     Assert.Equal("Fachadas.0,Fachadas.1,Fachadas.2", Valores("SELECT titulo FROM Adjuntos WHERE [id_concepto]=" & cap.GetDataLong("idx") & " ORDER BY posicion"))
                     Assert.Contains(Mensajes, Function(m) m.StartsWith("Imagen no reconocida") And m.EndsWith("leeme.txt"))
                     Dim miniatura As String = Path.Combine(pmt.rutaAdjuntos, cap.GetDataLong("idx").ToString, "f2.jpg.thumb.jpg")
                     ' The thumbnail is deleted so that only Crear miniaturas can make it again.
                     File.Delete(miniatura)
                     Formas.frmMain.mnuDALRODEX_CrearMiniaturas.PerformClick()
                     ' f2.jpg is 20 pixels wide, and its thumbnail keeps that width.
                     Assert.Equal(20, Image.FromFile(miniatura).Width)
                 End Sub)
        Finally
            Terminar()
        End Try
    End Sub

    ' "PREOC . Crear archivos índice CTE" builds the folder tree of the chapters, once (a
    ' second run asks to remove it first); "Web todos los conceptos" writes the product index;
    ' the other PREOC indices run to their end.
    <Fact>
    Public Sub Indices_PREOC_y_de_productos()
        IniciarSuperUsuario()
        Try
            Dim dir As String = CarpetaTemporal()
            AbrirObra(dir, "base.pm7", True)
            EnUI(Sub()
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_IndiceCTE.PerformClick()
                     ' On failure the messages are shown, since they explain why the tree was not
                     ' built.
                     Assert.True(Directory.Exists(Path.Combine(dir, "Contenido CTE", "Concepto C01")), String.Join("|", Mensajes))
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_IndiceCTE.PerformClick()
                     ' The second run stops while the earlier folder is still there.
                     Assert.Contains("Antes de realizar una nueva generación elimine la carpeta 'Contenido' anterior", Mensajes)
                     Formas.frmMain.mnuDALRODEX_IndiceProductos.PerformClick()
                     Mensajes.Clear()
                     For Each m As ToolStripMenuItem In {Formas.frmMain.mnuDALRODEX_IndicePliego, Formas.frmMain.mnuDALRODEX_IndiceProyecto, Formas.frmMain.mnuDALRODEX_IndiceNormativa, Formas.frmMain.mnuDALRODEX_IndiceInformes, Formas.frmMain.mnuDALRODEX_IndicePymes}
                         m.PerformClick()
                     Next
                     ' The five indices each end with a "Generación finalizada" message, giving a
                     ' count of 5.
                     Assert.Equal(5, Mensajes.Where(Function(m) m.StartsWith("Generación finalizada")).Count)
                     ' A chapter holding subchapters: each subchapter's page goes in a folder of its own.
                     Directory.Delete(Path.Combine(dir, "Contenido pliego"), True)
                     ' With conSC set, C02 counts as holding subchapters, so E02's page goes to
                     ' C02\E02\E02.html.
                     pmt.Concepto("C02").SetDataBoolean("conSC", True)
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_IndicePliego.PerformClick()
                     Assert.Contains(Mensajes, Function(m) m.StartsWith("Generación finalizada"))
                     Assert.True(File.Exists(Path.Combine(dir, "Contenido pliego", "C02", "E02", "E02.html")))
                     ' Informes: two items of one subchapter, each with an attachment named PLANO.PDF.
                     ' The upper-case extension is known, and each item keeps its own copy.
                     For Each codigo As String In {"P01", "P02"}
                         Dim id As Long = pmt.CrearNuevoConcepto()
                         pmt.Concepto(id).SetDataString("codigo", codigo)
                         pmt.UpdateDataSet("Conceptos")
                         ' numeroHijos + 1 appends each new child after E01's existing ones.
                         pmt.CrearNuevaPartida(pmt.Concepto("E01").GetDataLong("idx"), id, pmt.Concepto("E01").Descomposicion.numeroHijos + 1)
                         pmt.UpdateDataSet("Descomposiciones")
                         Directory.CreateDirectory(Path.Combine(dir, codigo))
                         File.WriteAllText(Path.Combine(dir, codigo, "PLANO.PDF"), codigo)
                         pmt.Concepto(id).AñadirArchivoAdjunto(0, Path.Combine(dir, codigo, "PLANO.PDF"), 0, "Plano", "")
                     Next
                     Directory.Delete(Path.Combine(dir, "Contenido informes"), True)
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_IndiceInformes.PerformClick()
                     Assert.Contains(Mensajes, Function(m) m.StartsWith("Generación finalizada") And Not m.Contains("Extensión no reconocida"))
                     Dim copias = Directory.GetFiles(Path.Combine(dir, "Contenido informes", "Concepto C01", "Concepto E01"), "*_PLANO.PDF")
                     ' Each copy ends in _PLANO.PDF, and the contents P01 and P02 show that
                     ' neither item's file overwrote the other.
                     Assert.Equal("P01,P02", String.Join(",", copias.Select(Function(f) File.ReadAllText(f)).OrderBy(Function(s) s)))
                 End Sub)
            ' The page is read as ISO-8859-1.
            Dim html As String = File.ReadAllText(Path.Combine(dir, "Indice productos", "indice_productos.html"), Text.Encoding.GetEncoding("iso-8859-1"))
            ' E01's price is written with two decimals and a decimal comma, as 10,00.
            Assert.Contains("<tr><td>E01</td><td></td><td>Concepto E01</td><td style=""text-align:right"">10,00</td></tr>", html)
            ' Chapters such as C01 are left out of the product index.
            Assert.DoesNotContain("<td>C01</td>", html)
        Finally
            Terminar()
        End Try
    End Sub

    ' "PREOC . Exportar listado CTE" lists each chapter with its items; the tome listings
    ' ask for the chapters to be selected first.
    <Fact>
    Public Sub Listado_de_documentacion_PREOC()
        IniciarSuperUsuario()
        Try
            AbrirObra(CarpetaTemporal(), "base.pm7", True)
            EnUI(Sub()
                     Mensajes.Clear()
                     ' A new DataSet ensures the tables checked come only from this listing.
                     informe_ds = New DataSet
                     Formas.frmMain.mnuDALRODEX_ListadoCTE.PerformClick()
                     Assert.Empty(Mensajes)
                     Assert.True(isOpen("frmReportViewer"))
                     Assert.Equal("C01,C02", String.Join(",", informe_ds.Tables("Capitulos").Rows.Cast(Of DataRow).Select(Function(r) r("codigo").ToString).OrderBy(Function(x) x)))
                     ' Each PartidasCapitulos row pairs a chapter code with one of its item codes.
                     Assert.Equal("C01:E01,C02:E02", String.Join(",", informe_ds.Tables("PartidasCapitulos").Rows.Cast(Of DataRow).Select(Function(r) r("capitulo").ToString & ":" & r("partida").ToString).OrderBy(Function(x) x)))
                     Formas.frmReportViewer.Close()
                                          ' With no chapters selected, the tome listing only shows
                                          ' its message.
                                          Formas.frmMain.mnuDALRODEX_TomoII_Unitarios.PerformClick()
                     Assert.Contains("Para utilizar este listado seleccione los capítulos auxiliares a exportar", Mensajes)
                 End Sub)
        Finally
            Terminar()
        End Try
    End Sub
End Class
