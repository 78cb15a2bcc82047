Imports System.IO
Imports Xunit

Public Class DalrodexTests

    ''' <summary>
    ''' The start with the super-user argument after the licence check: the start menu, then the
    ''' main window, whose menus show the (DALRODEX) tools. The flag is cleared again by Terminar.
    ''' </summary>
    Private Shared Sub IniciarSuperUsuario(Optional ByVal argumento As String = "<superuser-argument>")
        IniciarTrasLicencia(argumento)
        EnUI(Sub()
                 Assert.True(version_super_usuario Or version_desarrolladores)
                 If isOpen("frmStart") Then Formas.frmStart.btPrincipal.PerformClick()
                 Formas.frmMain.InicializarMenusBotones()
                 Assert.True(Formas.frmMain.mnuDALRODEX.Available)
             End Sub)
    End Sub

    Private Shared Sub Terminar()
        Respuesta = DialogResult.OK
        EnUI(Sub()
                 For Each nombre As String In {"frmGrid1", "frmDetailsAuto", "frmReportViewer", "frmAbout", "frmWeb", "frmBaseCheck"}
                     If isOpen(nombre) Then Application.OpenForms(nombre).Close()
                 Next
                 version_super_usuario = False
                 version_desarrolladores = False
             End Sub)
    End Sub

    ''' <summary>A budget made by BaseTests.CrearArchivo, opened in frmGrid1 as the program opens one.</summary>
    Private Shared Function AbrirObra(ByVal dir As String, ByVal extension As String) As String
        Dim ruta As String = Path.Combine(dir, "A01-XYZ" & extension)
        BaseTests.CrearArchivo(ruta, False, True)
        EnUI(Sub() AbrirPresupuesto(ruta))
        Esperar(300)
        Return ruta
    End Function

    ' "Comprobar integridad del presupuesto actual" logs an item that hangs from no chapter
    ' in <budget>.inf and marks it unused.
    <Fact>
    Public Sub Integridad_del_presupuesto_anota_la_partida_sin_padre()
        IniciarSuperUsuario()
        Try
            Dim ruta As String = AbrirObra(CarpetaTemporal(), ".pm7")
            EnUI(Sub()
                     Dim c As clsConcepto = pmt.Concepto(pmt.CrearNuevoConcepto())
                     c.SetDataString("codigo", "X99")
                     c.SetDataString("textocorto", "Perdida")
                     c.SetDataInteger("uso", 1)
                     pmt.UpdateDataSet("Conceptos")
                     Formas.frmMain.mnuDALRODEX_ComprobarIntegridadPresupuesto.Enabled = True
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_ComprobarIntegridadPresupuesto.PerformClick()
                 End Sub)
            Esperar(300)
            Assert.Contains("Partida pérdida (sin padre): X99", File.ReadAllText(ruta & ".inf"))
            Assert.Contains(Mensajes, Function(m) m.Contains(ruta & ".inf")) ' the message names the file written
            EnUI(Sub() Assert.Equal(0, pmt.Concepto("X99").GetDataInteger("uso")))
        Finally
            Terminar()
        End Try
    End Sub

    ' The check deletes, when asked, the certification lines whose item is gone, keeps those
    ' with a negative partida, and gives the menus back, also when it stops at a 6.0.1 budget.
    <Fact>
    Public Sub Integridad_del_presupuesto_borra_solo_las_lineas_perdidas()
        IniciarSuperUsuario()
        Try
            Dim ruta As String = AbrirObra(CarpetaTemporal(), ".pm7")
            EnUI(Sub()
                     pmt.Ejecutar("INSERT INTO LineasCertificacion ([idx], [partida], [posicion], [parcial]) VALUES (9001, 99999, 1, 2)")
                     pmt.Ejecutar("INSERT INTO LineasCertificacion ([idx], [partida], [posicion], [parcial]) VALUES (9002, -5, 1, 3)")
                     Respuesta = DialogResult.Yes
                     Formas.frmMain.mnuDALRODEX_ComprobarIntegridadPresupuesto.Enabled = True
                     Formas.frmMain.mnuDALRODEX_ComprobarIntegridadPresupuesto.PerformClick()
                 End Sub)
            Esperar(300)
            Assert.Contains("Linea de certificación perdida: 9001", File.ReadAllText(ruta & ".inf"))
            EnUI(Sub()
                     Assert.True(Formas.frmMain.msMainMenu.Enabled)
                     Dim cmd = pmt.cnn.CreateCommand()
                     cmd.CommandText = "SELECT COUNT(*) FROM LineasCertificacion WHERE [idx]=9001 OR [idx]=9002"
                     Assert.Equal(1, CInt(cmd.ExecuteScalar))
                     cmd.CommandText = "SELECT partida FROM LineasCertificacion WHERE [idx]=9002"
                     Assert.Equal(-5L, CLng(cmd.ExecuteScalar))
                     pmt.Ejecutar("INSERT INTO LineasMedicion ([idx], [partida], [posicion], [parcial]) VALUES (0, -5, 1, 1)")
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_ComprobarIntegridadPresupuesto.PerformClick()
                     Assert.Contains(Mensajes, Function(m) m.Contains("6.0.1"))
                     Assert.True(Formas.frmMain.msMainMenu.Enabled)
                 End Sub)
        Finally
            Terminar()
        End Try
    End Sub

    ' "Comprobar integridad de la base de precios" opens frmBaseCheck; left, it is kept with
    ' its results and "Ver errores" brings it back with the environment off. The menu shows it again with
    ' the summary read anew; the base closed, the window and "Ver errores" go.
    <Fact>
    Public Sub Ver_errores_vuelve_a_la_comprobacion_de_la_base()
        IniciarSuperUsuario()
        Try
            Dim ruta As String = Path.Combine(CarpetaTemporal(), "BASE.pm7")
            BaseTests.CrearArchivo(ruta, True)
            EnUI(Sub() AbrirPresupuesto(ruta))
            Esperar(300)
            EnUI(Sub()
                     Formas.frmMain.mnuDALRODEX_ComprobarIntegridadBase.Enabled = True
                     Formas.frmMain.mnuDALRODEX_ComprobarIntegridadBase.PerformClick()
                     Formas.frmBaseCheck.btCerrar.PerformClick()
                 End Sub)
            Esperar(200)
            EnUI(Sub()
                     Assert.False(Formas.frmBaseCheck.Visible)
                     Assert.True(Formas.frmMain.btVerPruebas.Visible)
                     Assert.True(Formas.frmMain.msMainMenu.Enabled)
                     Formas.frmMain.btVerPruebas.PerformClick()
                     Assert.True(Formas.frmBaseCheck.Visible)
                     Assert.Contains("Conceptos: 4", Formas.frmBaseCheck.tbResultado.Text)
                     Assert.False(Formas.frmMain.msMainMenu.Enabled)
                     Formas.frmBaseCheck.btCerrar.PerformClick()
                     pmt.CrearNuevoConcepto()
                     Formas.frmMain.mnuDALRODEX_ComprobarIntegridadBase.PerformClick()
                     Assert.Contains("Conceptos: 5", Formas.frmBaseCheck.tbResultado.Text)
                     Dim ventana As Form = Formas.frmBaseCheck
                     ventana.Close()
                     Formas.frmGrid1.Close()
                     Assert.True(ventana.IsDisposed)
                     Assert.False(Formas.frmMain.btVerPruebas.Visible)
                 End Sub)
        Finally
            Terminar()
        End Try
    End Sub

    ' "Revisar condiciones y fórmulas" reports each bad formula and condition with its parent
    ' and child, and passes over good ones.
    <Fact>
    Public Sub Revisar_condiciones_informa_de_las_mal_formadas()
        IniciarSuperUsuario()
        Try
            AbrirObra(CarpetaTemporal(), ".pm7")
            EnUI(Sub()
                     Dim desc As clsDescomposicion = pmt.Concepto("C02").Descomposicion
                     pmt.Partida(CLng(desc.data_view(0)("idx"))).SetDataString("formula", "2+*3")
                     pmt.Partida(CLng(desc.data_view(1)("idx"))).SetDataString("condiciones", "[S>")
                     pmt.Partida(CLng(pmt.Concepto("C01").Descomposicion.data_view(0)("idx"))).SetDataString("formula", "S*2")
                     pmt.UpdateDataSet("Descomposiciones")
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_RevisarCondiciones.PerformClick()
                     Assert.Single(Mensajes, Function(m) m.StartsWith("Fórmula:"))
                     Assert.Contains(Mensajes, Function(m) m.StartsWith("Fórmula: 2+*3") And m.Contains("Hijo:E02"))
                     Assert.Contains(Mensajes, Function(m) m.StartsWith("Condición: [S>") And m.Contains("Padre: C02"))
                 End Sub)
        Finally
            Terminar()
        End Try
    End Sub

    ' Developer tools (started with the developer argument): "Ver partidas del presupuesto
    ' automático" lists the chapters that hold items.
    <Fact>
    Public Sub Partidas_del_presupuesto_automatico_se_listan()
        IniciarSuperUsuario("<developer-argument>")
        Try
            AbrirObra(CarpetaTemporal(), ".pm7")
            EnUI(Sub()
                     Formas.frmMain.mnuDALRODEX_VerPartidas.Enabled = True
                     Formas.frmMain.mnuDALRODEX_VerPartidas.PerformClick()
                     Dim codigos = informe_ds.Tables("Capitulos").Rows.Cast(Of DataRow).Select(Function(r) r("codigo").ToString).ToList
                     Assert.Equal(New String() {"C01", "C02"}, codigos.OrderBy(Function(x) x).ToArray)
                     Assert.Equal(3, informe_ds.Tables("PartidasCapitulos").Rows.Count)
                 End Sub)
        Finally
            Terminar()
        End Try
    End Sub

    ' "Probar presupuesto automático" writes the type's tables as XML beside it and opens
    ' the optimiser for the type named by the title.
    <Fact>
    Public Sub Probar_presupuesto_automatico_escribe_sus_tablas()
        IniciarSuperUsuario("<developer-argument>")
        Try
            Dim dir As String = CarpetaTemporal()
            AbrirObra(dir, ".tdb")
            EnUI(Sub()
                     pmt.Ejecutar("INSERT INTO Preguntas VALUES (1, 'P01', 'Superficie de la vivienda')")
                     Formas.frmMain.mnuDALRODEX_ProbarPresupuesto.Enabled = True
                     Formas.frmMain.mnuDALRODEX_ProbarPresupuesto.PerformClick()
                     Assert.Equal("A/A01/A01-XYZ.tdb", ruta_tipo)
                 End Sub)
            Assert.Contains("Superficie de la vivienda", File.ReadAllText(Path.Combine(dir, "Preguntas.xml")))
            Assert.True(File.Exists(Path.Combine(dir, "OtrosDatos.xml")))
            Assert.True(File.Exists(Path.Combine(dir, "Calidades.xml")))
        Finally
            Terminar()
        End Try
    End Sub

    ' "Operaciones especiales" needs the parametric DLL (32-bit Windows); without it the
    ' routine ends with its message and the budget stays as it was.
    <Fact>
    Public Sub Base_completa_sin_la_DLL_acaba_sin_romper()
        IniciarSuperUsuario()
        Try
            AbrirObra(CarpetaTemporal(), ".pm7")
            EnUI(Sub()
                     pmt.SetOtrosDatos("descripParamDLL", "/no/existe/param.dll")
                     Mensajes.Clear()
                     Formas.frmMain.mnuDALRODEX_OperacionesEspeciales.PerformClick()
                     Assert.Contains("Finalizado", Mensajes)
                     Assert.Equal("Concepto E01", pmt.Concepto("E01").GetDataTextoCorto)
                 End Sub)
        Finally
            Terminar()
        End Try
    End Sub

    ' Help > "Guía del usuario" hands the guide already in <app>\Ayuda, not downloaded again, to xdg-open.
    <Fact>
    Public Sub Guia_del_usuario_abre_el_archivo_local()
        IniciarTrasLicencia("/z")
        Dim ayuda As String = Path.Combine(My.Application.Info.DirectoryPath, "Ayuda")
        Dim guia As String = Path.Combine(ayuda, "Guía del Usuario NORNEDOR 2017v10.0.pdf")
        Directory.CreateDirectory(ayuda)
        File.WriteAllText(guia, "%PDF")
        File.Delete(XdgOpen)
        Try
            EnUI(Sub() Formas.frmMain.mnuHelpContents.PerformClick())
            For i As Integer = 1 To 50
                If File.Exists(XdgOpen) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(guia & vbLf, File.ReadAllText(XdgOpen))
            Assert.Equal("%PDF", File.ReadAllText(guia))
        Finally
            File.Delete(guia)
        End Try
    End Sub

    ' Help > "Acerca de NORNEDOR" shows the version, the product's serial and the user id.
    <Fact>
    Public Sub Acerca_de_muestra_la_version()
        IniciarTrasLicencia("/z")
        Dim clave As String = GetSetting("NORNEDOR", "CfgUser", "v9Key", "")
        ' A placeholder serial for display only (no valid key): the about box formats what is stored.
        SaveSetting("NORNEDOR", "CfgUser", "v9Key", "ABCD1234EFGH5678")
        Try
            EnUI(Sub()
                     Formas.frmMain.mnuHelpAbout.PerformClick()
                     Assert.Equal(version_completa, Formas.frmAbout.lblVersion.Text)
                     Assert.Equal("Número de serie del producto: ABCD-1234-EFGH-5678", Formas.frmAbout.lbNumeroSerie.Text)
                     Assert.Equal("Incorpora la base de precios " & VER_PREOC, Formas.frmAbout.lblPREOC.Text)
                 End Sub)
        Finally
            SaveSetting("NORNEDOR", "CfgUser", "v9Key", clave)
            Terminar()
        End Try
    End Sub
End Class
