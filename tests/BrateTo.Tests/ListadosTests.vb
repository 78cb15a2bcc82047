Imports System.IO
Imports Xunit

Public Class ListadosTests

    ''' <summary>
    ''' A budget made through clsPMTv8 in a new folder, open in frmGrid1 as pmt: chapters C01 and
    ''' C02, items P01 (10 m3 at 12.5, in C01) and P02 (4 m2 at 30, in C02), each quantity measured
    ''' on a line and then certified (certification 1) through the program's own transformations.
    ''' </summary>
    Private Sub NuevoPresupuesto()
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "Obra.pm7")
        pmt = New clsPMTv8(ruta, ruta)
        num_cert = 0
        Dim ids As New Dictionary(Of String, Long)
        Dim datos(,) As String = {{"C01", "Movimiento de tierras", "", "", "", ""}, {"P01", "Excavación en zanja", "m3", "C01", "12.5", "10"},
                                  {"C02", "Albañilería", "", "", "", ""}, {"P02", "Fábrica de ladrillo", "m2", "C02", "30", "4"}}
        For i As Integer = 0 To datos.GetLength(0) - 1
            Dim id As Long = pmt.CrearNuevoConcepto()
            Dim c As clsConcepto = pmt.Concepto(id)
            c.SetDataString("codigo", datos(i, 0))
            c.SetDataString("textocorto", datos(i, 1))
            c.SetDataString("ud", datos(i, 2))
            c.SetDataBoolean("esCap", datos(i, 3) = "")
            If datos(i, 3) <> "" Then c.SetDataDecimal("precio", CDec(Val(datos(i, 4))))
            pmt.UpdateDataSet("Conceptos")
            ids(datos(i, 0)) = id
            Dim padre As Long = If(datos(i, 3) = "", 0, ids(datos(i, 3)))
            Dim idx As Long = pmt.CrearNuevaPartida(padre, id, If(padre = 0, pmt.Concepto(0).Descomposicion.numeroHijos, 1))
            pmt.UpdateDataSet("Descomposiciones")
            If padre <> 0 Then
                Dim partida As clsPartida = pmt.Partida(idx)
                partida.SetDataDecimal("cant_tipo", CDec(Val(datos(i, 5))))
                partida.TransformarCantidades("TR", "Copiar", "Reemplazar", False)
                partida.TransformarCantidades("RC", "Copiar", "Reemplazar", False)
            End If
        Next
        For Each codigo As String In {"P01", "P02", "C01", "C02"}
            pmt.Concepto(ids(codigo)).ActualizarImportes()
        Next
        pmt.UpdateDataSet("PMT")
        Formas.frmGrid1.Show()
    End Sub

    ''' <summary>
    ''' File > Print > the listing's menu item, then Continuar in its dialog: the viewer must open
    ''' showing the report (informe_ds is what it was given).
    ''' </summary>
    Private Sub Listar(ByVal menu As String, ByVal dialogo As String)
        EnUI(Sub()
                 informe_ds = New DataSet
                 CType(Formas.frmMain.GetType().GetProperty(menu, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Formas.frmMain), ToolStripMenuItem).PerformClick()
             End Sub)
        Esperar(200)
        EnUI(Sub()
                 Assert.True(isOpen(dialogo), dialogo)
                 Dim f As Form = Application.OpenForms(dialogo)
                 CType(f.Controls.Find("btContinuar", True)(0), Button).PerformClick()
             End Sub)
        Esperar(300)
        EnUI(Sub()
                 Assert.True(isOpen("frmReportViewer"), menu & ": " & String.Join("|", Mensajes))
                 Assert.NotNull(Formas.frmReportViewer.CrystalReportViewer1.ReportSource)
             End Sub)
    End Sub

    Private Sub Cerrar()
        EnUI(Sub()
                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                     If f.Name.StartsWith("frmReport") OrElse f.Name = "frmGrid1" OrElse f.Name = "frmMargins" Then f.Close()
                 Next
                 pmt.Cerrar()
             End Sub)
        Esperar(100)
        Respuesta = DialogResult.OK
    End Sub

    Private Function Columna(ByVal tabla As String, ByVal campo As String) As List(Of String)
        Return informe_ds.Tables(tabla).Rows.Cast(Of DataRow).Select(Function(r) Convert.ToString(r(campo), Globalization.CultureInfo.InvariantCulture)).ToList
    End Function

    ' J51 (MD) and J53 (CD): the measurement and the certification listings carry each line.
    <Fact>
    Public Sub Mediciones_y_certificacion_llegan_al_visor()
        IniciarTrasLicencia()
        Try
            EnUI(Sub() NuevoPresupuesto())
            Listar("mnuListadoMDMC", "frmReportMDMC")
            Assert.Equal({"10", "4"}, Columna("LineasMedicion", "parcial").Select(Function(v) CStr(CDec(v))).OrderByDescending(Function(v) CDec(v)))
            Cerrar()
            EnUI(Sub() NuevoPresupuesto())
            Listar("mnuListadoCDCC", "frmReportCDCC")
            Assert.Equal(2, informe_ds.Tables("LineasMedicion").Rows.Count)
            Assert.Equal({"P01", "P02"}, Columna("PartidasCapitulos", "partida").OrderBy(Function(v) v))
        Finally
            Cerrar()
        End Try
    End Sub

    ' J52 (RM) and J53 (RC): the summary sheets carry each chapter's amount.
    <Fact>
    Public Sub Resumenes_llevan_el_importe_de_cada_capitulo()
        IniciarTrasLicencia()
        Try
            For Each par As String() In {New String() {"mnuListadoRM", "frmReportRM"}, New String() {"mnuListadoRC", "frmReportRC"}}
                EnUI(Sub() NuevoPresupuesto())
                Listar(par(0), par(1))
                Assert.Equal({125D, 120D}, informe_ds.Tables("Capitulos").Rows.Cast(Of DataRow).OrderBy(Function(r) r("codigo")).Select(Function(r) CDec(r("importe"))))
                Cerrar()
            Next
        Finally
            Cerrar()
        End Try
    End Sub

    ' J56 (DD): the decomposed prices list each item of the budget.
    <Fact>
    Public Sub Descompuestos_listan_cada_partida()
        IniciarTrasLicencia()
        Try
            EnUI(Sub() NuevoPresupuesto())
            Listar("mnuListadoDD", "frmReportDD")
            Assert.Equal(2, informe_ds.Tables("LineasDescomposicion").Rows.Count)
        Finally
            Cerrar()
        End Try
    End Sub

    ' J54 (FC): the invoice of the last certification lists the budget's chapters.
    <Fact>
    Public Sub Factura_lista_lo_certificado()
        IniciarTrasLicencia()
        Try
            EnUI(Sub() NuevoPresupuesto())
            Listar("mnuListadoFC", "frmReportFC")
            Assert.Equal({"C01", "C02"}, Columna("Capitulos", "codigo").OrderBy(Function(v) v))
        Finally
            Cerrar()
        End Try
    End Sub

    ' J51: the viewer's Export > HTML writes the listing's rows to the file chosen.
    <Fact>
    Public Sub Exportar_escribe_las_filas_del_listado()
        IniciarTrasLicencia()
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "mediciones.htm")
        Try
            EnUI(Sub() NuevoPresupuesto())
            Listar("mnuListadoMDMC", "frmReportMDMC")
            EnUI(Sub()
                     RutaDialogo = ruta
                     Formas.frmReportViewer.mnuExportHTML.PerformClick()
                 End Sub)
            Esperar(300)
            Dim texto As String = File.ReadAllText(ruta)
            Assert.Contains("<td>C01</td>", texto)
            Assert.Contains("<td>C02</td>", texto)
        Finally
            Cerrar()
        End Try
    End Sub

    ' frmMargins stores the listing's margins (cm) that frmReportViewer.ConfigurarMargenes applies (twips).
    <Fact>
    Public Sub Margenes_guardados_los_aplica_el_visor()
        IniciarTrasLicencia()
        Dim anterior As String = GetSetting("NORNEDOR", "CfgImp", "margSup0", "")
        Try
            EnUI(Sub() NuevoPresupuesto())
            Listar("mnuListadoMDMC", "frmReportMDMC")
            EnUI(Sub()
                     numero_listado = 0
                     Formas.frmMargins.Show()
                     Formas.frmMargins.tbSuperior.Text = "2"
                     Formas.frmMargins.btAceptar.PerformClick()
                     Formas.frmReportViewer.ConfigurarMargenes()
                     Assert.Equal(1134, Formas.frmReportViewer.report_document.PrintOptions.Margenes.topMargin)
                 End Sub)
        Finally
            If anterior = "" Then DeleteSetting("NORNEDOR", "CfgImp", "margSup0") Else SaveSetting("NORNEDOR", "CfgImp", "margSup0", anterior)
            Cerrar()
        End Try
    End Sub

End Class
