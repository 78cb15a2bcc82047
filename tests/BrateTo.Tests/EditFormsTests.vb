Imports System.IO
Imports Xunit

''' <summary>
''' Each test drives the program's menus, dialogs and buttons on the single UI thread that EnUI
''' provides. Each one builds a new budget in its own temporary folder and then checks the budget's
''' data. Cerrar runs in every Finally so that forms and answers left by one test do not carry into
''' the next.
''' </summary>
Public Class EditFormsTests

    ''' <summary>
    ''' A budget made through File > New in dir and opened in frmGrid1: chapter C01 holds P01
    ''' (2 m3 at 10) and P02 (4 m2 at 5), chapter C02 holds P01 again (3 m3): total 70. Ids by code.
    ''' </summary>
    Private Function NuevoPresupuesto(ByVal dir As String) As Dictionary(Of String, Long)
        ' Maps each code to the concept id that CrearNuevoConcepto returned. P01 is created once,
        ' so both of its budget lines point at the same concept, and a change to its price shows
        ' up in both chapters.
        Dim ids As New Dictionary(Of String, Long)
        ' The Entorno timer types this path into the dialog that File > New shows and then clears
        ' RutaDialogo. Texto_largo_editado_se_guarda later reopens the budget as obra.pm7 in the
        ' same folder.
        RutaDialogo = dir & "/obra"
        ' From here on, pmt is the budget that File > New opened, and every call below works on
        ' it.
        Formas.frmMain.mnuFileNew.PerformClick()
        ' The columns are code, short text and price. An empty price marks a chapter, so C01 and
        ' C02 get esCap set and no price, and P01 and P02 get 10 and 5.
        Dim datos(,) As String = {{"C01", "Movimiento de tierras", "", "0"}, {"P01", "Excavación en zanja", "10", "0"},
                                  {"P02", "Relleno de zanja", "5", "0"}, {"C02", "Cimentación", "", "0"}}
        For i As Integer = 0 To datos.GetLength(0) - 1
            Dim id As Long = pmt.CrearNuevoConcepto()
            Dim c As clsConcepto = pmt.Concepto(id)
            c.SetDataString("codigo", datos(i, 0))
            c.SetDataString("textocorto", datos(i, 1))
            c.SetDataBoolean("esCap", datos(i, 2) = "")
            If datos(i, 2) <> "" Then c.SetDataDecimal("precio", CDec(datos(i, 2)))
            ' Each concept is written to the Conceptos data set before the next one is made, so
            ' all four exist before any line refers to them.
            pmt.UpdateDataSet("Conceptos")
            ids(datos(i, 0)) = id
        Next
        ' Each row is parent code ("0" for the root), child code and quantity. The position passed
        ' is numeroHijos + 1, so lines are appended in the order listed: C01 then C02 at the root,
        ' and P01 then P02 inside C01.
        For Each linea As String() In {({"0", "C01", "0"}), ({"C01", "P01", "2"}), ({"C01", "P02", "4"}), ({"0", "C02", "0"}), ({"C02", "P01", "3"})}
            ' Parent 0 stands for the root, and pmt.Concepto(0) supplies the root's child count.
            Dim padre As Long = If(linea(0) = "0", 0, ids(linea(0)))
            Dim id_linea As Long = pmt.CrearNuevaPartida(padre, ids(linea(1)), pmt.Concepto(padre).Descomposicion.numeroHijos + 1)
            pmt.UpdateDataSet("Descomposiciones")
            ' Rows with quantity "0" (the two chapters) keep the quantity they were created with.
            ' Worked total: C01 = 2×10 + 4×5 = 40, C02 = 3×10 = 30, so the budget is 70.
            If linea(2) <> "0" Then pmt.Partida(id_linea).SetDataCantidad("cant_real", CDec(linea(2)))
        Next
        ' Refreshes frmGrid1 so the grid shows the budget just built. Go to and attachments act on
        ' this grid.
        Formas.frmGrid1.ActualizarVista(2, 1)
        Return ids
    End Function

    ''' <summary>
    ''' Must run inside EnUI, because the forms belong to the UI thread. It closes the dialogs first
    ''' and frmGrid1 last, then sets Respuesta back to OK so a Yes set by one test is not used in
    ''' the next.
    ''' </summary>
    Private Sub Cerrar()
        For Each nombre As String In {"frmMultiply", "frmAdjust", "frmDeleteCant", "frmApplyBase", "frmLongText", "frmGoTo", "frmReplace", "frmReplaceDP", "frmPriceP"}
            ' isOpen is checked first because Application.OpenForms returns Nothing for a name
            ' that is not open, and calling Close on Nothing would throw.
            If isOpen(nombre) Then Application.OpenForms(nombre).Close()
        Next
        If isOpen("frmGrid1") Then Formas.frmGrid1.Close()
        Respuesta = DialogResult.OK
    End Sub

    ' Tools > Multiply prices by a factor: every price is multiplied once, so the total
    ' changes by the factor (P01 stands in two chapters).
    <Fact>
    Public Sub Multiplicar_precios_cambia_el_total_por_el_factor()
        ' The program is started only once per run. Each call still passes /z to EvaluarArgumentos
        ' and waits 300 ms for pending events.
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Try
                     NuevoPresupuesto(dir)
                     ' Baseline taken from the worked total in NuevoPresupuesto.
                     Assert.Equal(70D, pmt.totalReal)
                     Formas.frmMain.mnuToolsMultiplicarFactor.PerformClick()
                     ' Factor 2 gives P01 10→20 and P02 5→10, so the total becomes 2×20 + 4×10 +
                     ' 3×20 = 140. A doubled P01 price (40) would instead give 2×40 + 4×10 + 3×40
                     ' = 240.
                     Formas.frmMultiply.tbFactor.Text = "2"
                     Formas.frmMultiply.btAceptar.PerformClick()
                     Assert.Equal(140D, pmt.totalReal)
                     ' P01 at 20, not 40, shows the price was multiplied once even though P01 has
                     ' two lines.
                     Assert.Equal(20D, pmt.Concepto("P01").GetDataPrecio)
                 Finally
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' Multiply prices, error path: a factor that is no number gives a message and changes nothing.
    <Fact>
    Public Sub Factor_no_numerico_avisa_y_no_cambia_nada()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        ' Cleared before the UI work so that only messages answered during this test are searched
        ' at the end.
        Mensajes.Clear()
        EnUI(Sub()
                 Try
                     NuevoPresupuesto(dir)
                     Formas.frmMain.mnuToolsMultiplicarFactor.PerformClick()
                     Formas.frmMultiply.tbFactor.Text = "dos"
                     Formas.frmMultiply.btAceptar.PerformClick()
                     Assert.Equal(70D, pmt.totalReal)
                     ' The dialog stays open after the rejected factor, which is why Cerrar has
                     ' frmMultiply in its list.
                     Assert.True(isOpen("frmMultiply"))
                 Finally
                     Cerrar()
                 End Try
             End Sub)
        ' Checked after EnUI returns, once Cerrar has run. The timer has already added the message
        ' text to Mensajes.
        Assert.Contains(Mensajes, Function(m) m.Contains("numérico"))
    End Sub

    ' Tools > Adjust the budget reaches the amount typed within the tolerance.
    <Fact>
    Public Sub Ajustar_presupuesto_alcanza_el_importe()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Try
                     NuevoPresupuesto(dir)
                     Formas.frmMain.mnuToolsAjustarPresupuesto.PerformClick()
                     Formas.frmAdjust.tbImporte.Text = "100"
                     Formas.frmAdjust.btAceptar.PerformClick()
                     ' The tolerance comes from the margenErrorAJP user setting, or 0.01 when it
                     ' is absent. With 0.01 the total must land between 99.99 and 100.01.
                     Dim margen As Decimal = TDec(GetSetting("NORNEDOR", "CfgUser", "margenErrorAJP", "0.01"))
                     Assert.InRange(pmt.totalReal, 100D - margen, 100D + margen)
                 Finally
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' Tools > Delete quantities, real ones chosen and confirmed: they are zero afterwards.
    <Fact>
    Public Sub Eliminar_cantidades_reales_las_deja_a_cero()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Try
                     Dim ids = NuevoPresupuesto(dir)
                     ' Answers Yes to the message boxes the deletion shows while it runs.
                     Respuesta = DialogResult.Yes
                     Formas.frmMain.mnuToolsDeleteCant.PerformClick()
                     ' Only the real quantities box is ticked before continuing.
                     Formas.frmDeleteCant.cbReal.Checked = True
                     Formas.frmDeleteCant.btContinuar.PerformClick()
                     Dim d As clsDescomposicion = pmt.Concepto(ids("C01")).Descomposicion
                     ' Reads every line of C01 through its data view by index. cant_real is turned
                     ' into a Decimal from its text.
                     For i As Integer = 0 To d.numeroHijos - 1
                         Assert.Equal(0D, TDec(d.data_view(i)("cant_real").ToString))
                     Next
                     ' A total of 0 also covers C02's P01 line, so the deletion reached lines
                     ' outside C01.
                     Assert.Equal(0D, pmt.totalReal)
                 Finally
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' Tools > Apply data from the source base takes the base's price of each item.
    <Fact>
    Public Sub Aplicar_base_toma_los_precios_de_la_base()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        ' The current source base is kept and restored in Finally so later tests see it again.
        Dim anterior As clsPMTv8 = db_pmt
        EnUI(Sub()
                 Try
                     NuevoPresupuesto(dir)
                     ' A new base file in the test folder, opened with the same path as both
                     ' arguments.
                     db_pmt = New clsPMTv8(dir & "/base.pm7", dir & "/base.pm7")
                     db_pmt.SetBasePrecios(True)
                     Dim b As clsConcepto = db_pmt.Concepto(db_pmt.CrearNuevoConcepto())
                     ' The base concept has the same code as the budget's P01 but a different
                     ' price (12), so the applied price can be told apart.
                     b.SetDataString("codigo", "P01")
                     b.SetDataDecimal("precio", 12D)
                     db_pmt.UpdateDataSet("Conceptos")
                     Formas.frmMain.mnuToolsAplicarBF.PerformClick()
                     ' All three tick boxes are set explicitly, so the result does not depend on
                     ' how the dialog was last left.
                     Formas.frmApplyBase.cbSeleccion.Checked = False
                     Formas.frmApplyBase.cbPrecios.Checked = True
                     Formas.frmApplyBase.btContinuar.PerformClick()
                     Assert.Equal(12D, pmt.Concepto("P01").GetDataPrecio)
                     ' 2×12 + 4×5 + 3×12 = 80. P02 keeps 5 because the base has no P02.
                     Assert.Equal(80D, pmt.totalReal)
                 Finally
                     ' The test's base is closed before the previous one is put back.
                     db_pmt.Cerrar()
                     db_pmt = anterior
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' Edit > Go to > Code takes the grid to the item typed.
    <Fact>
    Public Sub Ir_a_codigo_lleva_la_rejilla_a_la_partida()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Try
                     NuevoPresupuesto(dir)
                     Formas.frmMain.mnuEditGoToCodigo.PerformClick()
                     Formas.frmGoTo.cbCodigo.Text = "P02"
                     Formas.frmGoTo.btAceptar.PerformClick()
                     ' g.Row is the grid's current row, so it should hold the code that was
                     ' searched for.
                     Dim g = Formas.frmGrid1.FlexGrid
                     Assert.Equal("P02", g.GetDataDisplay(g.Row, "codigo"))
                     ' A successful search closes frmGoTo.
                     Assert.False(isOpen("frmGoTo"))
                     ' A code with an apostrophe is found as well.
                     pmt.Concepto("P01").SetDataString("codigo", "P'01")
                     ' The renamed code is written to the data set before searching for it.
                     pmt.UpdateDataSet("Conceptos")
                     Formas.frmMain.mnuEditGoToCodigo.PerformClick()
                     Formas.frmGoTo.cbCodigo.Text = "P'01"
                     Formas.frmGoTo.btAceptar.PerformClick()
                     Assert.Equal("P'01", g.GetDataDisplay(g.Row, "codigo"))
                 Finally
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' Edit > Replace changes the text in the short texts of every concept.
    <Fact>
    Public Sub Reemplazar_texto_en_los_conceptos()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Try
                     NuevoPresupuesto(dir)
                     Formas.frmMain.mnuEditReplace.PerformClick()
                     ' Both short texts containing zanja are changed. The chapter texts do not
                     ' contain it, so they stay as they were.
                     Formas.frmReplace.tbBuscar.Text = "zanja"
                     Formas.frmReplace.tbReemplazar.Text = "pozo"
                     Formas.frmReplace.btReemplazar.PerformClick()
                     Assert.Equal("Excavación en pozo", pmt.Concepto("P01").GetDataTextoCorto)
                     Assert.Equal("Relleno de pozo", pmt.Concepto("P02").GetDataTextoCorto)
                 Finally
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' View > Long text: the text typed in the editor is saved to the item when File > Close closes the
    ' editor, and on a working copy (guardarLive NO) it counts for the save question; so does a line's note
    ' pending in View > Notes. Edit > Delete at a line's end joins the lines, as the Delete key does.
    <Fact>
    Public Sub Texto_largo_editado_se_guarda()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        ' The setting is read with SI as its default, set to NO for this test and restored in
        ' Finally, whether the test passes or fails.
        Dim antes As String = GetSetting("NORNEDOR", "CfgUser", "guardarLive", "SI")
        SaveSetting("NORNEDOR", "CfgUser", "guardarLive", "NO")
        EnUI(Sub()
                 Try
                     NuevoPresupuesto(dir)
                     ' Goes to P01 so that the notes and long text editors belong to P01's line.
                     ' That line's id is kept to check the note after reopening.
                     Formas.frmMain.mnuEditGoToCodigo.PerformClick()
                     Formas.frmGoTo.cbCodigo.Text = "P01"
                     Formas.frmGoTo.btAceptar.PerformClick()
                     Dim linea As Long = Formas.frmGrid1.id_linea_actual
                     Formas.frmMain.mnuViewNotes.PerformClick()
                     Formas.frmMain.mnuViewTL.PerformClick()
                     Assert.True(isOpen("frmLongText"))
                     Formas.frmNotes.tbTexto.Text = "Con entibación"
                     ' "Excavación en zanja" has 19 characters, so a caret at 19 sits just before
                     ' vbCrLf. Edit > Delete removes the line break and joins the text into the
                     ' sentence checked below.
                     Formas.frmLongText.tbTexto.Text = "Excavación en zanja" & vbCrLf & " de hasta 2 m de profundidad."
                     ' Focus is given to the long text box so that Edit > Delete acts on it.
                     Formas.frmLongText.tbTexto.Focus()
                     Formas.frmLongText.tbTexto.Select(19, 0)
                     Formas.frmMain.mnuEditDelete.PerformClick()
                     ' Yes answers the save question that File > Close raises.
                     Respuesta = DialogResult.Yes
                     ' Cleared here so that Mensajes(0) is the save question.
                     Mensajes.Clear()
                     Formas.frmMain.mnuFileClose.PerformClick()
                     Assert.False(isOpen("frmLongText") Or isOpen("frmNotes"))
                     Assert.Contains("¿Desea guardar los cambios", Mensajes(0))
                     ' The budget is read back from its file, so both assertions check what was
                     ' written to disk. Cerrar in the inner Finally releases the file.
                     Dim p As New clsPMTv8(dir & "/obra.pm7", dir & "/obra.pm7")
                     Try
                         Assert.Equal("Excavación en zanja de hasta 2 m de profundidad.", p.Concepto("P01").GetDataTextoLargo)
                         Assert.Equal("Con entibación", p.Partida(linea).GetDataString("notas"))
                     Finally
                         p.Cerrar()
                     End Try
                 Finally
                     Cerrar()
                     SaveSetting("NORNEDOR", "CfgUser", "guardarLive", antes)
                 End Try
             End Sub)
    End Sub

    ' Attach files (grid menu) adds the file chosen to the item's attachments in frmAA; with two
    ' web links added through "URL", Abrir hands each address and the file's local path to xdg-open;
    ' "Copiar a otras partidas" gives the sibling and the parent the same file and links.
    <Fact>
    Public Sub Adjuntar_archivo_a_la_partida()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        ' A small file with known content, compared after the failed download below.
        File.WriteAllText(dir & "/plano.txt", "plano")
        EnUI(Sub()
                 Try
                     NuevoPresupuesto(dir)
                     Formas.frmMain.mnuEditGoToCodigo.PerformClick()
                     Formas.frmGoTo.cbCodigo.Text = "P01"
                     Formas.frmGoTo.btAceptar.PerformClick()
                     ' The timer types this path into the file dialog that Attach files shows.
                     RutaDialogo = dir & "/plano.txt"
                     Formas.frmGrid1.mnuOpcionesRejillaAdjuntarArchivos.PerformClick()
                     Dim enlaces As String() = {"http://obra.example/ficha.pdf", "https://obra.example/planos?h=2"}
                     For Each enlace As String In enlaces
                         Formas.frmAA.btAA_URL.PerformClick()
                         Formas.frmDownloadURL.tbURL.Text = enlace
                         Formas.frmDownloadURL.btAdjuntarURL.PerformClick()
                     Next
                     Dim nodos = Formas.frmAA.tvArchivosAdjuntos.Nodes
                     ' Three entries are expected: the attached file, then the two links in the
                     ' order they were added.
                     Assert.Equal(3, nodos.Count)
                     Assert.Equal("plano.txt", nodos(0).Text)
                     ' The first expected line is the local path of the attached copy. It lies
                     ' under rutaAdjuntos, in a folder named by the node's ToolTipText, with the
                     ' path passed through RutaLocal. The other two lines are the links exactly as
                     ' typed.
                     Dim esperado As String() = {RutaLocal(pmt.rutaAdjuntos & "\" & nodos(0).ToolTipText & "\plano.txt"), enlaces(0), enlaces(1)}
                     Dim abrir = Function() As String()
                                     File.Delete(XdgOpen)
                                     For j As Integer = 0 To 2
                                         Formas.frmAA.tvArchivosAdjuntos.SelectedNode = nodos(j)
                                         Formas.frmAA.btAA_Abrir.PerformClick()
                                         For i As Integer = 1 To 50
                                             ' Length > j means line j + 1, the one for node j,
                                             ' has been written.
                                             If File.Exists(XdgOpen) AndAlso File.ReadAllLines(XdgOpen).Length > j Then Exit For
                                             Threading.Thread.Sleep(100)
                                         Next
                                     Next
                                     Return File.ReadAllLines(XdgOpen)
                                 End Function
                     Assert.Equal(esperado, abrir())
                     ' A download under the same name that fails leaves the attached file as it was.
                     Formas.frmAA.btAA_URL.PerformClick()
                     Formas.frmDownloadURL.tbURL.Text = "http://127.0.0.1:9/plano.txt"
                     ' The download uses the attached file's name, so a failed download could only
                     ' harm the existing copy.
                     Formas.frmDownloadURL.cbNombre.Text = "plano.txt"
                     Formas.frmDownloadURL.btDescargar.PerformClick()
                     Formas.frmDownloadURL.Close()
                     ' The copy still holds "plano".
                     Assert.Equal("plano", File.ReadAllText(esperado(0)))
                     ' Ver > Subir lists C01's (none), Ver > Bajar P01's again, at once.
                     Formas.frmMain.mnuViewSubir.PerformClick()
                     Assert.Equal(0, nodos.Count)
                     Formas.frmMain.mnuViewBajar.PerformClick()
                     Assert.Equal(esperado, abrir())
                     ' "Copiar a otras partidas" with the three ticked, to the sibling P02 and the parent C01.
                     For Each nodo As TreeNode In nodos
                         nodo.Checked = True
                     Next
                     Formas.frmAA.btAA_Transferir.PerformClick()
                     ' Node 0 is P02, the only other line inside C01.
                     Formas.frmTransferFiles.tvHermanos.Nodes(0).Checked = True
                     Formas.frmTransferFiles.cbPadre.Checked = True
                     Formas.frmTransferFiles.btTrasmitir.PerformClick()
                     For Each codigo As String In {"P02", "C01"}
                         Formas.frmMain.mnuEditGoToCodigo.PerformClick()
                         Formas.frmGoTo.cbCodigo.Text = codigo
                         Formas.frmGoTo.btAceptar.PerformClick()
                         ' Going to a chapter opens it on its first item; Subir selects the chapter itself.
                         If codigo = "C01" Then Formas.frmMain.mnuViewSubir.PerformClick()
                         ' id_textolargo must equal the concept's idx, which confirms the view is
                         ' on that code before its attachments are read.
                         Assert.Equal(pmt.Concepto(codigo).GetDataLong("idx"), id_textolargo)
                         Assert.Equal(3, nodos.Count)
                         Assert.Equal(esperado, abrir())
                     Next
                 Finally
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' Pasting an item whose decomposition differs asks through frmReplaceDP; "keep"
    ' leaves the budget's own, "replace" takes the pasted one.
    <Fact>
    Public Sub Pegar_partida_mantiene_o_reemplaza_su_descomposicion()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Dim origen As String = dir & "/origen.pm7"
        ' The source budget is built directly, without the UI. It holds chapter SC at the root,
        ' P01 inside SC, and MT01 inside P01 with quantity 2 at price 4, so P01 is worth 2×4 = 8
        ' there.
        Dim o As New clsPMTv8(origen, origen)
        Dim ids As New Dictionary(Of String, Long)
        For Each codigo As String In {"SC", "P01", "MT01"}
            ids(codigo) = o.CrearNuevoConcepto()
            o.Concepto(ids(codigo)).SetDataString("codigo", codigo)
            o.Concepto(ids(codigo)).SetDataBoolean("esCap", codigo = "SC")
        Next
        o.Concepto(ids("MT01")).SetDataDecimal("precio", 4D)
        o.UpdateDataSet("Conceptos")
        o.CrearNuevaPartida(0, ids("SC"), 1)
        ' This SC→P01 line is the one the copy-paste setting names as copied.
        Dim linea As Long = o.CrearNuevaPartida(ids("SC"), ids("P01"), 1)
        Dim linea_mt As Long = o.CrearNuevaPartida(ids("P01"), ids("MT01"), 1)
        o.UpdateDataSet("Descomposiciones")
        o.Partida(linea_mt).SetDataCantidad("cant_real", 2D)
        ' The source is closed before the paste reads it from its file.
        o.Cerrar()

        ' The super user flag and both copy-paste settings are saved here and restored in Finally.
        Dim super_usuario As Boolean = version_super_usuario
        Dim ruta_anterior As String = GetSetting("NORNEDOR", "CopyPaste", "pmt_origen", "")
        Dim lineas_anterior As String = GetSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")
        ' Set on each pass. When frmReplaceDP is open, the timer clicks whichever button boton
        ' holds.
        Dim boton As Button = Nothing
        ' The timer is started inside EnUI, so it ticks on the UI thread while PegarPartidas waits
        ' on frmReplaceDP.
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick, Sub()
                                   If isOpen("frmReplaceDP") AndAlso boton IsNot Nothing Then boton.PerformClick()
                               End Sub
        EnUI(Sub()
                 Try
                     Dim destino = NuevoPresupuesto(dir)
                     version_super_usuario = True
                     SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", origen)
                     ' The setting holds line ids between slashes. With one copied line of id 5 it
                     ' would be "/5/".
                     SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/" & linea & "/")
                     reloj.Start()
                     For Each reemplazar As Boolean In {False, True}
                         boton = If(reemplazar, Formas.frmReplaceDP.btReemplazar, Formas.frmReplaceDP.btMantener)
                         ' Reset before each paste so that both passes start from the same value.
                         dp_comparadas = ""
                         ' Pastes the copied line at position 1 of C01, where the target's own P01
                         ' (price 10, no lines) already stands.
                         pmt.Concepto(destino("C01")).Descomposicion.PegarPartidas(1)
                         Dim p01 As clsConcepto = pmt.Concepto("P01")
                         Assert.Equal(If(reemplazar, 1, 0), p01.Descomposicion.numeroHijos)
                         ' Keep leaves P01 with no lines at price 10. Replace brings in the
                         ' source's one MT01 line, so the price becomes 2×4 = 8.
                         Assert.Equal(If(reemplazar, 8D, 10D), p01.GetDataPrecio)
                     Next
                 Finally
                     reloj.Stop()
                     version_super_usuario = super_usuario
                     SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", ruta_anterior)
                     SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", lineas_anterior)
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' An item pasted into its own breakdown is refused; the lines keep their positions and the
    ' item its use count.
    <Fact>
    Public Sub Pegar_partida_en_su_propia_descomposicion_no_cambia_nada()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Dim ruta_anterior As String = GetSetting("NORNEDOR", "CopyPaste", "pmt_origen", "")
        Dim lineas_anterior As String = GetSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")
        EnUI(Sub()
                 Try
                     Dim ids = NuevoPresupuesto(dir)
                     Dim mt As Long = pmt.CrearNuevoConcepto()
                     pmt.Concepto(mt).SetDataString("codigo", "MT01")
                     pmt.UpdateDataSet("Conceptos")
                     ' Gives P01 a breakdown of one line, MT01, at position 1.
                     Dim linea_mt As Long = pmt.CrearNuevaPartida(ids("P01"), mt, 1)
                     pmt.UpdateDataSet("PMT")
                     ' The use count before the paste, for comparison afterwards.
                     Dim uso As Integer = pmt.Concepto("P01").GetDataInteger("uso")
                     ' The copy source is set to this same budget.
                     SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", pmt.rutaPresupuesto)
                     ' The copied line is C01's first line, the C01→P01 line, so pasting it into
                     ' P01's breakdown would place P01 inside itself.
                     SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/" & CLng(pmt.Concepto(ids("C01")).Descomposicion.data_view(0)("idx")) & "/")
                     Mensajes.Clear()
                     pmt.Concepto(ids("P01")).Descomposicion.PegarPartidas(1)
                     Assert.Contains(Mensajes, Function(m) m.Contains("P01 no puede pegarse"))
                     Assert.Equal(1, pmt.Concepto("P01").Descomposicion.numeroHijos)
                     Assert.Equal(1, pmt.Partida(linea_mt).GetDataPosicion)
                     Assert.Equal(uso, pmt.Concepto("P01").GetDataInteger("uso"))
                 Finally
                     SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", ruta_anterior)
                     SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", lineas_anterior)
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' The parametric price dialog lists the options of the item's parameters, works out the
    ' price and points the budget line at the instance of the chosen option.
    <Fact>
    Public Sub Precio_parametrico_genera_la_instancia_elegida()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        EnUI(Sub()
                 Try
                     Dim ids = NuevoPresupuesto(dir)
                     Dim id As Long = pmt.CrearNuevoConcepto()
                     pmt.Concepto(id).SetDataString("codigo", "ABC123$")
                     pmt.UpdateDataSet("Conceptos")
                     ' The new concept becomes the second line of C02.
                     pmt.CrearNuevaPartida(ids("C02"), id, 2)
                     pmt.UpdateDataSet("Descomposiciones")
                     Dim n As Integer = 1
                     ' Each row is nombre, titulo and valores, with the options in valores split
                     ' by |. The rows get idx 1, 2 and 3 in order.
                     For Each v As String() In {({"%A", "Espesor", "a|b"}), ({"$A", "", "10 cm|20 cm"}), ({"PRECIO", "", "5"})}
                         Dim cmd = pmt.cnn.CreateCommand()
                         ' The values hold no apostrophe, so each one stays inside its quotes.
                         cmd.CommandText = "INSERT INTO Variables (idx, id_concepto, nombre, titulo, valores) VALUES (" & n & "," & id & ",'" & v(0) & "','" & v(1) & "','" & v(2) & "')"
                         cmd.ExecuteNonQuery()
                         n += 1
                     Next
                     Formas.frmMain.mnuEditGoToCodigo.PerformClick()
                     Formas.frmGoTo.cbCodigo.Text = "ABC123$"
                     Formas.frmGoTo.btAceptar.PerformClick()
                     Dim linea As Long = Formas.frmGrid1.id_linea_actual
                     Formas.frmGrid1.mnuOpcionesRejillaModificarPrecioP.PerformClick()
                     Dim f = Formas.frmPriceP
                     Assert.Equal("Espesor", f.lblA.Text)
                     ' The list holds the options of the $A row, split at |, in order.
                     Assert.Equal(New Object() {"10 cm", "20 cm"}, f.cbA.Items.Cast(Of Object).ToArray)
                     ' Index 1 picks "20 cm". The resulting code ends in b, the second entry of
                     ' a|b, which gives ABC123b.
                     f.cbA.SelectedIndex = 1
                     Assert.Contains("ABC123b", f.lblPrecio.Text)
                     f.btAceptar.PerformClick()
                     ' The instance takes its price, 5, from the PRECIO row.
                     Assert.Equal(5D, pmt.Concepto("ABC123b").GetDataPrecio)
                     ' The budget line's hijo now holds the instance's idx instead of the concept
                     ' coded ABC123$.
                     Assert.Equal(pmt.Concepto("ABC123b").GetDataLong("idx"), pmt.Partida(linea).GetDataLong("hijo"))
                 Finally
                     Cerrar()
                 End Try
             End Sub)
    End Sub

    ' Base > Configure stores the data typed in the source base; with no base loaded it says
    ' so and does not stay open.
    <Fact>
    Public Sub Configurar_base_guarda_sus_datos()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        ' The current source base is kept and restored in the outer Finally.
        Dim anterior As clsPMTv8 = db_pmt
        Mensajes.Clear()
        Try
            EnUI(Sub()
                     ' null_pmt stands for "no base loaded" here.
                     db_pmt = null_pmt
                     Formas.frmMain.mnuBaseConfigurar.PerformClick()
                 End Sub)
            ' Lets the UI thread run its pending events and the timer for 300 ms before the
            ' checks.
            Esperar(300)
            EnUI(Sub()
                     Assert.Contains("No hay ninguna base de precios cargada.", Mensajes)
                     Assert.False(isOpen("frmConfigBase"))
                     db_pmt = New clsPMTv8(dir & "/base.pm7", dir & "/base.pm7")
                     db_pmt.SetBasePrecios(True)
                     Formas.frmMain.mnuBaseConfigurar.PerformClick()
                     Formas.frmConfigBase.tbCodigoCatalogo.Text = "CAT9"
                     Formas.frmConfigBase.btAceptar.PerformClick()
                     Assert.Equal("CAT9", db_pmt.GetOtrosDatos("codigo_catalogo", ""))
                 End Sub)
        Finally
            EnUI(Sub()
                     ' Closes only a base this test opened. The shared null_pmt stays open.
                     If db_pmt IsNot null_pmt Then db_pmt.Cerrar()
                     db_pmt = anterior
                 End Sub)
        End Try
    End Sub

End Class
