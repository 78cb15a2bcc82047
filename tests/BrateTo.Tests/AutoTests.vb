Imports System.IO
Imports System.Net
Imports Xunit

''' <summary>
''' The stand-in for the maker's web servers (stubs/ServidorWeb) on a free loopback port, serving a copy
''' of tests/data/web plus the type databases (.tdb), which are made here through the program's clsPMTv8.
''' The program reaches it as through http_proxy: WebRequest.DefaultWebProxy points at it meanwhile.
''' </summary>
Public Class ServidorWebLocal
    Implements IDisposable

    Public ReadOnly Carpeta As String
    Public ReadOnly RegistroPosts As String
    Private ReadOnly proceso As Process
    Private ReadOnly proxyAnterior As IWebProxy

    Public Sub New()
        Dim raiz As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(ServidorWebLocal).Assembly.Location), "../../../../../"))
        Carpeta = CarpetaTemporal()
        For Each archivo As String In Directory.GetFiles(Path.Combine(raiz, "tests", "data", "web"), "*", SearchOption.AllDirectories)
            Dim destino As String = Carpeta & archivo.Substring(Path.Combine(raiz, "tests", "data", "web").Length)
            Directory.CreateDirectory(Path.GetDirectoryName(destino))
            File.Copy(archivo, destino)
        Next
        Dim tipos As String = Path.Combine(Carpeta, "www.downloads.example", "v9", "2017")
        CrearTipo(Path.Combine(tipos, "A", "A01", "A01-1A2A.tdb"))
        CrearTipo(Path.Combine(tipos, "N", "N00", "N00-1A.tdb"))
        CrearTipo(Path.Combine(tipos, "H", "H03", "H03-1A.tdb"), True)

        Dim exe As String = Path.Combine(raiz, "stubs", "ServidorWeb", "bin", "Debug", "net48", "ServidorWeb.exe")
        If Not File.Exists(exe) Then
            Process.Start("dotnet", "build """ & Path.Combine(raiz, "stubs", "ServidorWeb", "ServidorWeb.vbproj") & """").WaitForExit()
        End If
        Dim libre As New Sockets.TcpListener(IPAddress.Loopback, 0)
        libre.Start()
        Dim puerto As Integer = CType(libre.LocalEndpoint, IPEndPoint).Port
        libre.Stop()
        RegistroPosts = Path.Combine(Carpeta, "posts.log")
        proceso = Process.Start(New ProcessStartInfo("mono", """" & exe & """ """ & Carpeta & """ " & puerto & " """ & RegistroPosts & """") With {.UseShellExecute = False})
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not proceso.HasExited Then proceso.Kill()
        For i As Integer = 1 To 100
            Try
                Using c As New Sockets.TcpClient("127.0.0.1", puerto)
                End Using
                Exit For
            Catch ex As Exception
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' Mono ends the program on an exception in a window's message handling unless the thread
        ' has a handler (Windows shows a dialog and goes on); the wizard's closed MDI forms still
        ' get paint messages.
        EnUI(Sub() AddHandler Application.ThreadException, AddressOf ErrorEventos)
        proxyAnterior = WebRequest.DefaultWebProxy
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & puerto)
        ' As src/App.config does for the program: behind one proxy every host shares one pool of connections.
        ServicePointManager.DefaultConnectionLimit = 100
    End Sub

    ''' <summary>
    ''' A type database as the program makes one (developer mode adds Preguntas and Calidades): two
    ''' chapters; C02's items hang on quality 1 ("1a"/"1b") and on answer A (number of bathrooms).
    ''' A reform type (H03) also has the Trabajos table; its items hang on the works done in each
    ''' room (31a: work 31 in room a) and on quality 1, their formulas on each room's share of a
    ''' work (X31a) and surface (ZA).
    ''' </summary>
    Private Shared Sub CrearTipo(ByVal ruta As String, Optional ByVal h03 As Boolean = False)
        Dim anterior As Boolean = version_desarrolladores
        version_desarrolladores = True
        Dim p As New clsPMTv8(ruta, ruta)
        version_desarrolladores = anterior
        Dim cap As Long = 0
        Dim capitulos, pos As Integer
        Dim filas As String()() = {New String() {"CIM#", "Cimentación", "", "", "", ""},
                                   New String() {"EXC", "Excavación de zanjas", "m3", "20", "0.5", ""},
                                   New String() {"CAR#", "Carpintería y baños", "", "", "", ""},
                                   New String() {"CARP-AL", "Ventana de aluminio", "m2", "200", "0.1", "1a"},
                                   New String() {"CARP-PVC", "Ventana de PVC", "m2", "250", "0.1", "1b"},
                                   New String() {"BANO", "Cuarto de baño completo", "ud", "1500", "1", "A"}}
        If h03 Then
            p.Ejecutar("CREATE TABLE Trabajos ([codigo] TEXT(6), [texto] TEXT(150), [notas] TEXT(255), [posicion] LONG)")
            filas = {New String() {"REV#", "Revestimientos", "", "", "", ""},
                     New String() {"DEM-ALI", "Demolición de alicatado", "m2", "10", "1", "31a|31b", "X31a*ZA+X31b*ZB"},
                     New String() {"ALI-AZ", "Alicatado de azulejo", "m2", "25", "1", "(32a|32b)&1a", "X32a*ZA+X32b*ZB"},
                     New String() {"ALI-GRES", "Alicatado de gres", "m2", "40", "1", "(32a|32b)&1b", "X32a*ZA+X32b*ZB"},
                     New String() {"LIMP", "Limpieza final", "m2", "2", "1", ""}}
        End If
        For Each fila As String() In filas
            Dim c As clsConcepto = p.Concepto(p.CrearNuevoConcepto())
            c.SetDataString("codigo", fila(0))
            c.SetDataString("textocorto", fila(1))
            c.SetDataBoolean("esCap", fila(0).EndsWith("#"))
            If fila(2) <> "" Then c.SetDataString("ud", fila(2)) : c.SetDataDecimal("precio", CDec(fila(3)))
            p.UpdateDataSet("Conceptos")
            Dim idx As Long = CLng(c.GetDataString("idx"))
            If fila(0).EndsWith("#") Then
                capitulos += 1 : pos = 0
                p.CrearNuevaPartida(0, idx, capitulos)
                cap = idx
            Else
                pos += 1
                Dim partida As clsPartida = p.Partida(p.CrearNuevaPartida(cap, idx, pos))
                partida.SetDataDecimal("cant_tipo", Decimal.Parse(fila(4), Globalization.CultureInfo.InvariantCulture))
                If fila(5) = "A" Then partida.SetDataString("formula", "A") Else partida.SetDataString("condiciones", fila(5))
                If fila.Length > 6 Then partida.SetDataString("formula", fila(6))
            End If
            p.UpdateDataSet("Descomposiciones")
        Next
        ' Small pages keep the file small: the program downloads it a byte at a time.
        Dim cmd = p.cnn.CreateCommand()
        cmd.CommandText = "PRAGMA page_size = 512; VACUUM"
        cmd.ExecuteNonQuery()
        p.Cerrar()
    End Sub

    Private Sub ErrorEventos(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        ErroresEventos.Add(e.Exception)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        EnUI(Sub() RemoveHandler Application.ThreadException, AddressOf ErrorEventos)
        WebRequest.DefaultWebProxy = proxyAnterior
        If Not proceso.HasExited Then proceso.Kill()
    End Sub
End Class

Public Class AutoTests
    Implements IClassFixture(Of ServidorWebLocal)

    Private ReadOnly web As ServidorWebLocal

    Public Sub New(ByVal servidor As ServidorWebLocal)
        web = servidor
    End Sub

    Private Shared Sub Pulsar(ByVal barra As ToolStrip, ByVal etiqueta As String)
        ' Mono's PerformClick raises only the item's Click, not the bar's ItemClicked the forms handle.
        Dim item As ToolStripItem = barra.Items.Cast(Of ToolStripItem).First(Function(i) CStr(i.Tag) = etiqueta)
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(barra, {New ToolStripItemClickedEventArgs(item)})
    End Sub

    ' From frmInitAuto's first step (Pruebas) through the wizard to the budget modTDB makes from
    ' the downloaded type database, posted back to the server and opened.
    <Fact>
    Public Sub Asistente_de_automaticos_genera_el_presupuesto()
        IniciarTrasLicencia()
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "Auto.pm7")
        Try
            EnUI(Sub()
                     If isOpen("frmGrid1") Then Formas.frmGrid1.Close()
                     Formas.frmMain.mnuFileAuto.PerformClick()
                     ' "Pruebas desarrollo" is hidden outside the developers' build: its click is raised.
                     GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Formas.frmInitAuto.btPruebas, {EventArgs.Empty})
                     Pulsar(Formas.frmIndexAuto.tsOpciones1, "A")
                     Pulsar(Formas.frmIndexAuto.tsOpciones1, "01")
                     Pulsar(Formas.frmOptionsAuto.tsOpciones1, "1A")
                     Pulsar(Formas.frmOptionsAuto.tsOpciones1, "2A")
                     Assert.Equal("A/A01/A01-1A2A.tdb", ruta_tipo)
                     Formas.frmDetailsAuto.tbSuperficie.Text = "100"
                     Formas.frmDetailsAuto.tbRespuesta0.Text = "2"
                     Formas.frmDetailsAuto.btSiguiente.PerformClick()
                     RutaDialogo = ruta
                     Formas.frmQualitiesAuto.btSiguiente.PerformClick()
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     Assert.True(isOpen("frmGrid1"))
                     Assert.Equal(ruta, pmt.rutaOriginal)
                     Assert.Equal("A01", pmt.GetOtrosDatos("baseTipo", ""))
                     Assert.Contains("Aislada", pmt.GetOtrosDatos("opciones_auto", ""))
                     Assert.True(pmt.ExisteConcepto("C01") And pmt.ExisteConcepto("C02"))
                     Assert.True(pmt.ExisteConcepto("CARP-AL"))
                     Assert.False(pmt.ExisteConcepto("CARP-PVC"))
                     ' 0.5 m3/m2 x 100 m2 x 20 + 0.1 m2/m2 x 100 m2 x 200 + 2 baños x 1500
                     Assert.Equal(6000D, pmt.totalTipo)
                 End Sub)
            Assert.Contains("base_tipo=A01-1A2A", File.ReadAllText(web.RegistroPosts))
        Finally
            RutaDialogo = Nothing
            EnUI(Sub() If isOpen("frmGrid1") Then Formas.frmGrid1.Close())
        End Try
    End Sub

    ' Reforms (H03): the surface of each room, the works done in each and their share there
    ' take the place of the single surface and the questions; modTDB prices the items from them.
    <Fact>
    Public Sub Asistente_de_reformas_usa_superficies_y_trabajos()
        IniciarTrasLicencia()
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "Reforma.pm7")
        Try
            EnUI(Sub()
                     If isOpen("frmGrid1") Then Formas.frmGrid1.Close()
                     Formas.frmMain.mnuFileAuto.PerformClick()
                     GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Formas.frmInitAuto.btPruebas, {EventArgs.Empty})
                     Pulsar(Formas.frmIndexAuto.tsOpciones1, "H")
                     Pulsar(Formas.frmIndexAuto.tsOpciones1, "03")
                     Pulsar(Formas.frmOptionsAuto.tsOpciones1, "1A")
                     Assert.Equal("H/H03/H03-1A.tdb", ruta_tipo)
                     ' Kitchen 10 m2, bathroom 5 m2
                     Formas.frmSupsAuto.dgSuperficies.Rows(0).Cells(1).Value = "10"
                     Formas.frmSupsAuto.dgSuperficies.Rows(1).Cells(1).Value = "5"
                     Formas.frmSupsAuto.btSiguiente.PerformClick()
                     ' Old tiles off in both rooms (half of the kitchen's), new tiles in the bathroom.
                     With Formas.frmWorksAuto.dgTrabajos
                         .Rows(0).Cells("a").Value = True : .Rows(0).Cells("b").Value = True : .Rows(1).Cells("b").Value = True
                     End With
                     Formas.frmWorksAuto.btSiguiente.PerformClick()
                     With Formas.frmQuestionsAuto.FlexGrid
                         .SetData(1, 5, 0.5D) : .SetData(1, 6, 1D) : .SetData(2, 6, 1D)
                     End With
                     Formas.frmQuestionsAuto.btSiguiente.PerformClick()
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     CType(Formas.frmQualitiesAuto.tsCalidades1.Items(1), ToolStripComboBox).SelectedIndex = 1
                     RutaDialogo = ruta
                     Formas.frmQualitiesAuto.btSiguiente.PerformClick()
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     Assert.Equal(ruta, pmt.rutaOriginal)
                     Assert.Equal("H03", pmt.GetOtrosDatos("baseTipo", ""))
                     Assert.True(pmt.ExisteConcepto("ALI-GRES"))
                     Assert.False(pmt.ExisteConcepto("ALI-AZ"))
                     ' 10 x (50% x 10 m2 + 100% x 5 m2) + 40 x 100% x 5 m2 + 2 x 15 m2
                     Assert.Equal(330D, pmt.totalTipo)
                     Assert.Equal("15", pmt.GetOtrosDatos("supConstruida", ""))
                 End Sub)
        Finally
            RutaDialogo = Nothing
            EnUI(Sub() If isOpen("frmGrid1") Then Formas.frmGrid1.Close())
        End Try
    End Sub

    ' The wizard's gate: a server that serves no automatics shows its notice, no answer is a connection error;
    ' the wizard stays closed either way.
    <Fact>
    Public Sub Sin_automaticos_el_asistente_no_abre()
        IniciarTrasLicencia()
        Dim ver As String = Path.Combine(web.Carpeta, "www.vendor.example", "app", "web", "ver_auto")
        Dim original As String = File.ReadAllText(ver)
        Try
            Mensajes.Clear()
            File.WriteAllText(ver, "<2016>")
            EnUI(Sub() Formas.frmMain.mnuFileAuto.PerformClick())
            File.Delete(ver)
            EnUI(Sub() Formas.frmMain.mnuFileAuto.PerformClick())
            Assert.Equal(2, Mensajes.Count)
            Assert.Contains("no están disponibles", Mensajes(0))
            Assert.Contains("Error de conexión", Mensajes(1))
            ' The wizard closes itself through BeginInvoke: its pending close runs first.
            Esperar(500)
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Name = "frmInitAuto" And f.Visible)
        Finally
            File.WriteAllText(ver, original)
        End Try
    End Sub

    ' A budget chosen on a server's disk (\\...) is refused: an existing file there, whose overwrite was confirmed, stays.
    <Fact>
    Public Sub Automatico_en_disco_de_servidor_deja_el_archivo_existente()
        IniciarTrasLicencia()
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "Auto.pm7")
        File.WriteAllText(ruta, "presupuesto")
        ' The file named as the Windows dialog gives a share's file; MONO_IOMAP maps \\tmp\... to /tmp/...
        Dim compartido As System.ComponentModel.CancelEventHandler = Sub(s, e) Formas.frmMain.sfdGuardar.FileName = "\" & ruta.Replace("/", "\")
        Try
            Mensajes.Clear()
            Respuesta = DialogResult.Yes
            RutaDialogo = ruta
            EnUI(Sub()
                     AddHandler Formas.frmMain.sfdGuardar.FileOk, compartido
                     CrearPresupuestoAutomatico()
                 End Sub)
            Assert.Contains("servidores", Mensajes.Last)
            Assert.True(File.Exists(ruta))
        Finally
            EnUI(Sub() RemoveHandler Formas.frmMain.sfdGuardar.FileOk, compartido)
            RutaDialogo = Nothing
            Respuesta = DialogResult.OK
        End Try
    End Sub

    ' Help > browse automatics opens the list over frmInitAuto, which stays locked meanwhile.
    <Fact>
    Public Sub Consultar_automaticos_muestra_la_lista()
        IniciarTrasLicencia()
        Try
            EnUI(Sub()
                     Formas.frmMain.mnuHelpConsultarAuto.PerformClick()
                     Assert.True(isOpen("frmGetAuto"))
                     Assert.False(Formas.frmInitAuto.Enabled)
                     Formas.frmGetAuto.Close()
                     Assert.True(Formas.frmInitAuto.Enabled)
                 End Sub)
        Finally
            EnUI(Sub()
                     If isOpen("frmGetAuto") Then Formas.frmGetAuto.Close()
                     If isOpen("frmInitAuto") Then Formas.frmInitAuto.Close()
                 End Sub)
        End Try
    End Sub

    ' The OA listing lists the options an automatic budget was made with.
    <Fact>
    Public Sub Listado_de_opciones_del_automatico()
        IniciarTrasLicencia()
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "Auto.pm7")
        Dim anterior As clsPMTv8 = pmt
        Dim p As New clsPMTv8(ruta, ruta)
        Try
            p.SetOtrosDatos("baseTipo", "A01")
            p.SetOtrosDatos("opciones_auto", "<OPCIONES><OPCION 0>Viviendas ( 1 vivienda unifamiliar ) </OPCION 0><OPCION 1>Tipología : Aislada</OPCION 1></OPCIONES><CALIDADES><CALIDAD 1> 1. Carpintería exterior: Aluminio</CALIDAD 1></CALIDADES>")
            pmt = p
            EnUI(Sub() Formas.frmMain.mnuViewOpcionesAuto.PerformClick())
            Dim datos As List(Of String) = informe_ds.Tables("Opciones").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("datos"))).ToList
            Assert.Contains("Tipología : Aislada", datos)
            Assert.Contains(datos, Function(d) d.Contains("Carpintería exterior: Aluminio"))
            Assert.Equal("A01", informe_ds.Tables("otrosDatos").Rows(0)("baseTipo"))
        Finally
            EnUI(Sub() If isOpen("frmReportViewer") Then Formas.frmReportViewer.Close())
            p.Cerrar()
            pmt = anterior
        End Try
    End Sub

    ' Help > Update compares the program's version with the server's.
    <Fact>
    Public Sub Actualizar_avisa_solo_de_una_version_nueva()
        IniciarTrasLicencia()
        Dim ver As String = Path.Combine(web.Carpeta, "www.downloads.example", "v9", "2017", "version")
        Dim original As String = File.ReadAllText(ver)
        ' The version the program reads (its entry assembly's; the test host's here).
        Dim actual As Version = Reflection.Assembly.GetEntryAssembly().GetName().Version
        Try
            Mensajes.Clear()
            Respuesta = DialogResult.No
            File.WriteAllText(ver, actual.Major & "." & actual.Minor & "." & actual.Build)
            EnUI(Sub() Formas.frmMain.mnuHelpActualizar.PerformClick())
            Assert.False(pendiente_actualizacion)
            File.WriteAllText(ver, actual.Major & "." & (actual.Minor + 1) & ".0")
            EnUI(Sub() Formas.frmMain.mnuHelpActualizar.PerformClick())
            Assert.True(pendiente_actualizacion)
            Assert.Equal(2, Mensajes.Count)
            Assert.Contains("está actualizada", Mensajes(0))
            Assert.Contains("disponible la versión " & actual.Major & "." & (actual.Minor + 1) & ".0", Mensajes(1))
        Finally
            Respuesta = DialogResult.OK
            pendiente_actualizacion = False
            File.WriteAllText(ver, original)
        End Try
    End Sub

End Class
