Imports System.IO
Imports Xunit

''' <summary>
''' Tests that open a budget file directly through clsPMTv8; each opens Obra.pm7 in the folder
''' CarpetaTemporal gives and calls Cerrar in Finally so the file is released.
''' </summary>
Public Class OleDbJobsTests

    ' A new budget file gets the tables every budget has.
    <Fact>
    Public Sub Presupuesto_nuevo_tiene_sus_tablas()
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "Obra.pm7")
        Dim p As New clsPMTv8(ruta, ruta)
        Try
            ' Each table only has to answer a query: COUNT(*) returns one row even for an empty
            ' table, so a missing table shows up as an exception from ExecuteScalar.
            For Each tabla As String In {"Conceptos", "Descomposiciones", "LineasMedicion", "LineasCertificacion", "OtrosDatos", "Hitos",
                                         "CambiosDH", "HistoricoDeshacer", "Variables", "PlanTiempos", "IncidenciasPC", "Entidades",
                                         "Adjuntos", "IrA", "Deshacer", "Historico"}
                Dim cmd = p.cnn.CreateCommand()
                cmd.CommandText = "SELECT COUNT(*) AS total FROM " & tabla
                Assert.NotNull(cmd.ExecuteScalar())
            Next
            ' A newly created file is expected to already carry a non-empty version entry.
            Assert.NotEqual("", p.GetOtrosDatos("versionNORNEDOR", ""))
        Finally
            p.Cerrar()
        End Try
    End Sub

    ' A concept written through the program is there after closing and opening again.
    <Fact>
    Public Sub Concepto_guardado_se_lee_al_reabrir()
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "Obra.pm7")
        Dim p As New clsPMTv8(ruta, ruta)
        Dim c As clsConcepto = p.Concepto(p.CrearNuevoConcepto())
        c.SetDataString("codigo", "E04HA")
        c.SetDataString("textocorto", "Hormigón HA-25 en zapatas")
        c.SetDataDecimal("precio", 87.45D)
        c.SetDataBoolean("esCap", False)
        ' The concept is written with UpdateDataSet before Cerrar, because the checks below read
        ' it back through a second instance on the same file.
        p.UpdateDataSet("Conceptos")
        p.Cerrar()

        Dim otra As New clsPMTv8(ruta, ruta)
        Try
            Assert.True(otra.ExisteConcepto("E04HA"))
            Dim leido As clsConcepto = otra.Concepto("E04HA")
            Assert.Equal("Hormigón HA-25 en zapatas", leido.GetDataTextoCorto())
            ' The price comes back as a string and is converted, so the check compares values
            ' rather than text formats.
            Assert.Equal(87.45D, CDec(leido.GetDataString("precio")))
            Assert.False(leido.esCapitulo)
        Finally
            otra.Cerrar()
        End Try
    End Sub

    ' A listing builds its scratch base (ADOX) and loads its tables from it.
    <Fact>
    Public Sub Listado_crea_su_base_de_trabajo()
        IniciarTrasLicencia()
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "Obra.pm7")
        ' The listing works on the shared pmt, so it is pointed at this budget and the previous
        ' one is restored in Finally.
        Dim anterior As clsPMTv8 = pmt
        Dim p As New clsPMTv8(ruta, ruta)
        Try
            Dim capitulo As clsConcepto = p.Concepto(p.CrearNuevoConcepto())
            capitulo.SetDataString("codigo", "01#")
            capitulo.SetDataString("textocorto", "Cimentación")
            capitulo.SetDataBoolean("esCap", True)
            p.UpdateDataSet("Conceptos")
            ' Parent 0 at position 1 puts the chapter at the top level, as its first child.
            p.CrearNuevaPartida(0, CLng(capitulo.GetDataString("idx")), 1)
            p.UpdateDataSet("Descomposiciones")
            pmt = p
            ' The listing takes its options from these shared variables; the chapter range 1 to 1
            ' covers the single chapter created above.
            tipo_listado = "TIPO"
            tipo_seleccion = "TODO"
            capitulo_inicial = 1
            capitulo_final = 1
            EnUI(Sub() CargarListado_ResumenMediciones())
            Assert.True(File.Exists(modFileManager.RutaLocal(ruta_informe_base)))
            For Each tabla As String In {"Capitulos", "PartidasCapitulos", "Coeficientes", "Firmas", "otrosDatos", "Preferencias", "PreferenciasSP"}
                Assert.True(informe_ds.Tables.Contains(tabla), tabla)
            Next
            Assert.Equal(1, informe_ds.Tables("otrosDatos").Rows.Count)
            Assert.Equal("01#", informe_ds.Tables("Capitulos").Rows(0)("codigo"))
        Finally
            ' The viewer the listing may have opened is closed before p, so no form keeps using
            ' the budget.
            EnUI(Sub() If isOpen("frmReportViewer") Then Formas.frmReportViewer.Close())
            p.Cerrar()
            pmt = anterior
        End Try
    End Sub

End Class
