Imports Xunit

Public Class InicioTests

    ' J01/J02: without a key the start stops at the registration window, which refuses a wrong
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

    ' J01: past the licence check, /z opens the main window with the scratch bases ready.
    <Fact>
    Public Sub Tras_la_licencia_z_abre_la_ventana_principal()
        IniciarTrasLicencia("/z")
        EnUI(Sub()
                 Assert.True(Formas.frmMain.Visible)
                 Assert.True(My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "/Temp/xp.pm7"))
             End Sub)
    End Sub

    ' J01: with no argument, the start menu is shown while showMenuInicial is "SI".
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
End Class
