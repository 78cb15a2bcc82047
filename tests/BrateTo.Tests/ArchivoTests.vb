Imports System.IO
Imports Xunit

Public Class ArchivoTests

    ' File > New asks for a name, creates the budget with its tables and opens it in frmGrid1, with no
    ' "Cargando librerías..." window left over it even when the save dialog is left open a while.
    <Fact>
    Public Sub Nuevo_presupuesto_clasico_se_crea_y_se_abre()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 RutaDialogo = dir & "/prueba"
                 reloj.Interval = 8000 ' the save dialog is left open a while, while the start's worker shows frmLoad
                 If Not Formas.frmMain.bgwLibrerias.IsBusy Then Formas.frmMain.bgwLibrerias.RunWorkerAsync()
                 Do Until Application.OpenForms.Cast(Of Form).Any(Function(f) f.Name = "frmLoad" AndAlso f.Visible) : Application.DoEvents() : Loop
                 Formas.frmMain.mnuFileNew.PerformClick()
                 reloj.Interval = 200
             End Sub)
        Esperar(500)
        EnUI(Sub()
                 Assert.True(File.Exists(dir & "/prueba.pm7"))
                 Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Name = "frmLoad" AndAlso f.Visible)
                 Assert.True(isOpen("frmGrid1"))
                 Assert.Equal(dir & "/prueba.pm7", pmt.rutaOriginal)
                 Formas.frmGrid1.Close()
             End Sub)
    End Sub

    ' The test BC3 files, copied into a fresh folder (the import writes the .pm7 beside the .bc3).
    Private Function CopiaBC3(ByVal nombre As String) As String
        Dim dir As String = CarpetaTemporal()
        Dim origen As String = Path.Combine(Path.GetDirectoryName(GetType(ArchivoTests).Assembly.Location), "../../../../data/bc3/" & nombre)
        File.Copy(origen, Path.Combine(dir, nombre))
        Return Path.Combine(dir, nombre)
    End Function

    ' Rows of a query on the open budget, each as "v1|v2|...".
    Private Function Filas(ByVal p As clsPMTv8, ByVal sql As String) As List(Of String)
        Dim cmd = p.cnn.CreateCommand()
        cmd.CommandText = sql
        Dim dt As New DataTable
        Using lector = cmd.ExecuteReader()
            dt.Load(lector)
        End Using
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) If(IsDBNull(v), "", If(TypeOf v Is Decimal, CDec(v).ToString("0.###", Globalization.CultureInfo.InvariantCulture), CStr(v)))))).ToList
    End Function

    ' Chapters, items, quantities and prices of a budget: chapter code and amount, then parent code, child code,
    ' measured quantity and child price of each decomposition line.
    Private Function Estructura(ByVal p As clsPMTv8) As List(Of String)
        Return Filas(p, "SELECT codigo, precio FROM Conceptos WHERE esCap ORDER BY codigo").Concat(
            Filas(p, "SELECT a.codigo, b.codigo, d.cant_real, b.precio FROM Descomposiciones d, Conceptos a, Conceptos b WHERE d.padre=a.idx AND d.hijo=b.idx ORDER BY a.codigo, b.codigo")).ToList
    End Function

    ' Imports obra.bc3 as a new budget through File > Import BC3 and leaves it open in frmGrid1.
    Private Function ObraImportada() As String
        Dim bc3 As String = CopiaBC3("obra.bc3")
        EnUI(Sub()
                 RutaDialogo = bc3
                 Formas.frmMain.mnuFileImportarBC3.PerformClick()
             End Sub)
        Esperar(300)
        Return Path.ChangeExtension(bc3, ".pm7")
    End Function

    Private Sub CerrarTodo()
        EnUI(Sub()
                 For Each nombre As String In {"frmRename", "frmConfigGral", "frmConfigPMT", "frmGrid1"}
                     If isOpen(nombre) Then Application.OpenForms(nombre).Close()
                 Next
             End Sub)
        Respuesta = DialogResult.OK
    End Sub

    Private ReadOnly ObraEsperada As String() = {"C01|350", "C02|200", "C01|P01|10|20", "C01|P02|5|30", "C02|P03|2|100",
                                                 "P01|MO01|0.5|20", "P01|MQ01|0.2|50", "P02|MO01|1|20", "P02|MT01|2|5"}

    ' File > Import BC3 makes obra.pm7 beside the .bc3 with its chapters, items, decompositions and measurement lines;
    ' then a real click on "Buscar en el presupuesto" lists the two concepts with "hormigon".
    <Fact>
    Public Sub Importar_BC3_crea_el_presupuesto()
        IniciarTrasLicencia("/z")
        Try
            Dim pm7 As String = ObraImportada()
            EnUI(Sub()
                     Assert.True(File.Exists(pm7))
                     Assert.True(isOpen("frmGrid1"))
                     Assert.Equal(pm7, pmt.rutaOriginal)
                     Assert.Equal(ObraEsperada, Estructura(pmt))
                     Assert.Equal({"Zanja A|1|4|1|4", "Zanja B|2|3|1|6"}, Filas(pmt, "SELECT descripcion, l.ud, longitud, anchura, parcial FROM LineasMedicion l, Conceptos c, Descomposiciones d WHERE l.partida=d.idx AND d.hijo=c.idx AND c.codigo='P01' ORDER BY l.posicion"))
                     Formas.frmMain.tbBusqueda.Text = "hormigon"
                 End Sub)
            Dim boton As Rectangle
            EnUI(Sub() boton = Formas.frmMain.tsBusqueda.RectangleToScreen(Formas.frmMain.tsbBuscar.Bounds))
            Process.Start("xdotool", "mousemove " & boton.X + boton.Width \ 2 & " " & boton.Y + boton.Height \ 2 & " click 1").WaitForExit()
            Esperar(500)
            EnUI(Sub()
                     Assert.Equal({"P02", "MT01"}, Formas.frmSearch.tvBusqueda.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Nodes(0).Text.Split(" "c)(0)))
                     Formas.frmSearch.Close()
                 End Sub)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' The /o switch (what frmNew's price-base button starts beside an open budget) creates a base
    ' (OtrosDatos esBasePrecios=SI) and opens it.
    <Fact>
    Public Sub Nueva_base_de_precios_se_crea_y_se_abre()
        Dim dir As String = CarpetaTemporal()
        Try
            RutaDialogo = dir & "/base1"
            IniciarTrasLicencia("/o")
            EnUI(Sub()
                     Assert.True(isOpen("frmGrid1"))
                     Assert.Equal(dir & "/base1.pm7", pmt.rutaOriginal)
                     Assert.True(pmt.esBasePrecios)
                     Assert.Equal({"SI"}, Filas(pmt, "SELECT valor FROM OtrosDatos WHERE campo='esBasePrecios'"))
                 End Sub)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' File > Close greys the budget menus out and drops the lock; File > Open, the first
    ' recent file and a .pm7 dropped on frmMain each open the budget again.
    <Fact>
    Public Sub Cerrar_y_abrir_por_menu_recientes_y_arrastre()
        IniciarTrasLicencia("/z")
        Try
            Dim pm7 As String = ObraImportada()
            EnUI(Sub()
                     Assert.True(Formas.frmMain.mnuFileSaveAs.Enabled)
                     Assert.True(File.Exists(pm7 & ".cap"))
                     Formas.frmMain.mnuFileClose.PerformClick()
                     Assert.False(isOpen("frmGrid1"))
                     Assert.False(Formas.frmMain.mnuFileSaveAs.Enabled)
                     Assert.False(Formas.frmMain.mnuFileClose.Enabled)
                     Assert.False(File.Exists(pm7 & ".cap"))
                     Assert.Equal(pm7, Formas.frmMain.mnuFileRecent0.Text)

                     RutaDialogo = pm7
                     Formas.frmMain.mnuFileOpen.PerformClick()
                 End Sub)
            Esperar(300)
            For Each forma As Action In {Sub() Formas.frmMain.mnuFileRecent0.PerformClick(),
                                         Sub() GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Formas.frmMain,
                                               {New DragEventArgs(New DataObject(DataFormats.FileDrop, {pm7}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})}
                EnUI(Sub()
                         Assert.True(isOpen("frmGrid1"))
                         Assert.Equal(pm7, pmt.rutaOriginal)
                         Assert.Equal(9, Estructura(pmt).Count)
                         Assert.True(Formas.frmMain.mnuFileSaveAs.Enabled)
                         Formas.frmGrid1.Close()
                         forma()
                     End Sub)
                Esperar(300)
            Next
            EnUI(Sub()
                     Assert.True(isOpen("frmGrid1"))
                     Assert.Equal(pm7, pmt.rutaOriginal)
                 End Sub)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' Opening a 2003-2005 .pmt converts it to .pm7 and opens that. A short text with no space
    ' shorter than three characters ("m2") is all unit, and the conversion goes on past it.
    <Fact>
    Public Sub Abrir_presupuesto_antiguo_lo_convierte()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Using cnn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & dir & "/antigua.pmt;Version=3"), cmd = cnn.CreateCommand()
            cnn.Open()
            cmd.CommandText = "CREATE TABLE indice (Id, codigo, textocorto, importe, importeR, icertR);" &
                "CREATE TABLE Partidas (id, codigo, textocorto, textolargo, precio, Capitulo, icert, totales, tcert, importe, importeR, icertR);" &
                "CREATE TABLE DP (id, partida, codigo, ud, descripcion, textolargo, precio, cantidad, importe);" &
                "CREATE TABLE DP2 (id, partida, codigo, ud, descripcion, textolargo, precio, cantidad, importe);" &
                "CREATE TABLE DT (Id, capitulo, partida, descripcion, ud, longitud, anchura, altura, parcial);" &
                "CREATE TABLE DC (id, capitulo, partida, descripcion, ud, longitud, anchura, altura, parcial);" &
                "INSERT INTO indice VALUES (1, 'C01', 'Capítulo uno', 0, 0, 0);" &
                "INSERT INTO Partidas VALUES (1, 'P01', 'm2', '', 10, 'C01', 0, 3, 0, 0, 30, 0);" &
                "INSERT INTO Partidas VALUES (2, 'P02', 'm3 Hormigón', '', 5, 'C01', 0, 2, 0, 0, 10, 0)"
            cmd.ExecuteNonQuery()
        End Using
        Try
            EnUI(Sub()
                     AbrirPresupuesto(dir & "/antigua.pmt")
                     Assert.Equal(dir & "/antigua.pm7", pmt.rutaOriginal)
                     Assert.Equal({"P01|m2|", "P02|m3|Hormigón"}, Filas(pmt, "SELECT codigo, ud, textocorto FROM Conceptos WHERE NOT esCap ORDER BY codigo"))
                     Assert.Equal({"C01|P01|3", "C01|P02|2"}, Filas(pmt, "SELECT a.codigo, b.codigo, d.cant_real FROM Descomposiciones d, Conceptos a, Conceptos b WHERE d.padre=a.idx AND d.hijo=b.idx ORDER BY b.codigo"))
                 End Sub)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' A missing file, a file with another extension and a file that is no budget are refused with their message.
    <Fact>
    Public Sub Abrir_rechaza_archivo_inexistente_extension_y_formato()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        File.WriteAllText(dir & "/notas.txt", "texto")
        File.WriteAllText(dir & "/roto.pm7", "no es una base de datos")
        Try
            Mensajes.Clear()
            EnUI(Sub()
                     AbrirPresupuesto(dir & "/falta.pm7")
                     AbrirPresupuesto(dir & "/notas.txt")
                     AbrirPresupuesto(dir & "/roto.pm7")
                 End Sub)
            Esperar(300)
            EnUI(Sub() Assert.False(isOpen("frmGrid1")))
            Assert.Contains("No se encuentra el archivo", Mensajes(0))
            Assert.Contains("extensión apropiada", Mensajes(1))
            Assert.Contains("No se reconoce el formato", Mensajes.Last)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' A dropped link that cannot be reached is reported as the failed operation it is; no missing
    ' download is then opened.
    <Fact>
    Public Sub Arrastrar_enlace_inalcanzable_avisa_del_fallo()
        IniciarTrasLicencia("/z")
        Try
            Mensajes.Clear()
            EnUI(Sub()
                     If isOpen("frmGrid1") Then Formas.frmGrid1.Close()
                     GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Formas.frmMain,
                         {New DragEventArgs(New DataObject(DataFormats.Text, "http://127.0.0.1:1/enlace_caido.bc3"), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link)})
                 End Sub)
            Esperar(300)
            EnUI(Sub() Assert.False(isOpen("frmGrid1")))
            Assert.Contains("Se produjo un error durante la operación", Assert.Single(Mensajes))
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' With guardarLive=NO the budget is edited on a copy; File > Save writes the change into the original.
    <Fact>
    Public Sub Guardar_en_modo_diferido_escribe_el_original()
        IniciarTrasLicencia("/z")
        Dim antes As String = GetSetting("NORNEDOR", "CfgUser", "guardarLive", "SI")
        SaveSetting("NORNEDOR", "CfgUser", "guardarLive", "NO")
        Try
            Dim pm7 As String = ObraImportada()
            EnUI(Sub()
                     Assert.NotEqual(pm7, pmt.rutaPresupuesto)
                     Assert.True(Formas.frmMain.tsbGuardar.Visible)
                     pmt.Concepto("P03").SetDataDecimal("precio", 125D)
                     pmt.UpdateDataSet("Conceptos")
                 End Sub)
            Assert.Equal({"100"}, PrecioEnArchivo(pm7, "P03"))
            EnUI(Sub() Formas.frmMain.mnuFileSave.PerformClick())
            Assert.Equal({"125"}, PrecioEnArchivo(pm7, "P03"))
        Finally
            CerrarTodo()
            SaveSetting("NORNEDOR", "CfgUser", "guardarLive", antes)
        End Try
    End Sub

    Private Function PrecioEnArchivo(ByVal ruta As String, ByVal codigo As String, Optional ByVal campo As String = "precio") As List(Of String)
        Dim copia As String = Path.Combine(CarpetaTemporal(), "copia.pm7")
        File.Copy(ruta, copia)
        Dim p As New clsPMTv8(copia, copia)
        Try
            Return Filas(p, "SELECT " & campo & " FROM Conceptos WHERE codigo='" & codigo & "'")
        Finally
            p.Cerrar()
        End Try
    End Function

    ' Closing an edited working copy asks to save: No leaves the original as it was, Yes writes it.
    <Fact>
    Public Sub Cerrar_con_cambios_pregunta_si_guardar()
        IniciarTrasLicencia("/z")
        Dim antes As String = GetSetting("NORNEDOR", "CfgUser", "guardarLive", "SI")
        SaveSetting("NORNEDOR", "CfgUser", "guardarLive", "NO")
        Try
            Dim pm7 As String = ObraImportada()
            For Each respuestaDada As DialogResult In {DialogResult.No, DialogResult.Yes}
                EnUI(Sub()
                         If Not isOpen("frmGrid1") Then AbrirPresupuesto(pm7)
                         pmt.Concepto("P03").SetDataDecimal("precio", 140D)
                         pmt.UpdateDataSet("Conceptos")
                         presupuesto_modificado = True
                         Mensajes.Clear()
                         Respuesta = respuestaDada
                         Formas.frmMain.mnuFileClose.PerformClick()
                     End Sub)
                Esperar(300)
                Assert.Contains("¿Desea guardar los cambios", Mensajes(0))
                Assert.Equal({If(respuestaDada = DialogResult.Yes, "140", "100")}, PrecioEnArchivo(pm7, "P03"))
            Next
        Finally
            CerrarTodo()
            SaveSetting("NORNEDOR", "CfgUser", "guardarLive", antes)
        End Try
    End Sub

    ' Types texto as the short text of chapter C01 (row 2 of the chapters) through the grid's edit path.
    Private Sub EscribirTextoC01(ByVal texto As String)
        Dim g = Formas.frmGrid1.FlexGrid
        Assert.True(g.StartEditing(2, g.Cols("textocorto").Index, ChrW(0)))
        g.Editor.Text = texto
        g.FinishEditing()
    End Sub

    ' File > Save as copies the budget under the new name, with the text typed just before, and opens the
    ' copy. On a working copy (guardarLive NO) the original, answered No, keeps its text, and the copy closes
    ' without asking to save. Answered Cancel, there is no copy and the original stays open and editable.
    <Fact>
    Public Sub Guardar_como_abre_la_copia()
        IniciarTrasLicencia("/z")
        Dim antes As String = GetSetting("NORNEDOR", "CfgUser", "guardarLive", "SI")
        SaveSetting("NORNEDOR", "CfgUser", "guardarLive", "NO")
        Try
            Dim pm7 As String = ObraImportada()
            Dim copia As String = Path.GetDirectoryName(pm7) & "/copia.pm7"
            Dim texto As List(Of String) = PrecioEnArchivo(pm7, "C01", "textocorto")
            For Each respuestaDada As DialogResult In {DialogResult.Cancel, DialogResult.No}
                EnUI(Sub()
                         EscribirTextoC01(If(respuestaDada = DialogResult.No, "Vaciados", "Zanjas"))
                         RutaDialogo = copia
                         Respuesta = respuestaDada
                         Mensajes.Clear()
                         Formas.frmMain.mnuFileSaveAs.PerformClick()
                     End Sub)
                Esperar(300)
                Assert.Contains("cambios realizados en obra?", Mensajes(0))
                Assert.Equal(respuestaDada = DialogResult.No, File.Exists(copia))
            Next
            EnUI(Sub()
                     Assert.True(File.Exists(pm7))
                     Assert.True(isOpen("frmGrid1"))
                     Assert.Equal(copia, pmt.rutaOriginal)
                     Assert.Equal(9, Estructura(pmt).Count)
                     Assert.Equal("Vaciados", pmt.Concepto("C01").GetDataTextoCorto)
                     Mensajes.Clear()
                     Formas.frmGrid1.Close()
                 End Sub)
            Assert.Empty(Mensajes)
            Assert.Equal(texto, PrecioEnArchivo(pm7, "C01", "textocorto"))
        Finally
            CerrarTodo()
            SaveSetting("NORNEDOR", "CfgUser", "guardarLive", antes)
        End Try
    End Sub

    ' Saved as .pmt the copy is a v6 budget (no Entidades) and the original stays open; opening
    ' the .pmt converts it to .pm7 keeping a .pmt.v6 copy. Saving onto an existing name is refused.
    <Fact>
    Public Sub Guardar_como_pmt_y_nombre_existente()
        IniciarTrasLicencia("/z")
        Try
            Dim pm7 As String = ObraImportada()
            Dim dir As String = Path.GetDirectoryName(pm7)
            EnUI(Sub()
                     EscribirTextoC01("Vaciados")
                     Formas.frmMain.sfdGuardar.FilterIndex = 2
                     RutaDialogo = dir & "/antigua.pmt"
                     Respuesta = DialogResult.No
                     Formas.frmMain.mnuFileSaveAs.PerformClick()
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     Assert.Equal(pm7, pmt.rutaOriginal)
                     Assert.Equal(6, versionPMT(dir & "/antigua.pmt"))
                     Mensajes.Clear()
                     RutaDialogo = pm7
                     Formas.frmMain.mnuFileSaveAs.PerformClick()
                 End Sub)
            Esperar(300)
            Assert.Contains("ya existe", Mensajes(0))
            EnUI(Sub()
                     Assert.Equal(pm7, pmt.rutaOriginal)
                     Formas.frmGrid1.Close()
                     Respuesta = DialogResult.OK
                     AbrirPresupuesto(dir & "/antigua.pmt")
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     Assert.Equal(dir & "/antigua.pm7", pmt.rutaOriginal)
                     Assert.True(File.Exists(dir & "/antigua.pmt.v6"))
                     Assert.Equal(9, Estructura(pmt).Count)
                     Assert.Equal("Vaciados", pmt.Concepto("C01").GetDataTextoCorto)
                 End Sub)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' A v6 budget named in upper case (OBRA.PMT) is converted to OBRA.pm7 keeping the copy
    ' OBRA.PMT.v6, and opening that copy later gives OBRA.pm7 again.
    <Fact>
    Public Sub Abrir_version_6_en_mayusculas_y_su_copia()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Dim pmt6 As String = dir & "/OBRA.PMT"
        BaseTests.CrearArchivo(pmt6, False)
        Dim p As New clsPMTv8(pmt6, pmt6)
        p.Ejecutar("DROP TABLE Entidades")
        p.Cerrar()
        Try
            For Each ruta As String In {pmt6, pmt6 & ".v6"}
                EnUI(Sub() AbrirPresupuesto(ruta))
                Esperar(300)
                EnUI(Sub()
                         Assert.Equal(dir & "/OBRA.pm7", pmt.rutaOriginal)
                         Assert.True(pmt.ExisteConcepto("E02"))
                         Formas.frmGrid1.Close()
                     End Sub)
            Next
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' File > Rename closes the budget (saving the text typed just before, releasing its .cap) and reopens
    ' it under the new name.
    <Fact>
    Public Sub Renombrar_presupuesto()
        IniciarTrasLicencia("/z")
        Try
            Dim pm7 As String = ObraImportada()
            Dim dir As String = Path.GetDirectoryName(pm7)
            EnUI(Sub()
                     EscribirTextoC01("Vaciados")
                     Formas.frmMain.mnuFileRename.PerformClick()
                     Formas.frmRename.tbNombre.Text = "obra2"
                     Formas.frmRename.btAceptar.PerformClick()
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     Assert.False(File.Exists(pm7))
                     Assert.True(File.Exists(dir & "/obra2.pm7"))
                     Assert.True(isOpen("frmGrid1"))
                     Assert.Equal(dir & "/obra2.pm7", pmt.rutaOriginal.Replace("\", "/"))
                     Assert.Equal(9, Estructura(pmt).Count)
                     Assert.Equal("Vaciados", pmt.Concepto("C01").GetDataTextoCorto)
                     Assert.False(File.Exists(pm7 & ".cap"))
                 End Sub)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' A name already taken or with a character files can't have renames nothing.
    <Fact>
    Public Sub Renombrar_rechaza_nombre_existente_o_invalido()
        IniciarTrasLicencia("/z")
        Try
            Dim pm7 As String = ObraImportada()
            Dim dir As String = Path.GetDirectoryName(pm7)
            File.WriteAllText(dir & "/ocupado.pm7", "")
            Mensajes.Clear()
            EnUI(Sub()
                     Formas.frmMain.mnuFileRename.PerformClick()
                     For Each nombre As String In {"ocupado", "a:b"}
                         Formas.frmRename.tbNombre.Text = nombre
                         Formas.frmRename.btAceptar.PerformClick()
                     Next
                 End Sub)
            Esperar(300)
            Assert.Contains("ya existe", Mensajes.Single)
            EnUI(Sub()
                     Assert.True(File.Exists(pm7))
                     Assert.False(File.Exists(dir & "/a:b.pm7"))
                     Assert.Equal(pm7, pmt.rutaOriginal)
                 End Sub)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' File > General configuration: the ticked "save on a copy" box stores guardarLive=NO and, with no
    ' budget open, shows the Save button; "Editar columnas" gives the window back when closed, and the unticked
    ' type column stays hidden in a budget that stores no choice of its own. The unticked auxiliary materials box
    ' is stored; a font size that is no number is not, and the window stays open to correct it.
    <Fact>
    Public Sub Configuracion_general_guarda_modo_diferido()
        IniciarTrasLicencia("/z")
        Dim antes As String = GetSetting("NORNEDOR", "CfgUser", "guardarLive", "SI")
        Dim tipo As String = GetSetting("NORNEDOR", "Settings", "VerColumnaTipo", "SI")
        Dim uma As String = GetSetting("NORNEDOR", "CfgUser", "confUMA", "SI")
        Dim letra As String = GetSetting("NORNEDOR", "CfgUser", "confFontSize", "8")
        SaveSetting("NORNEDOR", "CfgUser", "guardarLive", "SI")
        SaveSetting("NORNEDOR", "CfgUser", "confUMA", "SI")
        Try
            EnUI(Sub()
                     Formas.frmMain.mnuFileConfigGeneral.PerformClick()
                     Assert.True(isOpen("frmConfigGral"))
                     Formas.frmConfigGral.btEditarColumnas.PerformClick()
                     Formas.frmConfigCols.btCancelar.PerformClick()
                     Assert.True(Formas.frmConfigGral.Visible)
                     Assert.False(Formas.frmConfigGral.cbGuardarLive.Checked)
                     Formas.frmConfigGral.cbGuardarLive.Checked = True
                     Formas.frmConfigGral.cbColumnaTipo.Checked = False
                     Formas.frmConfigGral.cbUtilizarMaterialesAuxiliares.Checked = False
                     Dim tamaño As String = Formas.frmConfigGral.tbFontSize.Text
                     Formas.frmConfigGral.tbFontSize.Text = "grande"
                     Formas.frmConfigGral.btAceptar.PerformClick()
                     Assert.True(isOpen("frmConfigGral"))
                     Assert.Equal(letra, GetSetting("NORNEDOR", "CfgUser", "confFontSize", "8"))
                     Formas.frmConfigGral.tbFontSize.Text = tamaño
                     Formas.frmConfigGral.btAceptar.PerformClick()
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     Assert.False(isOpen("frmConfigGral"))
                     Assert.True(Formas.frmMain.msMainMenu.Enabled)
                     Assert.Equal("NO", GetSetting("NORNEDOR", "CfgUser", "guardarLive", "SI"))
                     Assert.Equal("NO", GetSetting("NORNEDOR", "CfgUser", "confUMA", "SI"))
                     Assert.True(Formas.frmMain.tsbGuardar.Visible)
                 End Sub)
            ObraImportada()
            EnUI(Sub() Assert.False(Formas.frmGrid1.FlexGrid.Cols("imp_tipo").Visible))
        Finally
            CerrarTodo()
            SaveSetting("NORNEDOR", "Settings", "VerColumnaTipo", tipo)
            SaveSetting("NORNEDOR", "CfgUser", "guardarLive", antes)
            SaveSetting("NORNEDOR", "CfgUser", "confUMA", uma)
            SaveSetting("NORNEDOR", "CfgUser", "confFontSize", letra)
            EnUI(Sub() Formas.frmMain.tsbGuardar.Visible = (antes = "NO"))
        End Try
    End Sub

    ' File > Budget configuration shows the budget's folder and stores the overheads percentage in OtrosDatos;
    ' more than 4 decimals is refused with its message, and a non-numeric percentage leaves the stored one as it was.
    ' Its logo is copied into the budget's new attachments folder 0, and its folder button hands the folder to xdg-open.
    <Fact>
    Public Sub Configuracion_del_presupuesto_guarda_porcentajes()
        IniciarTrasLicencia("/z")
        Try
            Dim pm7 As String = ObraImportada()
            Dim bmp As String = Path.Combine(CarpetaTemporal(), "logo.bmp")
            Using b As New Drawing.Bitmap(4, 4) : b.Save(bmp) : End Using
            For Each gg As String In {"13", "seis"}
                Mensajes.Clear()
                EnUI(Sub()
                         Formas.frmMain.mnuFileConfigPresupuesto.PerformClick()
                         Assert.True(isOpen("frmConfigPMT"))
                         Assert.Equal(Path.GetDirectoryName(pm7), Formas.frmConfigPMT.tbUbicacion.Text)
                         RutaDialogo = bmp
                         Formas.frmConfigPMT.btDefinirLogo.PerformClick()
                         Formas.frmLogo.btDefinirLogo.PerformClick()
                         Formas.frmLogo.btCancelar.PerformClick()
                         Assert.True(File.Exists(RutaLocal(pmt.rutaAdjuntos & "\0\logo.bmp")))
                         File.Delete(XdgOpen)
                         Formas.frmConfigPMT.tcOpcionesPresupuesto.SelectedTab = Formas.frmConfigPMT.tpVarios
                         Formas.frmConfigPMT.btAbrirCarpetaContenedora.PerformClick()
                         Formas.frmConfigPMT.tbGG.Text = gg
                         Formas.frmConfigPMT.tbDC.Text = "6"
                         Formas.frmConfigPMT.btAceptar.PerformClick()
                     End Sub)
                Esperar(300)
                EnUI(Sub()
                         Assert.False(isOpen("frmConfigPMT"))
                         Assert.Equal({"13"}, Filas(pmt, "SELECT valor FROM OtrosDatos WHERE campo='GG'"))
                         Assert.Equal("2", pmt.GetOtrosDatos("DC", "2"))
                     End Sub)
                Assert.Equal(Path.GetDirectoryName(pm7) & vbLf, File.ReadAllText(XdgOpen))
                Assert.Contains("máximo permitido de decimales es 4", Mensajes.Single)
            Next
            ' A logo accepted and then removed stays removed when the dialog opens again.
            EnUI(Sub()
                     RutaDialogo = bmp
                     Formas.frmLogo.Show()
                     Formas.frmLogo.btDefinirLogo.PerformClick()
                     Formas.frmLogo.btAceptar.PerformClick()
                     Formas.frmLogo.Show()
                     Formas.frmLogo.btEliminarLogo.PerformClick()
                     Formas.frmLogo.btAceptar.PerformClick()
                     Formas.frmLogo.Show()
                     Assert.True(Formas.frmLogo.btDefinirLogo.Visible)
                     Formas.frmLogo.btCancelar.PerformClick()
                 End Sub)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' Confirmed precision changes round with their own setting: DES the stored prices of simple concepts
    ' (MT01 5.25 to 5.3), DRS the yields in breakdowns (0.5 and 0.2 to 1 and 0); a DS above 4, refused
    ' with its message, stays as it was.
    <Fact>
    Public Sub Configuracion_del_presupuesto_redondea_con_cada_precision()
        IniciarTrasLicencia("/z")
        Dim antes As Integer() = {decDS, decDRS, decDES}
        Dim ds As String = Nothing
        Try
            ObraImportada()
            Mensajes.Clear()
            EnUI(Sub()
                     pmt.Concepto("MT01").SetDataDecimal("precio", 5.25D)
                     pmt.UpdateDataSet("Conceptos")
                     ds = pmt.GetOtrosDatos("DS", "2")
                     Formas.frmMain.mnuFileConfigPresupuesto.PerformClick()
                     Formas.frmConfigPMT.tbDS.Text = "6"
                     Formas.frmConfigPMT.tbDRS.Text = "0"
                     Formas.frmConfigPMT.tbDES.Text = "1"
                     Formas.frmConfigPMT.btAceptar.PerformClick()
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     Assert.Contains(Mensajes, Function(m) m.Contains("No se modificará el valor DS"))
                     Assert.Equal(ds, pmt.GetOtrosDatos("DS", "2"))
                     Assert.Equal({"5.3"}, Filas(pmt, "SELECT precio FROM Conceptos WHERE codigo='MT01'"))
                     Assert.Equal({"P01|MO01|1|20", "P01|MQ01|0|50", "P02|MO01|1|20", "P02|MT01|2|5.3"}, Estructura(pmt).Where(Function(x) x.StartsWith("P")))
                 End Sub)
        Finally
            CerrarTodo()
            decDS = antes(0) : decDRS = antes(1) : decDES = antes(2)
        End Try
    End Sub

    ' Help > Recover copies the file as it was when the session began to "<name>[original].pm7"
    ' and starts the program with /w on it.
    <Fact>
    Public Sub Recuperar_version_inicial()
        IniciarTrasLicencia("/z")
        Try
            Dim pm7 As String = ObraImportada()
            Dim recuperado As String = Path.ChangeExtension(pm7, Nothing) & "[original].pm7"
            EnUI(Sub()
                     pmt.Concepto("P03").SetDataDecimal("precio", 150D)
                     pmt.UpdateDataSet("Conceptos")
                     Formas.frmMain.mnuHelpRecover.PerformClick()
                 End Sub)
            Assert.True(File.Exists(recuperado))
            Assert.Equal({"100"}, PrecioEnArchivo(recuperado, "P03"))
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' A BC3 dropped on an open budget is merged into it and totalled (C09 48 of 598, 8 %); records that
    ' point at missing concepts (~D/~M to P99/P98, ~T to NOEXISTE) or have no code are left out and the rest is imported.
    <Fact>
    Public Sub Importar_BC3_en_el_abierto_y_registros_erroneos()
        IniciarTrasLicencia("/z")
        ' The merge pastes each chapter from the copy-paste source (CopyPaste\pmt_origen): here the open budget.
        Dim origen As String = GetSetting("NORNEDOR", "CopyPaste", "pmt_origen", "")
        Try
            Dim pm7 As String = ObraImportada()
            Dim bc3 As String = CopiaBC3("errores.bc3")
            EnUI(Sub()
                     SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt.rutaPresupuesto)
                     Mensajes.Clear()
                     GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Formas.frmMain,
                         {New DragEventArgs(New DataObject(DataFormats.FileDrop, {bc3}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     Assert.Equal(pm7, pmt.rutaOriginal)
                     Assert.False(File.Exists(Path.ChangeExtension(bc3, ".pm7")))
                     Assert.Equal(598D, pmt.totalReal)
                     Assert.Contains("añadido correctamente", Mensajes.Last)
                     Dim g = Formas.frmGrid1.FlexGrid
                     Assert.Equal("8 %", Enumerable.Range(g.Rows.Fixed, g.Rows.Count - g.Rows.Fixed).Where(Function(i) g.GetDataDisplay(i, "codigo") = "C09").Select(Function(i) g.GetDataDisplay(i, "desv_tipo")).Single)
                     Dim obtenidas As List(Of String) = Estructura(pmt).Where(Function(x) Not x.StartsWith("C09|") OrElse x.Contains("P09")).ToList
                     Assert.Equal(ObraEsperada.Concat({"C09|P09|4|12"}).OrderBy(Function(x) x.Split("|"c).Length.ToString & x, StringComparer.Ordinal),
                                  obtenidas.OrderBy(Function(x) x.Split("|"c).Length.ToString & x, StringComparer.Ordinal))
                     Assert.Empty(Filas(pmt, "SELECT codigo FROM Conceptos WHERE codigo IN ('P98','P99','NOEXISTE')"))
                 End Sub)
        Finally
            SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", origen)
            CerrarTodo()
        End Try
    End Sub

    ' File > Export BC3 (real) writes <title>.bc3; imported again it gives the same chapters,
    ' items, quantities and prices; accented texts go both ways in code page 1252.
    <Fact>
    Public Sub Exportar_BC3_real_y_volver_a_importar()
        IniciarTrasLicencia("/z")
        Try
            Dim pm7 As String = ObraImportada()
            Dim bc3 As String = Path.ChangeExtension(pm7, ".bc3")
            Dim otra As String = Path.Combine(CarpetaTemporal(), "vuelta.bc3")
            EnUI(Sub()
                     Respuesta = DialogResult.Yes
                     Mensajes.Clear()
                     pmt.SetOtrosDatos("BAJA", CStr(5.5D))
                     Formas.frmMain.mnuFileExpMedReal.PerformClick()
                 End Sub)
            Esperar(300)
            Assert.Contains("Generación correcta", Mensajes.Last)
            File.Copy(bc3, otra)
            Assert.Contains("~M|", File.ReadAllText(otra))
            ' The chapters are referred to by the codes of their ~C records, and the discount is written with a dot.
            Assert.Contains("~D|RAIZ##|C01#\1\1\C02#\1\1\|", File.ReadAllText(otra))
            Assert.Contains("\-5.5\", File.ReadAllText(otra).Split({vbCrLf, vbLf}, StringSplitOptions.None)(1))
            Dim ansi As String = Text.Encoding.GetEncoding(1252).GetString(File.ReadAllBytes(otra))
            Assert.Contains("|Cimentación|", ansi)
            Assert.Contains("|Albañilería|", ansi)
            EnUI(Sub()
                     Formas.frmGrid1.Close()
                     RutaDialogo = otra
                     Formas.frmMain.mnuFileImportarBC3.PerformClick()
                 End Sub)
            Esperar(300)
            EnUI(Sub()
                     Assert.Equal(Path.ChangeExtension(otra, ".pm7"), pmt.rutaOriginal)
                     Assert.Equal(ObraEsperada, Estructura(pmt))
                     Assert.Equal({"Cimentación", "Albañilería"}, Filas(pmt, "SELECT textocorto FROM Conceptos WHERE esCap ORDER BY codigo"))
                 End Sub)
        Finally
            CerrarTodo()
        End Try
    End Sub

    ' The type export (no measurement lines) and the certification export (type 3 in ~V, named
    ' "<title>.(Certificación).bc3"); declining to overwrite leaves an existing file as it was.
    <Fact>
    Public Sub Exportar_BC3_tipo_certificacion_y_no_sobrescribir()
        IniciarTrasLicencia("/z")
        Try
            Dim pm7 As String = ObraImportada()
            Dim bc3 As String = Path.ChangeExtension(pm7, ".bc3")
            Dim original As String = File.ReadAllText(bc3)
            EnUI(Sub()
                     Respuesta = DialogResult.No
                     Formas.frmMain.mnuFileExpMedTipo.PerformClick()
                 End Sub)
            Assert.Equal(original, File.ReadAllText(bc3))
            EnUI(Sub()
                     Respuesta = DialogResult.Yes
                     Formas.frmMain.mnuFileExpMedTipo.PerformClick()
                     Formas.frmMain.mnuFileExpCert.PerformClick()
                 End Sub)
            Esperar(300)
            Dim tipo As String = File.ReadAllText(bc3)
            Assert.Contains("~D|C01#|", tipo)
            Assert.DoesNotContain("~M|", tipo)
            Dim cert As String = File.ReadAllText(Path.ChangeExtension(pm7, Nothing) & ".(Certificación).bc3")
            Assert.Contains("|3|", cert.Split({vbCrLf, vbLf}, StringSplitOptions.None)(0))
        Finally
            CerrarTodo()
        End Try
    End Sub

End Class
