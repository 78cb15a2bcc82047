Imports System.IO
Imports Xunit

Public Class ListadosTests

    ''' <summary>
    ''' A budget made through clsPMTv8 (at ruta, or Obra.pm7 in a new folder), open in frmGrid1 as
    ''' pmt: chapters C01 and C02 at positions 1 and 2, items P01 (10 m3 at precio, 12.5 unless given,
    ''' with textoLargo, in C01) and P02 (4 m2 at 30, in C02), each quantity measured on a line and
    ''' then certified (certification 1) through the program's own transformations.
    ''' </summary>
    Private Function NuevoPresupuesto(Optional ByVal precio As String = "12.5", Optional ByVal textoLargo As String = "", Optional ByVal ruta As String = Nothing) As String
        If ruta Is Nothing Then ruta = Path.Combine(CarpetaTemporal(), "Obra.pm7")
        pmt = New clsPMTv8(ruta, ruta)
        num_cert = 0
        Dim ids As New Dictionary(Of String, Long)
        Dim datos(,) As String = {{"C01", "Movimiento de tierras", "", "", "", ""}, {"P01", "Excavación en zanja", "m3", "C01", precio, "10"},
                                  {"C02", "Albañilería", "", "", "", ""}, {"P02", "Fábrica de ladrillo", "m2", "C02", "30", "4"}}
        For i As Integer = 0 To datos.GetLength(0) - 1
            Dim id As Long = pmt.CrearNuevoConcepto()
            Dim c As clsConcepto = pmt.Concepto(id)
            c.SetDataString("codigo", datos(i, 0))
            c.SetDataString("textocorto", datos(i, 1))
            If datos(i, 0) = "P01" Then c.SetDataString("textolargo", textoLargo)
            c.SetDataString("ud", datos(i, 2))
            c.SetDataBoolean("esCap", datos(i, 3) = "")
            If datos(i, 3) <> "" Then c.SetDataDecimal("precio", CDec(Val(datos(i, 4))))
            pmt.UpdateDataSet("Conceptos")
            ids(datos(i, 0)) = id
            Dim padre As Long = If(datos(i, 3) = "", 0, ids(datos(i, 3)))
            Dim idx As Long = pmt.CrearNuevaPartida(padre, id, If(padre = 0, pmt.Concepto(0).Descomposicion.numeroHijos + 1, 1))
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
        Return ruta
    End Function

    ''' <summary>
    ''' File > Print > the listing's menu item (or "form.control" clicked), then Continuar in its
    ''' dialog: unless visor is False, the viewer must open showing the report (informe_ds is what it was given).
    ''' </summary>
    Private Sub Listar(ByVal menu As String, ByVal dialogo As String, Optional ByVal visor As Boolean = True)
        EnUI(Sub()
                 informe_ds = New DataSet
                 Dim partes() As String = menu.Split("."c) ' "mnuX" (frmMain) or "form.control"
                 Dim forma As Object = If(partes.Length = 1, Formas.frmMain, CallByName(Formas, partes(0), CallType.Get))
                 CallByName(forma.GetType().GetProperty(partes.Last, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(forma), "PerformClick", CallType.Method)
             End Sub)
        Esperar(200)
        EnUI(Sub()
                 Assert.True(isOpen(dialogo), dialogo)
                 Dim f As Form = Application.OpenForms(dialogo)
                 CType(f.Controls.Find("btContinuar", True)(0), Button).PerformClick()
             End Sub)
        Esperar(300)
        If Not visor Then Exit Sub
        EnUI(Sub()
                 Assert.True(isOpen("frmReportViewer"), menu & ": " & String.Join("|", Mensajes))
                 Assert.NotNull(Formas.frmReportViewer.CrystalReportViewer1.ReportSource)
             End Sub)
    End Sub

    ''' <summary>Enters chapter C01 in frmGrid1 (it reopens at the level last shown) and selects the row of item P01, as the grid's context menu is used.</summary>
    Private Sub SeleccionarP01()
        Dim g = Formas.frmGrid1.FlexGrid
        Dim fila = Function(codigo As String) Enumerable.Range(g.Rows.Fixed, g.Rows.Count - g.Rows.Fixed).First(Function(i) g.GetDataDisplay(i, "codigo") = codigo)
        If ruta_grid1 = "/" Then
            g.Select(fila("C01"), g.Cols("codigo").Index, True)
            Formas.frmGrid1.BajarNivel()
        End If
        g.Select(fila("P01"), g.Cols("codigo").Index, True)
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

    ' MD and CD: the measurement and the certification listings carry each line.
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

    ' RM, RC and RP: the summary sheets carry each chapter's amount; the signature's bottom line
    ' is stored again as it was.
    <Fact>
    Public Sub Resumenes_llevan_el_importe_de_cada_capitulo()
        IniciarTrasLicencia()
        Try
            For Each par As String() In {New String() {"mnuListadoRM", "frmReportRM"}, New String() {"mnuListadoRC", "frmReportRC"}, New String() {"mnuListadoRP", "frmReportRP"}}
                ' An empty budget: the message, and the dialog closes, so that the next opening fills it again.
                EnUI(Sub()
                         Dim vacio As String = Path.Combine(CarpetaTemporal(), "Vacio.pm7")
                         pmt = New clsPMTv8(vacio, vacio)
                         Formas.frmGrid1.Show()
                         CType(Formas.frmMain.GetType().GetProperty(par(0), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Formas.frmMain), ToolStripMenuItem).PerformClick()
                     End Sub)
                Esperar(300)
                EnUI(Sub() Assert.False(isOpen(par(1)), par(1)))
                Cerrar()
                EnUI(Sub()
                         NuevoPresupuesto()
                         pmt.UpdateOtrosDatos("firmaITop", "EL ARQUITECTO,")
                         pmt.UpdateOtrosDatos("firmaIBottom", "Fdo. Ana")
                     End Sub)
                Listar(par(0), par(1))
                Assert.Equal({125D, 120D}, informe_ds.Tables("Capitulos").Rows.Cast(Of DataRow).OrderBy(Function(r) r("codigo")).Select(Function(r) CDec(r("importe"))))
                Assert.Equal("Fdo. Ana", pmt.GetOtrosDatos("firmaIBottom", ""))
                Cerrar()
            Next
        Finally
            Cerrar()
        End Try
    End Sub

    ' LC1: the combined summary + measurements listing gives its main part its own rows, with the open
    ' budget's heading data, not the listing's before (budget B's, "Cliente B", no percentages).
    <Fact>
    Public Sub Listado_conjunto_lleva_sus_datos_en_la_parte_principal()
        IniciarTrasLicencia()
        Dim anterior As String = GetSetting("NORNEDOR", "Variables", "con_porcentajes1", "SI")
        Try
            For Each cab1 As String In {"Cliente B", "Comunidad A"}
                EnUI(Sub()
                         NuevoPresupuesto(ruta:=Path.Combine(CarpetaTemporal(), cab1.Last & ".pm7"))
                         pmt.UpdateOtrosDatos("cab1", cab1)
                         SaveSetting("NORNEDOR", "Variables", "con_porcentajes1", If(cab1 = "Comunidad A", "SI", "NO"))
                     End Sub)
                Listar("mnuListadoLC", "frmReportRM")
                EnUI(Sub()
                         Dim informe = CType(Formas.frmReportViewer.CrystalReportViewer1.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
                         Dim principal() As String = informe.TextoInforme().Split({"== "}, StringSplitOptions.None)(0).Split({vbCrLf, vbLf}, StringSplitOptions.None)
                         Assert.StartsWith("1" & vbTab & pmt.titulo & vbTab & cab1 & vbTab, principal(Array.IndexOf(principal, "[otrosDatos]") + 2))
                         Assert.StartsWith((cab1 = "Comunidad A").ToString, principal(Array.IndexOf(principal, "[Preferencias]") + 2))
                     End Sub)
                Cerrar()
            Next
        Finally
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes1", anterior)
            Cerrar()
        End Try
    End Sub

    ' DD: the decomposed prices list each item of the budget.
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

    ' FC: the invoice of the last certification lists the budget's chapters.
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

    ' The viewer's Export > HTML writes the listing's rows to the file chosen.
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

    ' NTCI: the offer carries each item's amount and each chapter's summary line.
    <Fact>
    Public Sub Oferta_NTCI_lleva_partidas_y_resumen()
        IniciarTrasLicencia()
        Dim clientes As String = GetSetting("NORNEDOR", "NTCI", "ntci.base_clientes", Nothing)
        Try
            EnUI(Sub() NuevoPresupuesto())
            Listar("mnuListadoNTCI", "frmReportNTCI")
            Dim filas = informe_ds.Tables("PartidasCapitulos").Rows.Cast(Of DataRow)
            Assert.Equal(125D, CDec(filas.Single(Function(r) r("textocorto").ToString = "Excavación en zanja")("importe")))
            Assert.Equal({125D, 120D}, filas.Where(Function(r) r("idCap").ToString = "0").Select(Function(r) CDec(r("importe"))))
        Finally
            If clientes Is Nothing Then DeleteSetting("NORNEDOR", "NTCI") Else SaveSetting("NORNEDOR", "NTCI", "ntci.base_clientes", clientes)
            Cerrar()
        End Try
    End Sub

    ' IP and AP: the item details and the contradictory price record take the item selected in frmGrid1;
    ' the signature's bottom line is stored again as it was.
    <Fact>
    Public Sub Detalles_y_precio_contradictorio_de_la_partida_seleccionada()
        IniciarTrasLicencia()
        Try
            For Each par As String() In {New String() {"mnuListadoIP", "frmReportIP"}, New String() {"mnuListadoAP", "frmReportAP"}}
                EnUI(Sub() NuevoPresupuesto())
                Esperar(200)
                EnUI(Sub()
                         SeleccionarP01()
                         pmt.UpdateOtrosDatos("firmaITop", "EL ARQUITECTO,")
                         pmt.UpdateOtrosDatos("firmaIBottom", "Fdo. Ana")
                     End Sub)
                If par(1) = "frmReportAP" Then ' Incidencias: chapter C02, its item P02, -4 x its price
                    EnUI(Sub() Formas.frmMain.mnuListadoAP.PerformClick())
                    EnUI(Sub()
                             Formas.frmReportAP.btIncidencias.PerformClick()
                             Formas.frmIncidencias.btAñadir.PerformClick()
                             Formas.frmIncidencias.cbCapitulo.SelectedItem = "C02"
                             Formas.frmIncidencias.cbPartida.SelectedItem = "(1) P02"
                             Formas.frmIncidencias.tbCantidad.Text = "-4"
                             Formas.frmIncidencias.btAplicar.PerformClick()
                             ' Its quantity emptied and saved, the grid shows no quantity any more, then -4 again.
                             Formas.frmIncidencias.btModificar.PerformClick()
                             Formas.frmIncidencias.tbCantidad.Text = ""
                             Formas.frmIncidencias.btAplicar.PerformClick()
                             Assert.Equal("", Formas.frmIncidencias.FlexGrid.GetDataDisplay(1, "cantidad"))
                             Formas.frmIncidencias.tbCantidad.Text = "-4"
                             Formas.frmIncidencias.btAplicar.PerformClick()
                             Formas.frmIncidencias.Close()
                         End Sub)
                End If
                Listar(par(0), par(1))
                Assert.Equal("Excavación en zanja", informe_ds.Tables("PartidasCapitulos").Rows(0)("textocorto").ToString)
                Assert.Equal("Fdo. Ana", pmt.GetOtrosDatos("firmaIBottom", ""))
                If par(1) = "frmReportAP" Then Assert.Equal({"P02 -120"}, informe_ds.Tables("Incidencias").Rows.Cast(Of DataRow).Select(Function(r) r("codigo") & " " & CDec(r("importe"))))
                Cerrar()
            Next
        Finally
            Cerrar()
        End Try
    End Sub

    ''' <summary>Budget B (P01 at 15 with a long text), closed, then the open budget A as NuevoPresupuesto makes it; rutaB names B.</summary>
    Private Sub PresupuestosAyB()
        SaveSetting("NORNEDOR", "Variables", "rutaB", NuevoPresupuesto("15", "Excavación a máquina"))
        SaveSetting("NORNEDOR", "Variables", "rutaC", "")
        Formas.frmGrid1.Close()
        pmt.Cerrar()
        NuevoPresupuesto()
    End Sub

    ' CP and CT: the open budget against B, in amounts (viewer) and in long texts (HTML in the attachments folder).
    <Fact>
    Public Sub Comparativas_con_el_presupuesto_B()
        IniciarTrasLicencia()
        Dim anteriores() As String = {GetSetting("NORNEDOR", "Variables", "rutaB", ""), GetSetting("NORNEDOR", "Variables", "rutaC", "")}
        Try
            EnUI(Sub() PresupuestosAyB())
            Listar("mnuListadoCPCT", "frmReportCPCT")
            Dim c01 As DataRow = informe_ds.Tables("Capitulos").Rows.Cast(Of DataRow).Single(Function(r) r("codigo").ToString = "C01")
            Assert.Equal({125D, 150D}, {CDec(c01("importeA")), CDec(c01("importeB"))})
            ' The prices go in as text in the Spanish format ("12,5"): stored as the numbers they read.
            Dim p01 As DataRow = informe_ds.Tables("PartidasCapitulos").Rows.Cast(Of DataRow).Single(Function(r) r("partida").ToString = "P01")
            Assert.Equal({12.5D, 15D}, {CDec(p01("precioA")), CDec(p01("precioB"))})
            Cerrar()
            EnUI(Sub() PresupuestosAyB())
            Listar("mnuListadoCT", "frmReportCT", False)
            Dim html As String = File.ReadAllText(pmt.rutaAdjuntos & "/listado_comparativa_textos.html", Text.Encoding.Default)
            Assert.Contains("P01&nbsp;&nbsp;&nbsp;&nbsp; Excavaci", html)
            Assert.Contains("B) <span style=""color:gray""></span>Excavaci", html)
            Assert.DoesNotContain("['", html) ' every ['] token became a quote
        Finally
            SaveSetting("NORNEDOR", "Variables", "rutaB", anteriores(0))
            SaveSetting("NORNEDOR", "Variables", "rutaC", anteriores(1))
            Cerrar()
        End Try
    End Sub

    ' LI: the image listing, written in the budget's attachments folder, shows the picture attached to P01.
    <Fact>
    Public Sub Listado_de_imagenes_muestra_la_imagen_de_la_partida()
        IniciarTrasLicencia()
        Try
            EnUI(Sub()
                     NuevoPresupuesto()
                     Dim foto As String = Path.Combine(CarpetaTemporal(), "foto.png")
                     Using b As New Bitmap(4, 4)
                         b.Save(foto, Imaging.ImageFormat.Png)
                     End Using
                     pmt.Concepto("P01").AñadirArchivoAdjunto(0, foto, 0, "", "")
                 End Sub)
            Listar("mnuListadoLI", "frmReportLI", False)
            Dim html As String = File.ReadAllText(pmt.rutaAdjuntos & "/listado_imagenes.html", Text.Encoding.Default)
            Assert.Contains("P01", html)
            Assert.Contains("foto.png", html)
        Finally
            Cerrar()
        End Try
    End Sub

    ' CO: the offers comparison is exported to Temp\listados\excel_*.xls for the Excel template, which
    ' is not to be had here (its message is shown; the file dialog that follows is cancelled).
    <Fact>
    Public Sub Comparativa_de_ofertas_exporta_el_listado()
        IniciarTrasLicencia()
        Dim plantilla As String = GetSetting("NORNEDOR", "CfgXLS", "ruta_plantilla", "")
        Try
            EnUI(Sub() NuevoPresupuesto())
            RutaDialogo = Nothing
            Listar("mnuListadoCO", "frmReportCO", False)
            Dim excel As String = Directory.GetFiles(Path.GetDirectoryName(ruta_informe_base.Replace("\", "/")), "excel_*.xls").OrderBy(Function(f) File.GetLastWriteTime(f)).Last()
            Assert.Contains("Excavación en zanja", File.ReadAllText(excel))
        Finally
            If plantilla = "" Then DeleteSetting("NORNEDOR", "CfgXLS", "ruta_plantilla") Else SaveSetting("NORNEDOR", "CfgXLS", "ruta_plantilla", plantilla)
            Cerrar()
        End Try
    End Sub

    ' VC: Imprimir in the special view lists its concepts (all the items shown, with none marked).
    <Fact>
    Public Sub Vista_especial_imprime_sus_conceptos()
        IniciarTrasLicencia()
        Try
            EnUI(Sub()
                     NuevoPresupuesto()
                     Formas.frmMain.mnuViewSpecial.PerformClick()
                 End Sub)
            Listar("frmSpecialView.tsbImprimir", "frmReportVC")
            Assert.Equal({"P01", "P02"}, Columna("PartidasCapitulos", "partida").OrderBy(Function(v) v))
        Finally
            EnUI(Sub() If isOpen("frmSpecialView") Then Formas.frmSpecialView.Close())
            Cerrar()
        End Try
    End Sub

    ' PT: the time plan's print lists each chapter with its start; the Excel export asked next is cancelled.
    <Fact>
    Public Sub Plan_de_tiempos_imprime_sus_capitulos()
        IniciarTrasLicencia()
        Try
            EnUI(Sub()
                     NuevoPresupuesto()
                     pmt.SetPlanTiempos(CLng(pmt.Concepto("C01").GetDataString("idx")), "fecha_inicio", DateToString(New Date(2026, 3, 2)))
                     Formas.frmMain.mnuListadoPT.PerformClick()
                 End Sub)
            RutaDialogo = Nothing
            Listar("frmTimePlanning.btImprimir", "frmReportPT", False)
            Assert.Equal({"C01", "C02"}, Columna("Tiempos", "codigo"))
            Assert.Equal({125D, 120D}, informe_ds.Tables("Tiempos").Rows.Cast(Of DataRow).Select(Function(r) CDec(r("importe"))))
        Finally
            EnUI(Sub() If isOpen("frmTimePlanning") Then Formas.frmTimePlanning.Close())
            Cerrar()
        End Try
    End Sub

    ' RY: the project summary adds up the budgets of the open budget's folder (two .pm7 here).
    <Fact>
    Public Sub Resumen_de_proyecto_suma_los_presupuestos_de_la_carpeta()
        IniciarTrasLicencia()
        Dim variables(,) As String = GetAllSettings("NORNEDOR", "Variables")
        Try
            EnUI(Sub()
                     Dim dir As String = CarpetaTemporal()
                     NuevoPresupuesto("15", "", Path.Combine(dir, "Obra2.pm7"))
                     pmt.UpdateOtrosDatos("HP", "3")
                     Formas.frmGrid1.Close()
                     pmt.Cerrar()
                     NuevoPresupuesto("12.5", "", Path.Combine(dir, "Obra.pm7"))
                     pmt.UpdateOtrosDatos("HP", "3")
                     Formas.frmMain.mnuListadoRM.PerformClick()
                 End Sub)
            Listar("frmReportRM.btResumenPP", "frmReportRY")
            Assert.Equal({245D, 270D}, informe_ds.Tables("Capitulos").Rows.Cast(Of DataRow).OrderBy(Function(r) r("nombre")).Select(Function(r) CDec(r("importe"))))
            ' The budgets' common percentages are carried, the HP one among them.
            Assert.Equal(3D, CDec(informe_ds.Tables("Coeficientes").Rows(0)("hp")))
            ' One row of options with the page number for the viewer, one without for the export.
            Assert.Equal({True, False}, {"Preferencias", "PreferenciasSP"}.Select(Function(t) CBool(informe_ds.Tables(t).Rows.Cast(Of DataRow).Single()("con_numero_pagina"))))
            ' With no source folder stored, the listing stops at its notice and leaves no wait cursor or progress bar.
            SaveSetting("NORNEDOR", "Variables", "rutaDir18", "")
            EnUI(Sub()
                     CargarListado_ResumenProyecto()
                     Assert.Equal(Cursors.Default, Formas.frmMain.Cursor)
                     Assert.False(Formas.frmMain.ProgressBar1.Visible)
                 End Sub)
        Finally
            ' The listing stores its options under Variables: they are put back as they were.
            Dim antes As New Dictionary(Of String, String)
            If variables IsNot Nothing Then
                For i As Integer = 0 To variables.GetLength(0) - 1
                    antes(variables(i, 0)) = variables(i, 1)
                Next
            End If
            Dim ahora(,) As String = GetAllSettings("NORNEDOR", "Variables")
            For i As Integer = 0 To If(ahora Is Nothing, -1, ahora.GetLength(0) - 1)
                If Not antes.ContainsKey(ahora(i, 0)) Then DeleteSetting("NORNEDOR", "Variables", ahora(i, 0))
            Next
            For Each par As KeyValuePair(Of String, String) In antes
                SaveSetting("NORNEDOR", "Variables", par.Key, par.Value)
            Next
            Cerrar()
        End Try
    End Sub

End Class
