Imports Xunit

Public Class InicioTests

    ' Without a key the start stops at the registration window, which refuses a wrong
    ' key and stores nothing.
    <Fact>
    Public Sub Sin_clave_el_inicio_solo_muestra_el_alta_y_rechaza_una_clave_incorrecta()
        Dim clave As String = GetSetting("NORNEDOR", "CfgUser", "v9Key", "")
        Try
            SaveSetting("NORNEDOR", "CfgUser", "v9Key", "")
            Mensajes.Clear()
            EnUI(Sub()
                     IniciarPrograma()
                     Assert.True(Formas.frmSerial.Visible)
                     Formas.frmSerial.tbClave.Text = "ABCDEFGHIJKLMNOP"
                     Formas.frmSerial.btAceptar.PerformClick()
                     Formas.frmSerial.Hide()
                 End Sub)
            Assert.Equal("", GetSetting("NORNEDOR", "CfgUser", "v9Key", ""))
            Assert.Contains(Mensajes, Function(m) m.Contains("no es correcta"))
        Finally
            SaveSetting("NORNEDOR", "CfgUser", "v9Key", clave)
        End Try
    End Sub

    ' Past the licence check, /z opens the main window with the scratch bases ready.
    <Fact>
    Public Sub Tras_la_licencia_z_abre_la_ventana_principal()
        IniciarTrasLicencia("/z")
        EnUI(Sub()
                 Assert.True(Formas.frmMain.Visible)
                 Assert.True(My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "/Temp/xp.pm7"))
             End Sub)
    End Sub

    ' With no argument, the start menu is shown while showMenuInicial is "SI".
    <Fact>
    Public Sub Sin_argumentos_muestra_el_menu_de_inicio()
        Dim valor As String = GetSetting("NORNEDOR", "CfgUser", "showMenuInicial", "SI")
        Try
            SaveSetting("NORNEDOR", "CfgUser", "showMenuInicial", "SI")
            IniciarTrasLicencia("")
            EnUI(Sub()
                     Assert.True(Formas.frmStart.Visible)
                     Formas.frmStart.Hide()
                 End Sub)
        Finally
            SaveSetting("NORNEDOR", "CfgUser", "showMenuInicial", valor)
        End Try
    End Sub

    ' ENV: each help tip the program calls is in the Ayuda\msgTT.xml the build puts beside the
    ' executable (put here where the test host runs the program) and shows in frmAyuda.
    <Fact>
    Public Sub Cada_consejo_de_ayuda_se_muestra()
        IniciarTrasLicencia("/z")
        Dim consejos As String = My.Application.Info.DirectoryPath & "/Ayuda/msgTT.xml"
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(consejos))
        IO.File.Copy(IO.Path.GetDirectoryName(GetType(clsPMTv8).Assembly.Location) & "/Ayuda/msgTT.xml", consejos, True)
        For Each id As String In {"IntroducirCodigos", "Certificar", "BuscarTexto", "ImportarExcel", "ImprimirLogos"}
            Dim claves() As String = {"countTT_" & id, "countTT_" & id & "_S"}, valores() As String = {"8", "0"}
            Dim antes() As String = {GetSetting("NORNEDOR", "Ayuda", claves(0), "8"), GetSetting("NORNEDOR", "Ayuda", claves(1), "0")}
            Try
                For i As Integer = 0 To 1 : SaveSetting("NORNEDOR", "Ayuda", claves(i), valores(i)) : Next
                EnUI(Sub()
                         SetToolTip(id)
                         Assert.True(isOpen("frmAyuda"), id)
                         Assert.NotEqual("", Formas.frmAyuda.Label1.Text)
                         Formas.frmAyuda.Close()
                     End Sub)
            Finally
                For i As Integer = 0 To 1 : SaveSetting("NORNEDOR", "Ayuda", claves(i), antes(i)) : Next
            End Try
        Next
        IO.File.Delete(consejos)
    End Sub
End Class
