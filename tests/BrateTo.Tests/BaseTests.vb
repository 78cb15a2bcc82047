Imports System.IO
Imports Xunit

''' <summary>
''' Tests of the source price base (db_pmt): choosing, refusing, converting, importing, editing and
''' viewing it, and sending new items to it, driven through frmMain's menus or the module routines
''' behind them. Each test first builds small files with CrearArchivo, then runs its steps inside
''' ConBaseFuente, which puts back the RBFv7 setting and reopens the base that was open before. UI
''' work runs through EnUI, and an Esperar between two EnUI calls lets the clicked action finish
''' before the next block asserts on it. The tests share program state: pmt, db_pmt, Respuesta,
''' RutaDialogo, Mensajes and the NORNEDOR/CfgUser settings, so each one restores whatever it
''' changes.
''' </summary>
Public Class BaseTests

    ''' <summary>
    ''' A file at ruta with chapter C01 holding E01 and chapter C02 holding E02 (and N01 in C02
    ''' when conNuevo), closed again. A price base when esBase.
    ''' </summary>
    Friend Shared Sub CrearArchivo(ByVal ruta As String, ByVal esBase As Boolean, Optional ByVal conNuevo As Boolean = False)
        ' The same path is passed as both arguments, as everywhere in these tests; the file is
        ' closed at the end so the program under test can open it afterwards.
        Dim p As New clsPMTv8(ruta, ruta)
        If esBase Then p.SetBasePrecios(True)
        ' Maps each code to its concept id, so a child can look up its parent; parents must
        ' therefore come before their children in datos.
        Dim ids As New Dictionary(Of String, Long)
        ' Each entry is {code, parent code}; an empty parent code marks a chapter hung at the root
        ' (parent 0).
        Dim datos As New List(Of String()) From {New String() {"C01", ""}, New String() {"E01", "C01"}, New String() {"C02", ""}, New String() {"E02", "C02"}}
        If conNuevo Then datos.Add(New String() {"N01", "C02"})
        For Each d As String() In datos
            Dim id As Long = p.CrearNuevoConcepto()
            Dim c As clsConcepto = p.Concepto(id)
            c.SetDataString("codigo", d(0))
            c.SetDataString("textocorto", "Concepto " & d(0))
            ' Only entries with no parent are chapters, so C01 and C02 are, and E01, E02 and N01
            ' are not.
            c.SetDataBoolean("esCap", d(1) = "")
            c.SetDataDecimal("precio", 10D)
            ' The concept is saved before the partida that places it is created.
            p.UpdateDataSet("Conceptos")
            ids(d(0)) = id
            ' Root chapters use parent 0, so p.Concepto(0) supplies the root's child count on the
            ' next line.
            Dim padre As Long = If(d(1) = "", 0, ids(d(1)))
            ' Position is the parent's child count plus one, which appends the item. Traced: C01
            ' gets 1, E01 gets 1 in C01, C02 gets 2, E02 gets 1 in C02, and N01 gets 2 in C02.
            p.CrearNuevaPartida(padre, id, p.Concepto(padre).Descomposicion.numeroHijos + 1)
            p.UpdateDataSet("Descomposiciones")
        Next
        p.Cerrar()
    End Sub

    ''' <summary>Runs prueba with the source base and its setting put back afterwards.</summary>
    Friend Shared Sub ConBaseFuente(ByVal prueba As Action)
        ' Read before prueba runs, so the Finally can write it back even when prueba fails or
        ' changes it.
        Dim rbf As String = GetSetting("NORNEDOR", "CfgUser", "RBFv7", "")
        ' The earlier base's path; the base is reopened from it afterwards, marked again as a
        ' price base.
        Dim anterior As String = db_pmt.rutaOriginal
        Try
            prueba()
        Finally
            ' OK is the answer the other tests expect to find; AutoTests resets it the same way.
            Respuesta = DialogResult.OK
            EnUI(Sub()
                     ' Forms that show or edit a base are shut before the base beneath them is
                     ' closed and replaced.
                     If isOpen("frmViewBase") Then Formas.frmViewBase.Dispose()
                     If isOpen("frmGrid1") Then Formas.frmGrid1.Close()
                     db_pmt.Cerrar()
                     db_pmt = New clsPMTv8(anterior, anterior)
                     db_pmt.SetBasePrecios(True)
                 End Sub)
            ' Written back last, outside the UI call, after db_pmt already points at the earlier
            ' base again.
            SaveSetting("NORNEDOR", "CfgUser", "RBFv7", rbf)
        End Try
    End Sub

    ' Tools > "Cambiar base fuente" > "(seleccionar nueva base)" takes the base chosen in the
    ' dialog as the source base, stores it and shows its name on the toolbar.
    <Fact>
    Public Sub Cambiar_base_fuente_elige_la_base_del_dialogo()
        IniciarTrasLicencia("/z")
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "base1.pm7")
        ' A price base with chapters C01 and C02 and items E01 and E02.
        CrearArchivo(ruta, True)
        ConBaseFuente(Sub()
                          EnUI(Sub()
                                   ' Set before the click, because the chosen file comes from the
                                   ' dialog the click opens.
                                   RutaDialogo = ruta
                                   Dim items = Formas.frmMain.mnuToolsCambiarBasePrecios.DropDownItems
                                   ' The last drop-down entry is the one that asks for a new base.
                                   Assert.Equal("(seleccionar nueva base)", items(items.Count - 1).Text)
                                   items(items.Count - 1).PerformClick()
                               End Sub)
                          ' The assertions run in a later EnUI call, after this wait, once the
                          ' change has taken effect.
                          Esperar(1500)
                          EnUI(Sub()
                                   Assert.Equal(ruta, db_pmt.rutaOriginal)
                                   Assert.True(db_pmt.ExisteConcepto("E02"))
                                   ' The choice is stored under RBFv7, the setting ConBaseFuente
                                   ' puts back.
                                   Assert.Equal(ruta, GetSetting("NORNEDOR", "CfgUser", "RBFv7", ""))
                                   ' The toolbar shows the file name without its folder or
                                   ' extension.
                                   Assert.Equal("base1", Formas.frmMain.tsbBase2.Text)
                               End Sub)
                      End Sub)
    End Sub

    ' A file that is no base is refused and the source base stays as it was, open; a missing
    ' file changes nothing.
    <Fact>
    Public Sub Cambiar_base_fuente_rechaza_lo_que_no_es_base()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        ' A plain text file with the base extension, which the program cannot read as a database.
        File.WriteAllText(Path.Combine(dir, "texto.pm7"), "no es una base")
        ConBaseFuente(Sub()
                          EnUI(Sub()
                                   Dim antes As String = db_pmt.rutaOriginal
                                   ' A missing file leaves the base as it was; messages are
                                   ' cleared only afterwards, so nothing is checked about them
                                   ' here.
                                   CambiarBaseFuente(Path.Combine(dir, "falta.pm7"))
                                   Assert.Equal(antes, db_pmt.rutaOriginal)
                                   Mensajes.Clear()
                                   CambiarBaseFuente(Path.Combine(dir, "texto.pm7"))
                                   Assert.Contains(Mensajes, Function(m) m.Contains("No se reconoce el formato"))
                                   Assert.Equal(antes, db_pmt.rutaOriginal)
                                   ' The earlier base must still be open, not merely named in
                                   ' rutaOriginal.
                                   Assert.Equal(Data.ConnectionState.Open, db_pmt.cnn.State)
                                   Assert.NotEqual(Path.Combine(dir, "texto.pm7"), GetSetting("NORNEDOR", "CfgUser", "RBFv7", ""))
                               End Sub)
                      End Sub)
    End Sub

    ' A v6 base named in upper case (BASE.PMT) is converted on OK to BASE.pm7 and taken as
    ' the source base.
    <Fact>
    Public Sub Cambiar_base_fuente_convierte_una_base_v6_en_mayusculas()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        ' Upper-case name and extension; the expected result keeps "BASE" but takes the lower-case
        ' .pm7 extension.
        Dim base6 As String = dir & "/BASE.PMT"
        CrearArchivo(base6, True)
        Dim p As New clsPMTv8(base6, base6)
        ' The Entidades table is dropped so the file differs from a current base; the test expects
        ' a conversion from it.
        p.Ejecutar("DROP TABLE Entidades")
        p.Cerrar()
        ConBaseFuente(Sub()
                          EnUI(Sub()
                                   CambiarBaseFuente(base6)
                                   ' The converted file sits beside the original, in the same
                                   ' folder and under the same name.
                                   Assert.Equal(dir & "/BASE.pm7", db_pmt.rutaOriginal)
                                   Assert.True(db_pmt.ExisteConcepto("E02"))
                               End Sub)
                      End Sub)
    End Sub

    ' At the start of a new version, OK to the bundled base carries the items under chapter N of
    ' the base in use over to it; at a first start after the older Partidas format (RutaBase),
    ' the items under N of that base are carried over.
    <Fact>
    Public Sub Nueva_version_lleva_las_partidas_nuevas_a_la_base_incluida()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        ' Built with "\" separators; modFileManager.RutaLocal gives the path that is actually
        ' deleted later.
        Dim incluida As String = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
        Dim anterior As String = Path.Combine(dir, "anterior.pm7")
        ' The base in use, holding N01 in C02.
        CrearArchivo(anterior, True, True)
        Dim b As New clsPMTv8(anterior, anterior)
        Dim idN As Long = b.CrearNuevoConcepto()
        b.Concepto(idN).SetDataString("codigo", "N")
        b.Concepto(idN).SetDataString("textocorto", "NUEVOS CONCEPTOS")
        b.UpdateDataSet("Conceptos")
        ' N01, already in C02, is also placed under the new chapter N as its first child.
        b.CrearNuevaPartida(idN, b.Concepto("N01").GetDataLong("idx"), 1)
        b.UpdateDataSet("Descomposiciones")
        b.Cerrar()
        ' A file in the older format, with Partidas and DP tables instead of concepts and
        ' decompositions.
        Dim v5 As String = Path.Combine(dir, "antigua.pmt")
        b = New clsPMTv8(v5, v5)
        b.Ejecutar("CREATE TABLE Partidas ([codigo] TEXT(30), [ud] TEXT(30), [textocorto] TEXT(150), [resumen] LONGTEXT, [textolargo] LONGTEXT, [esCap] LOGICAL, [CSC] LOGICAL, [precio] CURRENCY)")
        b.Ejecutar("CREATE TABLE DP ([id] LONG, [partida] TEXT(30), [codigo] TEXT(30), [cantidadReal] CURRENCY)")
        b.Ejecutar("INSERT INTO Partidas VALUES ('N', '', 'NUEVOS CONCEPTOS', '', '', 1, 0, 0)")
        b.Ejecutar("INSERT INTO Partidas VALUES ('NE011', 'm2', 'Solado nuevo', '', '', 0, 0, 12)")
        ' DP ties NE011 to chapter N with a quantity of 1.
        b.Ejecutar("INSERT INTO DP VALUES (1, 'N', 'NE011', 1)")
        b.Cerrar()
        Dim claves As String() = {"version", "RutaBase", "RutaBaseFuente", "confRecuperarNPA"}
        ' The four settings are saved before the test; version falls back to "-" when it is
        ' absent, the others to "".
        Dim valores As String() = claves.Select(Function(k) GetSetting("NORNEDOR", "CfgUser", k, If(k = "version", "-", ""))).ToArray
        ConBaseFuente(Sub()
                          Try
                              SaveSetting("NORNEDOR", "CfgUser", "RutaBaseFuente", "")
                              SaveSetting("NORNEDOR", "CfgUser", "confRecuperarNPA", "SI")
                              ' This stored version, together with RBFv7 naming anterior, is the
                              ' case the test comment calls the start of a new version.
                              SaveSetting("NORNEDOR", "CfgUser", "version", "9.0.0")
                              SaveSetting("NORNEDOR", "CfgUser", "RBFv7", anterior)
                              ' A fresh bundled base, with no N01 or N of its own.
                              CrearArchivo(incluida, True)
                              EnUI(Sub()
                                       LeerBaseFuente()
                                       Assert.Equal(incluida, db_pmt.rutaOriginal)
                                       ' N01 can only have come from chapter N of anterior.
                                       Assert.True(db_pmt.ExisteConcepto("N01"))
                                       ' Closed so that its file can be deleted and made again.
                                       db_pmt.Cerrar()
                                   End Sub)
                              File.Delete(modFileManager.RutaLocal(incluida))
                              ' Rebuilt so the second case starts from a base without anterior's
                              ' items.
                              CrearArchivo(incluida, True)
                              ' "-" is the same value the save step above falls back to when no
                              ' version is stored, and RutaBase names the older-format file: the
                              ' first-start case.
                              SaveSetting("NORNEDOR", "CfgUser", "version", "-")
                              SaveSetting("NORNEDOR", "CfgUser", "RutaBase", v5)
                              EnUI(Sub()
                                       LeerBaseFuente()
                                       Assert.Equal(incluida, db_pmt.rutaOriginal)
                                       ' The price of 12 comes from the NE011 row of Partidas, and
                                       ' the single DP row gives N one child.
                                       Assert.Equal(12D, db_pmt.Concepto("NE011").GetDataPrecio)
                                       Assert.Equal(1, db_pmt.Concepto("N").Descomposicion.numeroHijos)
                                   End Sub)
                          Finally
                              EnUI(Sub() db_pmt.Cerrar())
                              File.Delete(modFileManager.RutaLocal(incluida))
                              For i As Integer = 0 To claves.Length - 1
                                  ' The settings are restored index by index, in the same order as
                                  ' claves.
                                  SaveSetting("NORNEDOR", "CfgUser", claves(i), valores(i))
                              Next
                          End Try
                      End Sub)
    End Sub

    ' Tools > "Importar base de precios en BC3" makes Bases\<name>.pm7 from the file and, on
    ' Yes, takes it as the source base and shows its chapters.
    <Fact>
    Public Sub Importar_base_BC3_crea_la_base_y_la_muestra()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Dim bc3 As String = Path.Combine(dir, "obraprueba.bc3")
        ' The destination's name follows the imported file's: obraprueba.bc3 becomes
        ' Bases\obraprueba.pm7.
        File.Copy(Path.Combine(CarpetaDatos(), "obra.bc3"), bc3)
        Dim destino As String = My.Application.Info.DirectoryPath & "\Bases\obraprueba.pm7"
        ConBaseFuente(Sub()
                          Try
                              EnUI(Sub()
                                       ' Yes answers the question of taking the imported base as
                                       ' the source base.
                                       Respuesta = DialogResult.Yes
                                       RutaDialogo = bc3
                                       Formas.frmMain.mnuToolsImportarBaseBC3.PerformClick()
                                   End Sub)
                              Esperar(500)
                              EnUI(Sub()
                                       Assert.Equal(destino, db_pmt.rutaOriginal)
                                       Assert.True(db_pmt.ExisteConcepto("E01"))
                                       Assert.True(isOpen("frmViewBase"))
                                       ' Two top nodes, one for each chapter in obra.bc3.
                                       Assert.Equal(2, Formas.frmViewBase.tvPrecios.Nodes.Count)
                                   End Sub)
                          Finally
                              EnUI(Sub() db_pmt.Cerrar())
                              ' The imported base is deleted so it is not left among the program's
                              ' bases.
                              File.Delete(modFileManager.RutaLocal(destino))
                          End Try
                      End Sub)
    End Sub

    ' Base > "Editar base de precios" opens the source base itself for editing and leaves
    ' the empty base as source meanwhile.
    <Fact>
    Public Sub Editar_base_fuente_abre_la_base()
        IniciarTrasLicencia("/z")
        Dim ruta As String = Path.Combine(CarpetaTemporal(), "base1.pm7")
        CrearArchivo(ruta, True)
        ConBaseFuente(Sub()
                          EnUI(Sub()
                                   ' The base made here becomes the source first, so the edit
                                   ' command opens it.
                                   db_pmt = New clsPMTv8(ruta, ruta)
                                   Formas.frmMain.mnuBaseEditar.PerformClick()
                               End Sub)
                          Esperar(500)
                          EnUI(Sub()
                                   Assert.True(isOpen("frmGrid1"))
                                   Assert.Equal(ruta, pmt.rutaOriginal)
                                   Assert.True(pmt.esBasePrecios)
                                   ' While the base is being edited, the source is the empty base
                                   ' held by null_pmt.
                                   Assert.Equal(null_pmt.rutaOriginal, db_pmt.rutaOriginal)
                               End Sub)
                      End Sub)
    End Sub

    ' "Ver base fuente" lists the base's chapters; "Insertar en el capítulo actual"
    ' (Insertar1) copies the chapter with its items into the open budget; Buscar opens a found item in the tree.
    <Fact>
    Public Sub Ver_base_e_insertar_capitulo_en_el_presupuesto()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Dim base As String = Path.Combine(dir, "base1.pm7")
        CrearArchivo(base, True)
        ConBaseFuente(Sub()
                          EnUI(Sub()
                                   CambiarBaseFuente(base)
                                   ' Given without an extension, for the new budget the click
                                   ' creates.
                                   RutaDialogo = dir & "/obra"
                                   Formas.frmMain.mnuFileNew.PerformClick()
                               End Sub)
                          Esperar(500)
                          EnUI(Sub()
                                   Formas.frmMain.mnuViewBaseFuente.PerformClick()
                                   Dim vista = Formas.frmViewBase
                                   Assert.Equal(2, vista.tvPrecios.Nodes.Count)
                                   vista.Insertar1(CLng(vista.tvPrecios.Nodes(1).Tag))
                               End Sub)
                          Esperar(500)
                          EnUI(Sub()
                                   ' An empty budget first gets chapter C01 at its root; the insert goes in it.
                                   Assert.True(pmt.ExisteConcepto("C01"), "C01")
                                   Assert.True(pmt.ExisteConcepto("C02"), "C02")
                                   Formas.frmViewBase.tbBusqueda.Text = "E02"
                                   Formas.frmViewBase.btBuscar.PerformClick()
                                   ' The search selects the node whose Tag is E02's idx in the
                                   ' source base.
                                   Assert.Equal(CLng(db_pmt.Concepto("E02").GetDataString("idx")), CLng(Formas.frmViewBase.tvPrecios.SelectedNode.Tag))
                               End Sub)
                      End Sub)
    End Sub

    ' "Enviar todas las partidas nuevas" copies the budget's N-coded items into chapter N of
    ' the source base; a second send finds nothing new.
    <Fact>
    Public Sub Enviar_partidas_nuevas_a_la_base()
        IniciarTrasLicencia("/z")
        Dim dir As String = CarpetaTemporal()
        Dim base As String = Path.Combine(dir, "base1.pm7")
        Dim obra As String = Path.Combine(dir, "obra.pm7")
        CrearArchivo(base, True)
        ' The budget has N01 in C02, the item to be sent.
        CrearArchivo(obra, False, True)
        ' The budget open before; it is put back at the end, inside the same UI call.
        Dim anterior As clsPMTv8 = pmt
        ConBaseFuente(Sub()
                          EnUI(Sub()
                                   db_pmt = New clsPMTv8(base, base)
                                   ' Marked as a price base, as ConBaseFuente does when it reopens
                                   ' one.
                                   db_pmt.SetBasePrecios(True)
                                   pmt = New clsPMTv8(obra, obra)
                                   Mensajes.Clear()
                                   Formas.frmMain.mnuBaseEnviarTodo.Enabled = True
                                   Formas.frmMain.mnuBaseEnviarTodo.PerformClick()
                                   Assert.True(db_pmt.ExisteConcepto("N01"))
                                   Assert.Equal("NUEVOS CONCEPTOS", db_pmt.Concepto("N").GetDataTextoCorto)
                                   ' Chapter N holds exactly one item after the send.
                                   Assert.Equal(1, db_pmt.Concepto("N").Descomposicion.numeroHijos)
                                   Assert.Contains(Mensajes, Function(m) m.Contains("N01: insertado en el capítulo N"))
                                   ' N01 is already in the base now, so a second send finds
                                   ' nothing new.
                                   Formas.frmMain.mnuBaseEnviarTodo.PerformClick()
                                   Assert.Contains(Mensajes, Function(m) m.Contains("No se han encontrado conceptos nuevos"))
                                   pmt.Cerrar()
                                   pmt = anterior
                               End Sub)
                      End Sub)
    End Sub

    ''' <summary>
    ''' Climbs from the test assembly's folder one parent at a time until a folder containing
    ''' tests/data/base turns up, then returns that data folder; ServidorWebLocal instead climbs a
    ''' fixed number of levels.
    ''' </summary>
    Friend Shared Function CarpetaDatos() As String
        Dim dir As String = Path.GetDirectoryName(GetType(BaseTests).Assembly.Location)
        Do Until Directory.Exists(Path.Combine(dir, "tests", "data", "base"))
            dir = Path.GetDirectoryName(dir)
        Loop
        Return Path.Combine(dir, "tests", "data", "base")
    End Function
End Class
