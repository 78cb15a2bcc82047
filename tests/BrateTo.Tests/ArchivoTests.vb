Imports System.IO
Imports Xunit

Public Class ArchivoTests

    ' J03: File > New asks for a name, creates the budget with its tables and opens it in frmGrid1.
    <Fact>
    Public Sub Nuevo_presupuesto_clasico_se_crea_y_se_abre()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 RutaDialogo = dir & "/prueba"
                 Formas.frmMain.mnuFileNew.PerformClick()
             End Sub)
        Esperar(500)
        EnUI(Sub()
                 Assert.True(File.Exists(dir & "/prueba.pm7"))
                 Assert.True(isOpen("frmGrid1"))
                 Assert.Equal(dir & "/prueba.pm7", pmt.rutaOriginal)
                 Formas.frmGrid1.Close()
             End Sub)
    End Sub
End Class
