Imports System.IO
Imports Xunit

''' <summary>
''' Each test starts the program with IniciarTrasLicencia("/z"), builds a budget in a temporary
''' folder through AbrirObra, runs its UI steps inside EnUI, and closes the grid through Cerrar in
''' Finally, so a failed assertion still leaves no budget open for the next test.
''' </summary>
Public Class EdicionTests

    ''' <summary>
    ''' A budget made through clsPMTv8 in dir: C01 (P01 m2 12.5 x 10, P02 ud 4 x 2), C02 (P03 m 3 x 5),
    ''' or datos (code, text, unit, parent, price, quantity), then opened by the program (AbrirPresupuesto)
    ''' in frmGrid1 at the root. Returns its path.
    ''' </summary>
    Private Function AbrirObra(ByVal dir As String, Optional ByVal base As Boolean = False, Optional ByVal datos(,) As String = Nothing) As String
        ' The budget file is always named Obra.pm7, which is why the search tests expect Obra.pm7
        ' as the root node of the result tree.
        Dim ruta As String = Path.Combine(dir, "Obra.pm7")
        ' The same path is passed as both arguments, so the budget is created at ruta itself.
        Dim p As New clsPMTv8(ruta, ruta)
        If base Then p.SetBasePrecios(True)
        Dim ids As New Dictionary(Of String, Long)
        Dim posiciones As New Dictionary(Of Long, Integer)
        ' The default rows give the amounts the tests assert: P01 12.5 x 10 = 125, P02 4 x 2 = 8
        ' and P03 3 x 5 = 15, a real total of 148.
        If datos Is Nothing Then datos = {{"C01", "Capítulo uno", "", "", "0", "0"}, {"P01", "Partida uno", "m2", "C01", "12.5", "10"},
                                  {"P02", "Partida dos", "ud", "C01", "4", "2"}, {"C02", "Capítulo dos", "", "", "0", "0"},
                                  {"P03", "Partida tres", "m", "C02", "3", "5"}}
        ' The shared pmt points at the budget being built for the whole loop and is set back at
        ' the end, before AbrirPresupuesto opens the file on its own.
        Dim pmt_anterior As clsPMTv8 = pmt
        pmt = p
        ' Rows are read in order and a parent is looked up in ids by its code, so each parent must
        ' come before its children; a parent code not seen yet throws KeyNotFoundException.
        For i As Integer = 0 To datos.GetLength(0) - 1
            Dim c As clsConcepto = p.Concepto(p.CrearNuevoConcepto())
            c.SetDataString("codigo", datos(i, 0))
            c.SetDataString("textocorto", datos(i, 1))
            c.SetDataString("ud", datos(i, 2))
            ' A row with an empty parent column becomes a chapter; every row with a parent, even
            ' one that has children of its own, is stored as a non-chapter.
            c.SetDataBoolean("esCap", datos(i, 3) = "")
            ' Val always reads a period as the decimal point, so "12.5" and "0.15" parse the same
            ' under any regional setting.
            c.SetDataDecimal("precio", CDec(Val(datos(i, 4))))
            p.UpdateDataSet("Conceptos")
            ' The concept's idx is read back after UpdateDataSet and kept under its code, for
            ' later rows that name this code as their parent.
            ids(datos(i, 0)) = CLng(c.GetDataString("idx"))
            ' Parent 0 stands for the root, so chapters are hung directly under the budget.
            Dim padre As Long = If(datos(i, 3) = "", 0, ids(datos(i, 3)))
            ' Positions are counted per parent from 1: C01 gets 1 and C02 gets 2 under the root,
            ' and P01 and P02 get 1 and 2 under C01.
            posiciones(padre) = If(posiciones.ContainsKey(padre), posiciones(padre), 0) + 1
            Dim idp As Long = p.CrearNuevaPartida(padre, ids(datos(i, 0)), posiciones(padre))
            p.UpdateDataSet("Descomposiciones")
            ' Only child lines get a real quantity; lines under the root keep none, so the root's
            ' amounts come from their children.
            If datos(i, 3) <> "" Then p.Partida(idp).SetDataCantidad("cant_real", CDec(Val(datos(i, 5))))
        Next
        ' Amounts are recalculated and the file is closed before it is opened again, so the
        ' program reads a budget whose totals are already stored.
        p.ActualizarPresupuesto()
        p.Cerrar()
        pmt = pmt_anterior
        AbrirPresupuesto(ruta)
        Return ruta
    End Function

    ''' <summary>Rows shown in frmGrid1: code -> grid row.</summary>
    Private Function Filas() As Dictionary(Of String, Integer)
        ' Rows are read from the first non-fixed row to the last.
        Dim g = Formas.frmGrid1.FlexGrid
        Dim r As New Dictionary(Of String, Integer)
        For i As Integer = g.Rows.Fixed To g.Rows.Count - 1
            Dim codigo As String = g.GetDataDisplay(i, "codigo")
            ' Rows with an empty code, such as the blank append row at the bottom, are left out;
            ' if two rows show the same code, the later row wins.
            If codigo <> "" Then r(codigo) = i
        Next
        Return r
    End Function

    ''' <summary>Types texto into a cell of frmGrid1 through the grid's edit path (BeforeEdit ... AfterEdit).</summary>
    Private Sub Escribir(ByVal fila As Integer, ByVal columna As String, ByVal texto As String)
        ' The cell is selected first, and StartEditing must return True; a refused start fails the
        ' test here rather than later on a wrong value.
        Dim g = Formas.frmGrid1.FlexGrid
        g.Select(fila, g.Cols(columna).Index, True)
        Assert.True(g.StartEditing(fila, g.Cols(columna).Index, ChrW(0)))
        ' The text goes straight into the editor and FinishEditing commits it through the grid's
        ' own checks, so a refused value leaves a message in Mensajes instead of a change.
        g.Editor.Text = texto
        g.FinishEditing()
    End Sub

    Private Sub Cerrar()
        EnUI(Sub()
                 ' Answering No to the prompt raised on close discards the budget's unsaved
                 ' changes; Respuesta is set back to OK afterwards so later prompts get the usual
                 ' answer.
                 Respuesta = DialogResult.No
                 ' The check on isOpen lets Cerrar run after tests that have already closed the
                 ' grid themselves.
                 If isOpen("frmGrid1") Then Formas.frmGrid1.Close()
                 Respuesta = DialogResult.OK
             End Sub)
    End Sub

    ' F10 on chapter C01 shows its two items; F9 returns to the chapters; F11 goes on to C02.
    <Fact>
    Public Sub Navegar_por_el_arbol()
        ' Every test starts the same way, with IniciarTrasLicencia("/z") followed by a new
        ' temporary folder for the budget.
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     Dim g = Formas.frmGrid1.FlexGrid
                     ' At the root only the two chapters show, because the blank append row has no
                     ' code.
                     Assert.Equal({"C01", "C02"}, Filas.Keys.ToArray)
                     g.Select(Filas("C01"), g.Cols("codigo").Index, True)
                     ' Going down acts on the selected row, which is why C01 is selected first.
                     Formas.frmMain.mnuViewBajar.PerformClick()
                     Assert.Equal({"P01", "P02"}, Filas.Keys.ToArray)
                     ' Going to the next chapter from inside C01 shows C02's single item.
                     Formas.frmMain.mnuViewSiguiente.PerformClick()
                     Assert.Equal({"P03"}, Filas.Keys.ToArray)
                     Formas.frmMain.mnuViewSubir.PerformClick()
                     Assert.Equal({"C01", "C02"}, Filas.Keys.ToArray)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' A new item typed on the append row of C01 (code, unit, text, quantity, price) is
    ' stored and the chapter's amount recalculated; Insert adds an empty row, Edit > Delete removes P02.
    <Fact>
    Public Sub Editar_partidas_en_la_rejilla()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     Dim g = Formas.frmGrid1.FlexGrid
                     g.Select(Filas("C01"), g.Cols("codigo").Index, True)
                     ' The last grid row after going down is the blank append row, where a new
                     ' item is typed.
                     Formas.frmGrid1.BajarNivel()
                     Dim fila As Integer = g.Rows.Count - 1
                     Escribir(fila, "codigo", "p04")
                     Escribir(fila, "ud", "m3")
                     Escribir(fila, "textocorto", "Partida cuatro")
                     ' simbolo_decimal makes the typed quantity 10.5 readable under the current
                     ' decimal separator.
                     Escribir(fila, "cant_real", "10" & simbolo_decimal & "5")
                     Escribir(fila, "precio", "3")
                     ' The code was typed as p04 but is fetched as P04, so the test expects the
                     ' stored code in upper case.
                     Dim p04 As clsConcepto = pmt.Concepto("P04")
                     Assert.Equal("m3", p04.GetDataUnidades)
                     Assert.Equal("Partida cuatro", p04.GetDataTextoCorto)
                     Assert.Equal(3D, p04.GetDataPrecio)
                     ' The new item adds 10.5 x 3 = 31.5 to the starting 148.
                     Assert.Equal(148D + 31.5D, pmt.totalReal)
                     Assert.Equal({"P01", "P02", "P04"}, Filas.Keys.ToArray)
                     ' Edit > Delete in the cell editor removes the selected word, as the Delete key does.
                     Assert.True(g.StartEditing(Filas("P04"), g.Cols("textocorto").Index, ChrW(0)))
                     ' On "Partida cuatro", selecting 7 characters from index 7 takes " cuatro"
                     ' with its leading space, so deleting it leaves "Partida".
                     CType(g.Editor, TextBox).Select(7, 7)
                     Formas.frmMain.mnuEditDelete.PerformClick()
                     g.FinishEditing()
                     Assert.Equal("Partida", p04.GetDataTextoCorto)

                     ' The row count is kept so that the insert can be checked as exactly one new
                     ' row.
                     Dim filas_antes As Integer = g.Rows.Count
                     g.Select(Filas("P02"), g.Cols("codigo").Index, True)
                     Formas.frmMain.mnuEditInsert.PerformClick()
                     Assert.Equal(filas_antes + 1, g.Rows.Count)
                     ' P02 is looked up again because the inserted row has moved it down a row.
                     g.Select(Filas("P02"), g.Cols("codigo").Index, True)
                     ' Yes confirms the delete prompt.
                     Respuesta = DialogResult.Yes
                     g.Focus()
                     Formas.frmMain.mnuEditDelete.PerformClick() ' as the Delete key
                     Assert.Equal({"P01", "P04"}, Filas.Keys.ToArray)
                     ' Removing P02 takes its 4 x 2 = 8 away: 148 - 8 + 31.5 = 171.5.
                     Assert.Equal(140D + 31.5D, pmt.totalReal)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' The code of an existing item typed on the append row of the root is refused, also where
    ' chapters may mix items and subchapters, as items go in chapters; the root keeps its two
    ' chapters and P03 its one line.
    <Fact>
    Public Sub Partida_existente_no_entra_en_la_raiz()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     ' Mixed chapters are allowed here, so the refusal below is shown to come from
                     ' the root level itself; Finally sets the flag back.
                     permitir_mezclar = True
                     Dim g = Formas.frmGrid1.FlexGrid
                     ' Messages are cleared first, so the check below sees only what this single
                     ' entry produced.
                     Mensajes.Clear()
                     Escribir(g.Rows.Count - 1, "codigo", "P03")
                     Assert.Contains("nivel raíz", String.Join("|", Mensajes))
                     Assert.Equal({"C01", "C02"}, Filas.Keys.ToArray)
                     Dim cuenta = pmt.cnn.CreateCommand()
                     ' Descomposiciones holds one row per place a concept is used, so counting the
                     ' rows whose hijo is P03 shows that the refused entry added no second line.
                     cuenta.CommandText = "SELECT COUNT(*) FROM Descomposiciones WHERE hijo=" & pmt.Concepto("P03").GetDataLong("idx")
                     Assert.Equal(1, CInt(cuenta.ExecuteScalar()))
                 End Sub)
        Finally
            permitir_mezclar = False
            Cerrar()
        End Try
    End Sub

    ''' <summary>Opens C01 of the open budget in frmGrid1 and makes frmGrid1 the active window.</summary>
    Private Sub EntrarEn(ByVal capitulo As String)
        Dim g = Formas.frmGrid1.FlexGrid
        ' frmGrid1 is activated and its grid focused before the chapter row is selected;
        ' BajarNivel then opens the chapter on that selected row.
        Formas.frmGrid1.Activate()
        g.Focus()
        g.Select(Filas(capitulo), g.Cols("codigo").Index, True)
        Formas.frmGrid1.BajarNivel()
    End Sub

    ' With P01 certified, "Siguiente certificación" keeps a copy of certification 1 and
    ' numCert goes to 2.
    <Fact>
    Public Sub Siguiente_certificacion()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     EntrarEn("C01")
                     ' The grid's idx column holds the line id that Partida expects, and 4 units
                     ' of P01 are certified so there is something to carry into the next
                     ' certification.
                     pmt.Partida(CLng(Formas.frmGrid1.FlexGrid.GetData(Filas("P01"), "idx"))).SetDataCantidad("cant_cert", 4D)
                     ' A new budget starts at certification 1.
                     Assert.Equal("1", pmt.GetOtrosDatos("numCert"))
                     Formas.frmMain.mnuToolsNextCert.PerformClick()
                     Formas.frmNextCert.btAceptar.PerformClick()
                     Assert.False(isOpen("frmNextCert"))
                     ' The copy of certification 1 is written next to rutaAdjuntos, with " -
                     ' Certificación [1].pm7" appended to that path.
                     Assert.True(File.Exists(pmt.rutaAdjuntos & " - Certificación [1].pm7"))
                     Assert.Equal("2", pmt.GetOtrosDatos("numCert"))
                     ' The shared num_cert moves to 2 along with the value stored in the budget.
                     Assert.Equal(2, num_cert)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ''' <summary>Keeps the copy/paste settings (CopyPaste\*) that a paste test changes; the action returned restores them.</summary>
    Private Function GuardarCopiaPega() As Action
        ' The six CopyPaste settings are read under the NORNEDOR key before the test runs.
        Dim ajustes = {"pmt_origen", "pmt_origen_adjuntos", "lineasD_origen", "lineasMC_origen", "conceptos_origen", "codigo_especial"}
        ' A setting that does not exist reads as "/", and the returned action writes that "/"
        ' back, so restoring creates any setting that was missing.
        Dim anteriores = ajustes.Select(Function(a) GetSetting("NORNEDOR", "CopyPaste", a, "/")).ToArray
        Return Sub()
                   For i As Integer = 0 To ajustes.Length - 1
                       SaveSetting("NORNEDOR", "CopyPaste", ajustes(i), anteriores(i))
                   Next
               End Sub
    End Function

    ' P01 copied in C01 and pasted in C02 of the same budget, and in another budget.
    <Fact>
    Public Sub Copiar_y_pegar_partidas()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Dim restaurar As Action = GuardarCopiaPega()
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     EntrarEn("C01")
                     Dim g = Formas.frmGrid1.FlexGrid
                     ' Cut on the empty entry row's code, with no row selected, cuts nothing.
                     g.Select(g.Rows.Count - 1, g.Cols("codigo").Index, True)
                     Formas.frmMain.mnuEditCut.PerformClick()
                     Assert.Equal({"P01", "P02"}, Filas.Keys.ToArray)
                     ' Copy works on selected rows, so P01's row is marked as selected rather than
                     ' given a current cell.
                     g.Rows(Filas("P01")).Selected = True
                     Formas.frmMain.mnuEditCopy.PerformClick()
                     ' Going up to the root and into C02 puts the blank append row of C02 at the
                     ' bottom, where the paste lands.
                     Formas.frmGrid1.SubirNivel()
                     EntrarEn("C02")
                     g.Select(g.Rows.Count - 1, g.Cols("codigo").Index, True)
                     Formas.frmMain.mnuEditPaste.PerformClick()
                     Assert.Equal({"P03", "P01"}, Filas.Keys.ToArray)
                     ' The pasted P01 keeps its quantity and price, adding 12.5 x 10 = 125 to 148.
                     Assert.Equal(148D + 125D, pmt.totalReal)
                     ' The first budget is closed without saving, and a second one is made in a
                     ' new folder; the second paste works after the source budget is gone.
                     Respuesta = DialogResult.No
                     Formas.frmGrid1.Close()
                     Respuesta = DialogResult.OK
                     AbrirObra(CarpetaTemporal())
                     EntrarEn("C02")
                     g = Formas.frmGrid1.FlexGrid
                     g.Select(g.Rows.Count - 1, g.Cols("codigo").Index, True)
                     Formas.frmMain.mnuEditPaste.PerformClick()
                     Assert.Equal({"P03", "P01"}, Filas.Keys.ToArray)
                     ' The second budget also starts at 148, so the same 273 shows that P01
                     ' arrived with its quantity and price.
                     Assert.Equal(148D + 125D, pmt.totalReal)
                 End Sub)
        Finally
            restaurar()
            Cerrar()
        End Try
    End Sub

    ' Pegado especial (super user) of chapter D01 into a base replaces the base's D01A (MO1 1) by
    ' the source's, with its own lines: MO1 2 + MT1 10 = 31,5; and the base's parametric D01P$ (10/20 cm)
    ' by the source's, with its own options (15/25/35 cm) and no parameter rows left over.
    <Fact>
    Public Sub Pegado_especial_en_una_base()
        IniciarTrasLicencia("/z")
        Dim restaurar As Action = GuardarCopiaPega()
        ' The super-user flag is kept so that Finally can restore it after the test turns it on.
        Dim super As Boolean = version_super_usuario
        ' The opciones helper adds a Variables row named $A with the given options for D01P$ in
        ' the current pmt, so it must run after AbrirObra; idx_variables is advanced to keep the
        ' next id unique.
        Dim opciones = Sub(valores As String)
                           Dim cmd = pmt.cnn.CreateCommand()
                           cmd.CommandText = "INSERT INTO Variables (idx, id_concepto, nombre, valores) VALUES (" & pmt.idx_variables & "," & pmt.Concepto("D01P$").GetDataLong("idx") & ",'$A','" & valores & "')"
                           cmd.ExecuteNonQuery()
                           pmt.idx_variables += 1
                       End Sub
        Try
            EnUI(Sub()
                     ' In the source, D01A is priced by its lines: MO1 15 x 2 = 30 plus MT1 0.15 x
                     ' 10 = 1.5, which gives 31.5.
                     AbrirObra(CarpetaTemporal(), False, {{"D01", "Capítulo D", "", "", "0", "0"}, {"D01A", "Muro", "m2", "D01", "0", "1"},
                                                          {"MO1", "Peón", "h", "D01A", "15", "2"}, {"MT1", "Arena", "kg", "D01A", "0.15", "10"},
                                                          {"D01P$", "Solera", "m2", "D01", "0", "1"}})
                     opciones("15 cm|25 cm|35 cm")
                     Dim g = Formas.frmGrid1.FlexGrid
                     Formas.frmGrid1.Activate()
                     g.Focus()
                     g.Rows(Filas("D01")).Selected = True
                     ' Copying the chapter row D01 copies the chapter together with what it
                     ' contains.
                     Formas.frmMain.mnuEditCopy.PerformClick()
                     Respuesta = DialogResult.No
                     Formas.frmGrid1.Close()
                     Respuesta = DialogResult.OK
                     ' The base has its own D01A, with only MO1 x 1 (15), and its own D01P$ with
                     ' two options.
                     AbrirObra(CarpetaTemporal(), True, {{"C01", "Capítulo uno", "", "", "0", "0"}, {"D01A", "Muro", "m2", "C01", "0", "1"},
                                                         {"MO1", "Peón", "h", "D01A", "15", "1"}, {"D01P$", "Solera", "m2", "C01", "0", "1"}})
                     opciones("10 cm|20 cm")
                     version_super_usuario = True
                     g = Formas.frmGrid1.FlexGrid
                     Formas.frmGrid1.Activate()
                     g.Focus()
                     g.Select(g.Rows.Count - 1, g.Cols("codigo").Index, True)
                     Formas.frmMain.mnuEditSpecialPaste.PerformClick()
                     ' D01A now has the source's two lines instead of the base's one.
                     Assert.Equal(2, pmt.Concepto("D01A").Descomposicion.numeroHijos)
                     Assert.Equal(31.5D, pmt.Concepto("D01A").GetDataPrecio)
                     ' The third option, "35 cm", exists only in the source's list of three.
                     Assert.Equal("35 cm", pmt.ValorParametroString(pmt.Concepto("D01P$").GetDataLong("idx"), "$A", "c", 3))
                     Dim cuenta = pmt.cnn.CreateCommand()
                     cuenta.CommandText = "SELECT COUNT(*) FROM Variables"
                     ' A single Variables row is left, so the base's $A row for D01P$ was replaced
                     ' rather than kept alongside the new one.
                     Assert.Equal(1, CInt(cuenta.ExecuteScalar()))
                 End Sub)
        Finally
            version_super_usuario = super
            restaurar()
            Cerrar()
        End Try
    End Sub

    ' A price typed in the grid is undone and redone from the Edit menu.
    <Fact>
    Public Sub Deshacer_y_rehacer()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     EntrarEn("C01")
                     Escribir(Filas("P01"), "precio", "20")
                     Assert.Equal(20D, pmt.Concepto("P01").GetDataPrecio)
                     ' Raising P01's price to 20 makes it 20 x 10 = 200 instead of 125, so the
                     ' total goes from 148 to 223.
                     Assert.Equal(148D + 75D, pmt.totalReal)
                     Formas.frmMain.mnuEditUndo.PerformClick()
                     Assert.Equal(12.5D, pmt.Concepto("P01").GetDataPrecio)
                     Assert.Equal(148D, pmt.totalReal)
                     Formas.frmMain.mnuEditRedo.PerformClick()
                     Assert.Equal(20D, pmt.Concepto("P01").GetDataPrecio)
                     Assert.Equal(148D + 75D, pmt.totalReal)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' P02, with a file attached, deleted from the grid, undone and redone: the redo takes the
    ' attachment from it again, as the delete did.
    <Fact>
    Public Sub Deshacer_y_rehacer_el_borrado_de_una_partida_con_adjunto()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        ' The attachment file is written into the budget's temporary folder before the budget is
        ' built there.
        File.WriteAllText(Path.Combine(dir, "plano.txt"), "plano")
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     EntrarEn("C01")
                     Dim idx As Long = pmt.Concepto("P02").GetDataLong("idx")
                     pmt.Concepto("P02").AñadirArchivoAdjunto(0, Path.Combine(dir, "plano.txt"), 0, "plano", "")
                     ' The helper counts the Adjuntos rows filed under a concept id; a deleted
                     ' concept's attachments are expected under the negative of its id.
                     Dim adjuntos = Function(id As Long) As Integer
                                        Dim cuenta = pmt.cnn.CreateCommand()
                                        cuenta.CommandText = "SELECT COUNT(*) FROM Adjuntos WHERE id_concepto=" & id
                                        Return CInt(cuenta.ExecuteScalar())
                                    End Function
                     Assert.Equal(1, adjuntos(idx))
                     Dim g = Formas.frmGrid1.FlexGrid
                     g.Select(Filas("P02"), g.Cols("codigo").Index, True)
                     Respuesta = DialogResult.Yes
                     g.Focus()
                     Formas.frmMain.mnuEditDelete.PerformClick()
                     ' After the delete the attachment is filed under -idx and none is left under
                     ' idx.
                     Assert.Equal({0, 1}, {adjuntos(idx), adjuntos(-idx)})
                     Formas.frmMain.mnuEditUndo.PerformClick()
                     ' Undo puts the attachment back under P02's id.
                     Assert.Equal({1, 0}, {adjuntos(idx), adjuntos(-idx)})
                     Formas.frmMain.mnuEditRedo.PerformClick()
                     Assert.Equal({0, 1}, {adjuntos(idx), adjuntos(-idx)})
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' Undoing the addition of P02's first attachment (or redoing its deletion) takes its row from P02,
    ' under -P02 as a deleted concept's, and moves the second one up to position 1.
    <Fact>
    Public Sub Deshacer_un_adjunto_lo_quita_del_concepto()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        File.WriteAllText(Path.Combine(dir, "a.txt"), "a")
        File.WriteAllText(Path.Combine(dir, "b.txt"), "b")
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     Dim p02 As clsConcepto = pmt.Concepto("P02")
                     Dim idx As Long = p02.GetDataLong("idx")
                     p02.AñadirArchivoAdjunto(0, Path.Combine(dir, "a.txt"), 0, "a", "")
                     p02.AñadirArchivoAdjunto(0, Path.Combine(dir, "b.txt"), 0, "b", "")
                     Dim consulta = pmt.cnn.CreateCommand()
                     consulta.CommandText = "SELECT idx FROM Adjuntos WHERE nombre_archivo='a.txt'"
                     ' A CambiosDH row is built by hand, with the table name and the idx and
                     ' id_referencia fields in tagged form, and handed to RestoreEliminarRegistro,
                     ' as the undo of a.txt's addition would be.
                     Dim cambio As DataRow = pmt.dataset.Tables("CambiosDH").NewRow()
                     cambio("tabla") = "Adjuntos"
                     cambio("campos") = "<idx>" & CLng(consulta.ExecuteScalar()) & "</idx><id_referencia>" & idx & "</id_referencia>"
                     RestoreEliminarRegistro(cambio)
                     ' The || operator joins the concept id, file name and position into one
                     ' string per row, in idx order.
                     consulta.CommandText = "SELECT id_concepto || '|' || nombre_archivo || '|' || posicion FROM Adjuntos ORDER BY idx"
                     Dim filas As New List(Of String)
                     Using lector = consulta.ExecuteReader()
                         While lector.Read() : filas.Add(lector.GetString(0)) : End While
                     End Using
                     ' a.txt is now filed under -idx, and b.txt, which was second, has moved up to
                     ' position 1 under P02.
                     Assert.Equal({-idx & "|a.txt|1", idx & "|b.txt|1"}, filas)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' P01 moved from C01 to C02 with "Mover a ...".
    <Fact>
    Public Sub Mover_partida_a_otro_capitulo()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     EntrarEn("C01")
                     Dim g = Formas.frmGrid1.FlexGrid
                     g.Rows(Filas("P01")).Selected = True
                     ' Moving acts on the selected row, so P01 is marked as selected first.
                     Formas.frmMain.mnuEditMoveTo.PerformClick()
                     Formas.frmMoveTo.tbCodigo.Text = "C02"
                     ' frmMoveTo is filled with the target chapter's code, and its move button
                     ' carries out the move.
                     Formas.frmMoveTo.btMover.PerformClick()
                     Assert.Equal({"P02"}, Filas.Keys.ToArray)
                     Dim c02 = pmt.Concepto("C02").Descomposicion
                     ' C02 now holds P03 and P01.
                     Assert.Equal(2, c02.numeroHijos)
                     ' Moving a line changes no amount, so the total stays 148.
                     Assert.Equal(148D, pmt.totalReal)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    Private Function Nodos(ByVal n As TreeNodeCollection) As String
        ' Each node gives the first word of its text, followed by its children in parentheses, so
        ' a budget with C02 containing P03 reads "Obra.pm7(C02(P03))".
        Return String.Join(",", n.Cast(Of TreeNode).Select(Function(x) x.Text.Trim.Split(" "c)(0) & If(x.Nodes.Count > 0, "(" & Nodos(x.Nodes) & ")", "")))
    End Function

    ' "tres" searched from the toolbar box lists P03 under C02, and so does "tr*s"; clicking it opens C02 at P03.
    ' In a price base the same search goes through BuscarTextoBase.
    <Fact>
    Public Sub Buscar_en_presupuesto_y_base()
        IniciarTrasLicencia("/z")
        Try
            EnUI(Sub() AbrirObra(CarpetaTemporal()))
            ' The wait falls between two separate EnUI calls, so the budget's windows can draw
            ' before the screen pixel is read.
            Esperar(300)
            EnUI(Sub()
                     ' The box is drawn over the menu and tool bars (under Mono only once brought to the front).
                     Dim caja As Rectangle = Formas.frmMain.tbBusqueda.RectangleToScreen(Formas.frmMain.tbBusqueda.ClientRectangle)
                     Using b As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(b)
                         ' A single pixel 10 from the right edge, at mid-height of the search box,
                         ' is copied from the screen; it must have the window colour, so nothing
                         ' covers the box.
                         g.CopyFromScreen(caja.Right - 10, caja.Top + caja.Height \ 2, 0, 0, New Size(1, 1))
                         Assert.Equal(SystemColors.Window.ToArgb, b.GetPixel(0, 0).ToArgb)
                     End Using
                     Formas.frmMain.tbBusqueda.Text = "tres"
                     Formas.frmMain.mnuEditSearch.PerformClick()
                     Dim arbol As TreeView = Formas.frmSearch.tvBusqueda
                     Assert.Equal("Obra.pm7(C02(P03))", Nodos(arbol.Nodes))
                     ' The asterisk in "tr*s" acts as a wildcard and finds the same item as
                     ' "tres".
                     Formas.frmMain.tbBusqueda.Text = "tr*s"
                     Formas.frmMain.mnuEditSearch.PerformClick()
                     Assert.Equal("Obra.pm7(C02(P03))", Nodos(arbol.Nodes))
                     ' The path to P03 goes from the budget node through C02.
                     Dim p03 As TreeNode = arbol.Nodes(0).Nodes(0).Nodes(0)
                     ' OnNodeMouseClick is protected, so it is called through reflection to act as
                     ' a left click on P03.
                     GetType(TreeView).GetMethod("OnNodeMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(arbol, {New TreeNodeMouseClickEventArgs(p03, MouseButtons.Left, 1, 0, 0)})
                     Assert.Equal({"P03"}, Filas.Keys.ToArray)
                     ' The grid opens C02 with its current row on P03.
                     Assert.Equal(Filas("P03"), Formas.frmGrid1.FlexGrid.Row)
                     Formas.frmSearch.Close()
                     Respuesta = DialogResult.No
                     Formas.frmGrid1.Close()
                     Respuesta = DialogResult.OK
                     ' The second budget is built as a price base, and the same search must find
                     ' P03 in it.
                     AbrirObra(CarpetaTemporal(), True)
                     Assert.True(pmt.esBasePrecios)
                     Formas.frmMain.tbBusqueda.Text = "tres"
                     Formas.frmMain.mnuEditSearch.PerformClick()
                     Assert.Equal("Obra.pm7(C02(P03))", Nodos(Formas.frmSearch.tvBusqueda.Nodes))
                     Formas.frmSearch.Close()
                 End Sub)
        Finally
            Esperar(500) ' the {Home} key mnuEditSearch sends to the result tree
            Cerrar()
        End Try
    End Sub

    ' "Transformar cantidades", Real -> Certificado copied for the chapter range C02 to C02: the
    ' certified total equals C02's real amount.
    <Fact>
    Public Sub Transformar_cantidades()
        IniciarTrasLicencia("/z")
        Try
            EnUI(Sub()
                     AbrirObra(CarpetaTemporal())
                     ' No quantity is certified in a new budget, so its certified total starts at
                     ' 0.
                     Assert.Equal(0D, pmt.totalCertificado)
                     Formas.frmMain.mnuToolsTransform.PerformClick()
                     With Formas.frmTransform
                         .rbCapitulos.Checked = True
                         ' Index 1 in both lists stands for C02, so the range covers that chapter
                         ' alone.
                         .cbDesde.SelectedIndex = 1
                         .cbHasta.SelectedIndex = 1
                         .rbRC.Checked = True
                         .rbCopiar.Checked = True
                         .btTransformar.PerformClick()
                     End With
                     Assert.False(isOpen("frmTransform"))
                     ' The real quantity of P03 is copied as its certified quantity, so the
                     ' certified total is 3 x 5 = 15, C02's real amount.
                     Assert.Equal(15D, pmt.totalCertificado)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' "Eliminar descomposiciones", all: P01 loses its line MT1 (and MT1 goes) and keeps its price.
    <Fact>
    Public Sub Eliminar_descomposiciones()
        IniciarTrasLicencia("/z")
        Try
            EnUI(Sub()
                     AbrirObra(CarpetaTemporal())
                     ' MT1 is given no price and hung under P01 at position 1, so P01 has a single
                     ' line to lose.
                     Dim mt1 As clsConcepto = pmt.Concepto(pmt.CrearNuevoConcepto())
                     mt1.SetDataString("codigo", "MT1")
                     pmt.UpdateDataSet("Conceptos")
                     pmt.CrearNuevaPartida(CLng(pmt.Concepto("P01").GetDataString("idx")), CLng(mt1.GetDataString("idx")), 1)
                     pmt.UpdateDataSet("Descomposiciones")
                     Assert.Equal(1, pmt.Concepto("P01").Descomposicion.numeroHijos)
                     Respuesta = DialogResult.Yes
                     Formas.frmMain.mnuToolsDeleteDPs.PerformClick()
                     ' frmDeleteDesc opens with the option for all already ticked.
                     Assert.True(Formas.frmDeleteDesc.rbTodos.Checked)
                     Formas.frmDeleteDesc.btContinuar.PerformClick()
                     Assert.Equal(0, pmt.Concepto("P01").Descomposicion.numeroHijos)
                     Assert.False(pmt.ExisteConcepto("MT1"))
                     ' P01 keeps its price of 12.5 even after its line is gone.
                     Assert.Equal(12.5D, pmt.Concepto("P01").GetDataPrecio)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' "Eliminar precios (presupuesto ciego)": every price and amount goes to 0, quantities stay.
    <Fact>
    Public Sub Presupuesto_ciego()
        IniciarTrasLicencia("/z")
        Try
            EnUI(Sub()
                     AbrirObra(CarpetaTemporal())
                     ' Yes confirms the prompt before the prices are removed.
                     Respuesta = DialogResult.Yes
                     Formas.frmMain.mnuToolsDeletePrecios.PerformClick()
                     Assert.Equal(0D, pmt.Concepto("P01").GetDataPrecio)
                     Assert.Equal(0D, pmt.totalReal)
                     EntrarEn("C01")
                     ' P01's real quantity of 10 is still there after its price went to 0.
                     Assert.Equal(10D, pmt.Partida(CLng(Formas.frmGrid1.FlexGrid.GetData(Filas("P01"), "idx"))).GetDataDecimal("cant_real"))
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' File > "Generar archivos adjuntos" fetches an item's attachment that has only its URL into
    ' the budget's attachment folder and records it as stored (MD5 set, URL cleared).
    <Fact>
    Public Sub Generar_archivos_adjuntos_descarga_los_enlazados()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Dim foto As String = Path.Combine(dir, "foto.txt")
        Dim plano As String = Path.Combine(dir, "web", "plano.txt")
        ' foto.txt is an ordinary file, while plano.txt sits in a web subfolder that is reached
        ' only through its URL.
        File.WriteAllText(foto, "foto")
        Directory.CreateDirectory(Path.GetDirectoryName(plano))
        File.WriteAllText(plano, "plano")
        Try
            EnUI(Sub()
                     AbrirObra(dir)
                     Dim p01 As clsConcepto = pmt.Concepto("P01")
                     p01.AñadirArchivoAdjunto(0, foto, 0, "Foto", "")
                     p01.AñadirArchivoAdjunto(0, Path.Combine(dir, "falta", "plano.txt"), 0, "Plano", New Uri(plano).AbsoluteUri)
                     Formas.frmMain.mnuFileGenerarADs.PerformClick()
                     ' The fetched file is expected under rutaAdjuntos, in a folder named after
                     ' P01's idx.
                     Dim guardado As String = Path.Combine(pmt.rutaAdjuntos, p01.GetDataString("idx"), "plano.txt")
                     Assert.Equal("plano", File.ReadAllText(guardado))
                     Assert.True(Directory.Exists(Path.Combine(pmt.rutaAdjuntos, "archivos_adjuntos(Obra.pm7)")))
                     Dim cmd = pmt.cnn.CreateCommand()
                     ' A stored attachment has an MD5 and an empty URL.
                     cmd.CommandText = "SELECT COUNT(*) FROM Adjuntos WHERE nombre_archivo='plano.txt' AND url='' AND md5<>''"
                     Assert.Equal(1, CInt(cmd.ExecuteScalar()))
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' Unticking "columnas de presupuesto real" hides cant_real/imp_real and stores NO in the
    ' budget, which keeps it when opened again.
    <Fact>
    Public Sub Columnas_de_presupuesto_real()
        IniciarTrasLicencia("/z")
        Try
            EnUI(Sub()
                     ' The path is kept so that the same budget can be opened again below.
                     Dim ruta As String = AbrirObra(CarpetaTemporal())
                     EntrarEn("C01")
                     Dim g = Formas.frmGrid1.FlexGrid
                     Assert.True(Formas.frmMain.mnuViewColsReal.Checked)
                     Assert.True(g.Cols("cant_real").Visible)
                     Formas.frmMain.mnuViewColsReal.PerformClick()
                     Assert.False(g.Cols("cant_real").Visible)
                     Assert.False(g.Cols("imp_real").Visible)
                     ' The choice is stored in the budget as "NO" under con_columnas_real.
                     Assert.Equal("NO", pmt.GetOtrosDatos("con_columnas_real"))
                     ' Yes saves on close, so the stored "NO" is written to the file.
                     Respuesta = DialogResult.Yes
                     Formas.frmGrid1.Close()
                     Respuesta = DialogResult.OK
                     AbrirPresupuesto(ruta)
                     EntrarEn("C01")
                     Assert.False(Formas.frmMain.mnuViewColsReal.Checked)
                     Assert.False(Formas.frmGrid1.FlexGrid.Cols("cant_real").Visible)
                     ' Only the real columns are hidden; the certified ones stay visible.
                     Assert.True(Formas.frmGrid1.FlexGrid.Cols("cant_cert").Visible)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

    ' Editing rules: no price or quantity on a chapter, no unit over 3 characters, no empty code, no
    ' code equal to its chapter's; each is refused with its message and the value kept.
    <Fact>
    Public Sub Reglas_de_edicion()
        IniciarTrasLicencia("/z")
        Try
            EnUI(Sub()
                     AbrirObra(CarpetaTemporal())
                     Mensajes.Clear()
                     ' Price and quantity are typed on the chapter row at the root; both must be
                     ' refused.
                     Escribir(Filas("C01"), "precio", "5")
                     Escribir(Filas("C01"), "cant_real", "2")
                     Assert.Equal(0D, pmt.Concepto("C01").GetDataPrecio)
                     EntrarEn("C01")
                     ' "metro" has 5 characters, more than the 3 allowed for a unit.
                     Escribir(Filas("P01"), "ud", "metro")
                     ' An empty code is refused with a pointer to deleting the row with Supr.
                     Escribir(Filas("P01"), "codigo", "")
                     ' Giving P01 the code of its own chapter C01 would make C01 contain itself.
                     Escribir(Filas("P01"), "codigo", "C01")
                     Assert.Equal("m2", pmt.Concepto("P01").GetDataUnidades)
                     Assert.Equal({"P01", "P02"}, Filas.Keys.ToArray)
                     ' With every change refused, the total stays at 148.
                     Assert.Equal(148D, pmt.totalReal)
                     ' The messages are expected one per refusal, in the order the values were
                     ' typed.
                     Assert.Equal({"No puede modificar el precio de un capítulo", "No se pueden modificar las cantidades de un capítulo",
                                   "Las unidades no pueden tener una extensión superior a 3 caracteres",
                                   "Para eliminar un registro seleccione la fila y pulse Supr.", "Un concepto no puede contenerse a si mismo"}, Mensajes.ToArray)
                 End Sub)
        Finally
            Cerrar()
        End Try
    End Sub

End Class
