Imports System.IO
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Drives the Excel import wizard end to end, from the main menu through its three forms. It then
''' checks the CfgXLS settings it stores and the command it launches through the .xls file
''' association.
''' </summary>
Public Class ExcelTests

    ' The cells entered are stored in CfgXLS and the command registered for .xls is launched with
    ' the import template (a script stands in for Excel).
    <Fact>
    Public Sub Importar_de_Excel_guarda_las_celdas_y_abre_la_plantilla()
        IniciarTrasLicencia()
        Dim dir As String = CarpetaTemporal()
        Dim hoja As String = Path.Combine(dir, "Obra.xls")
        File.WriteAllText(hoja, "")
        Dim lanzado As String = Path.Combine(dir, "lanzado.txt")
        Dim orden As String = Path.Combine(dir, "excel.sh")
        File.WriteAllText(orden, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > " & lanzado & vbLf)
        ' Waiting for chmod makes the script executable before it is registered and run as the
        ' open command.
        Process.Start("chmod", "+x " & orden).WaitForExit()
        Dim guardados = GetAllSettings("NORNEDOR", "CfgXLS")
        Dim xls As RegistryKey = Registry.ClassesRoot.OpenSubKey(".xls")
        Dim tipoAnterior As Object = If(xls Is Nothing, Nothing, xls.GetValue(""))
        Try
            ' Points .xls at a test type whose open command is the script, so the launch at the
            ' end of the import runs the script.
            Registry.ClassesRoot.CreateSubKey(".xls").SetValue("", "BrateToPrueba.Sheet")
            Registry.ClassesRoot.CreateSubKey("BrateToPrueba.Sheet\shell\open\command").SetValue("", orden)
            RutaDialogo = hoja
            EnUI(Sub()
                     Formas.frmMain.mnuFileImportarExcel.PerformClick()
                     With Formas.frmExcel_Capitulos
                         .tbCodigoCapitulo.Text = "a7" : .tbTextoCapitulo.Text = "B7" : .tbImporteCapitulo.Text = ""
                         .tbCodigoSubcapitulo.Text = "" : .tbTextoSubcapitulo.Text = "" : .tbImporteSubcapitulo.Text = ""
                         .btContinuar.PerformClick()
                     End With
                     With Formas.frmExcel_Partidas
                         .tbCodigo.Text = "a9" : .tbUnidades.Text = "" : .tbTextoCorto.Text = "C9" : .tbTextoLargo.Text = ""
                         .tbMedicion.Text = "E9" : .tbPrecio.Text = "F9" : .tbImporte.Text = "" : .cbTieneDP.Checked = False
                         .btContinuar.PerformClick()
                     End With
                     With Formas.frmExcel_Mediciones
                         .tbComentario.Text = "" : .tbUnidades.Text = "" : .tbLongitud.Text = "" : .tbAnchura.Text = "" : .tbAltura.Text = "" : .tbParcial.Text = ""
                         .btContinuar.PerformClick()
                     End With
                     ' The import hands over to Excel and closes the program: the close is held
                     ' back here (its timer) so the test host lives on.
                     Formas.frmMain.Timer1.Enabled = False
                 End Sub)
            ' The wizard's forms must leave the UI thread free (for the program's close).
            Assert.True(Threading.Tasks.Task.Run(Sub() Esperar(300)).Wait(10000), "UI thread blocked after the wizard")
            Assert.Equal("A7", GetSetting("NORNEDOR", "CfgXLS", "celda_codigo_capitulo", ""))
            Assert.Equal("B7", GetSetting("NORNEDOR", "CfgXLS", "celda_texto_capitulo", ""))
            Assert.Equal("NO", GetSetting("NORNEDOR", "CfgXLS", "con_subcapitulos", ""))
            Assert.Equal("A9", GetSetting("NORNEDOR", "CfgXLS", "celda_codigo_partida", ""))
            Assert.Equal("F9", GetSetting("NORNEDOR", "CfgXLS", "celda_precio_partida", ""))
            Assert.Equal("NO", GetSetting("NORNEDOR", "CfgXLS", "con_mediciones", ""))
            Assert.Equal(hoja, GetSetting("NORNEDOR", "CfgXLS", "ruta_presupuesto", ""))
            For i As Integer = 1 To 50
                If File.Exists(lanzado) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.EndsWith("/Plantillas/plantillaXLS_PMT 2017v10.0.xls", File.ReadAllText(lanzado).Trim)
        Finally
            RutaDialogo = Nothing
            ' Passing False makes a missing key no error.
            Registry.ClassesRoot.DeleteSubKeyTree("BrateToPrueba.Sheet", False)
            If tipoAnterior Is Nothing Then
                Registry.ClassesRoot.DeleteSubKeyTree(".xls", False)
            Else
                Registry.ClassesRoot.CreateSubKey(".xls").SetValue("", tipoAnterior)
            End If
            ' DeleteSetting throws when the section is absent, so the failure is swallowed and
            ' restoring still runs.
            Try
                DeleteSetting("NORNEDOR", "CfgXLS")
            Catch ex As Exception
            End Try
            If guardados IsNot Nothing Then
                ' guardados is an n×2 array of key (column 0) and value (column 1); with two saved
                ' settings, i runs 0 to 1.
                For i As Integer = 0 To guardados.GetUpperBound(0)
                    SaveSetting("NORNEDOR", "CfgXLS", guardados(i, 0), guardados(i, 1))
                Next
            End If
        End Try
    End Sub

End Class
