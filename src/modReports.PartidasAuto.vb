' Builds temporary Jet report databases for two printed listings and then opens the preview. For
' the automatic items listing, top-level decomposition rows become chapter records and each
' chapter's direct children become item rows. Chapters left without items are then deleted, the
' last one is flagged, and both tables are also written to XML. For the concepts listing, header
' settings, print preferences and a logo are resolved, and each selected non-chapter concept in
' the special view grid becomes an item row with its decomposition lines. Each CrearInformeBase_
' routine must run first, because it opens informe_cnn, which every later insert uses.
Imports System.Data
Imports System.Data.OleDb

Partial Module modReports
#Region "Listado Partidas Auto"
 ''' <summary>
 ''' Works in three passes over the report database: load chapters, load their items, then prune and
 ''' flag chapters. An exception in any pass is caught once at the end, which resets the progress
 ''' bar and cursor, shows a message and logs the text, so no preview opens on failure.
 ''' </summary>
 Public Sub CargarListado_PartidasAuto()
  Try
   numero_listado = -3
   frmMain.ActivarBarraProgreso()
   frmMain.Cursor = Cursors.WaitCursor
   ' Must come before any insert, because it creates the tables and opens informe_cnn.
   CrearInformeBase_PartidasAuto()
   '====================================================
   'Cargar los capitulos
   '----------------------------------------------------
   Dim limit As Integer
   Dim pos_cap_padre As Long
   Dim pos_cap_hijo As Long
   Dim cod_cap_hijo As String
   Dim txt_cap_hijo As String
   Dim hijo As clsConcepto
   Dim pos As clsPartida
   Dim id As Long
   Dim sub_id As Integer

   Dim sql As String
   Dim cmd As OleDbCommand
   Dim da As OleDbDataAdapter
   Dim ds As DataSet
   Dim dv As DataView

   ' Rows with padre 0 are the top level, and ordering by posicion makes the chapters follow the
   ' budget order.
   sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
   cmd = New OleDbCommand(sql, pmt.cnn)
   da = New OleDbDataAdapter(cmd)
   ds = New DataSet
   da.Fill(ds, "Capitulos")

   dv = New DataView(ds.Tables("Capitulos"))
   For f As Integer = 0 To dv.Count - 1
    pos_cap_padre = dv(f).Item("idx")
    pos = pmt.Partida(pos_cap_padre)
    pos_cap_hijo = pos.GetDataLong("hijo")
    hijo = pmt.Concepto(pos_cap_hijo)
    cod_cap_hijo = hijo.GetDataCodigo()
    txt_cap_hijo = hijo.GetDataTextoCorto()
    ' The position becomes the chapter id, which later orders the chapters, picks the last one and
    ' seeds the ids of its items.
    limit = pos.GetDataPosicion()

    ' The numeric id is concatenated into the SQL, while code and name go as parameters, with
    ' Nothing sent as an empty string. Capitulos.codigo is UNIQUE, so two top-level rows with the
    ' same child concept code make this insert throw.
    sql = "INSERT INTO Capitulos(codigo, nombre, id, esUltimo) VALUES(?, ?, " & limit & ", False)"
    cmd = New OleDbCommand(sql, informe_cnn)
    cmd.Parameters.AddWithValue("@codigo", If(cod_cap_hijo, ""))
    cmd.Parameters.AddWithValue("@nombre", If(txt_cap_hijo, ""))
    cmd.ExecuteNonQuery()
   Next

   frmMain.DesactivarBarraProgreso()

   '====================================================
   'Cargar las partidas
   '----------------------------------------------------
   sql = "SELECT * FROM Capitulos ORDER BY id"
   cmd = New OleDbCommand(sql, informe_cnn)
   da = New OleDbDataAdapter(cmd)
   ds = New DataSet
   da.Fill(ds, "Capitulos")
   dv = New DataView(ds.Tables("Capitulos"))
   ' Each chapter owns a 100-unit slice of the bar. With 4 chapters the range is 0 to 400, and
   ' chapter f runs from f*100 to (f+1)*100.
   frmMain.IniciarBarraProgreso(dv.Count * 100)
   For f As Integer = 0 To dv.Count - 1
    frmMain.AsignarPorcentajeProgreso(f * 100)
    limit = TInt(dv(f).Item("id").ToString())
    ' Item ids start at position*10000+1, so the chapter at position 3 numbers its items 30001,
    ' 30002 and so on. PartidasCapitulos.id is UNIQUE, so the id ranges of two chapters stay apart
    ' only while each chapter has fewer than 10000 items.
    id = limit * 10000 + 1
    sub_id = 1
    cod_cap_hijo = dv(f).Item("codigo").ToString()
    ' The chapter code is passed both as the parent written into each item row and as the concept
    ' whose children are listed. The position is passed for the position-based index form. sub_id
    ' and id are ByRef and come back advanced, but both are reset for the next chapter.
    CargarPartidasListado_PartidasAuto(cod_cap_hijo, cod_cap_hijo, limit, sub_id, 1, id, f * 100, (f + 1) * 100)
    ' Lets the form repaint the progress bar and info text between chapters.
    My.Application.DoEvents()
   Next
   '----------------------------------------------------
   'Fin: Cargar las partidas
   '====================================================
   frmMain.AsignarPorcentajeProgreso(dv.Count * 100)
   frmMain.txtInfo.Text = ""
   My.Application.DoEvents()
   '====================================================
   'Eliminamos los capitulos sin partidas y 
   'marcamos el ultimo capitulo
   '----------------------------------------------------
   sql = "DELETE * FROM Capitulos WHERE NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos)"
   ' Item rows store the chapter code in capitulo. A chapter whose concept had no children
   ' therefore has no match and is removed before the last chapter is chosen.
   cmd = New OleDbCommand(sql, informe_cnn)
   cmd.ExecuteNonQuery()
   '----------------------------------------------------
   sql = "SELECT * FROM Capitulos ORDER BY id DESC"
   cmd = New OleDbCommand(sql, informe_cnn)
   da = New OleDbDataAdapter(cmd)
   ' The command builder derives the UPDATE used by da.Update from this SELECT. Ordering by id
   ' descending puts the highest id, the last chapter, in row 0. If every chapter was removed,
   ' nothing is flagged.
   Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)
   ds = New DataSet
   da.Fill(ds, "Capitulos")
   If (ds.Tables("Capitulos").Rows.Count > 0) Then
    Dim dr As DataRow = ds.Tables("Capitulos").Rows(0)
    dr.Item("esUltimo") = True
    da.Update(ds, "Capitulos")
   End If
   '----------------------------------------------------
   'Fin:Eliminamos los capitulos sin partidas y 
   'marcamos el ultimo capitulo
   '====================================================
   informe_ds = New DataSet
   informe_ds.Tables.Clear()
   sql = "SELECT * FROM Capitulos"
   cmd = New OleDbCommand(sql, informe_cnn)
   da = New OleDbDataAdapter(cmd)
   da.Fill(informe_ds, "Capitulos")
   sql = "SELECT * FROM PartidasCapitulos"
   cmd = New OleDbCommand(sql, informe_cnn)
   da = New OleDbDataAdapter(cmd)
   da.Fill(informe_ds, "PartidasCapitulos")
   ' Writes both tables with their schema next to the database file, using the same base path plus
   ' .xml.
   informe_ds.WriteXml(ruta_informe_base & ".xml", XmlWriteMode.WriteSchema)

   frmMain.DesactivarBarraProgreso()
   ' The preview opens only after the data set is filled and the XML is written.
   CargarVistaPrevia("PA")
   frmMain.Cursor = Cursors.Default
  Catch ex As Exception
   frmMain.DesactivarBarraProgreso()
   frmMain.Cursor = Cursors.Default
   System.Windows.Forms.MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
   AddLog("modReports.CargarListado_PartidasAuto: " & ex.Message)
  End Try
 End Sub
 ''' <summary>
 ''' Opens a new Jet connection on ruta_informe_base after CrearInformeBase has run, then creates
 ''' the schema of the automatic items listing. Capitulos.codigo and PartidasCapitulos.id are
 ''' UNIQUE, and the two indexes cover idCap and capitulo.
 ''' </summary>
 Private Sub CrearInformeBase_PartidasAuto()
  CrearInformeBase()
  informe_cnn = New OleDbConnection
  informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
  informe_cnn.Open()
  '-------------------------------------------
  Dim sql As String
  Dim cmd As OleDbCommand
  sql = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, [nombre] TEXT(100), [id] LONG, [esUltimo] LOGICAL)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
  '-------------------------------------------
  sql = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), [capitulo] TEXT(30), [partida] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [precio] DOUBLE, [cantidad] DOUBLE, [condiciones] TEXT(255), [formula] TEXT(255), [id] LONG UNIQUE)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
  '-------------------------------------------
  sql = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
  '-------------------------------------------
  sql = "CREATE INDEX indice2 ON PartidasCapitulos(capitulo)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
 End Sub
 ''' <summary>
 ''' Adds one item row for each direct child of the chapter concept and descends no further; prof is
 ''' passed on but not read here. The progress slice is split evenly: for a slice from 200 to 300
 ''' with 4 children, por is 25 and the bar is set to 200, 225, 250 and 275. With no children por
 ''' stays zero and the loop does not run.
 ''' </summary>
 Private Sub CargarPartidasListado_PartidasAuto(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, ByVal prof As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)
  Dim c As clsConcepto
  Dim des As clsDescomposicion
  Dim pos_cap_hijo, pos_hijo As Long
  Dim cod_cap_hijo As String
  Dim total_hijos As Integer
  Dim hijo As clsPartida
  Dim incluir_hijo As Boolean
  '-------------------------------------------
  'Procedimiento
  '-------------------------------------------
  'Primero sacamos los conceptos hijos de la 
  'posicion capitulo_hijo
  'y luego los procesamos
  '-------------------------------------------  
  des = pmt.Concepto(capitulo_hijo).Descomposicion
  total_hijos = des.numeroHijos
  Dim n As Integer = fin_progreso - inicio_progreso
  Dim por As Decimal
  If total_hijos > 0 Then por = CDec(n) / total_hijos
  For f As Integer = 0 To total_hijos - 1
   Dim st As Integer = inicio_progreso + Floor(f * por)
   frmMain.AsignarPorcentajeProgreso(st)
   pos_hijo = des.data_view(f).Item("idx")
   hijo = pmt.Partida(pos_hijo)
   incluir_hijo = False
   pos_cap_hijo = hijo.GetDataLong("hijo")
   c = pmt.Concepto(pos_cap_hijo)
   cod_cap_hijo = c.GetDataCodigo()
   ' Shows the chapter code, a dot and the child code in the info box while the row is added.
   frmMain.txtInfo.Text = capitulo_hijo & "." & cod_cap_hijo
   AgregarPartidaListado_PartidasAuto(hijo, capitulo_padre, capitulo_hijo, pos_cap_padre, sub_id, prof, id)
   sub_id = sub_id + 1
   ' Both counters advance once per child and stay in step, so the third child gets sub_id 3 and
   ' the base id plus 2.
   id = id + 1
   My.Application.DoEvents()
  Next
 End Sub
 ''' <summary>
 ''' Writes one PartidasCapitulos row for a child partida. idCap is the chapter code, or the chapter
 ''' position when indices_por_codigo is False, followed by a dot and sub_id passed through
 ''' Format3N. For example, the second child of the chapter at position 2 gets 2, a dot and Format3N
 ''' of 2.
 ''' </summary>
 Private Sub AgregarPartidaListado_PartidasAuto(ByRef partida As clsPartida, ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByVal sub_id As Integer, ByVal prof As Integer, ByVal id As Long)
  Dim sql As String
  Dim cmd As OleDbCommand
  Dim codigo As String
  Dim concepto As clsConcepto
  '----------------------------------------------
  If indices_por_codigo Then
   codigo = capitulo_hijo & "." & Format3N(sub_id.ToString())
  Else
   codigo = pos_cap_padre.ToString() & "." & Format3N(sub_id.ToString())
  End If
  Dim pos_cap_hijo As Long = partida.GetDataLong("hijo")
  concepto = pmt.Concepto(pos_cap_hijo)
  Dim cod_cap_hijo As String = concepto.GetDataCodigo()
  Dim ud As String = concepto.GetDataUnidades()
  Dim txt As String = concepto.GetDataTextoCorto()
  ' Cut to 100 characters to fit the textocorto column.
  If txt.Length > 100 Then txt = txt.Substring(0, 100)
  Dim condiciones As String = partida.GetDataString("condiciones")
  Dim formula As String = partida.GetDataString("formula")
  Dim cantidad As Decimal = partida.GetDataDecimal("cant_tipo")
  Dim precio As Decimal = concepto.GetDataPrecio()
  '----------------------------------------------
  sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, cantidad, precio, ud, id, condiciones, formula) VALUES(?, ?, ?, ?, ?, ?, ?, " & id & ", ?, ?)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.Parameters.AddWithValue("@idCap", codigo)
  cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
  cmd.Parameters.AddWithValue("@partida", If(cod_cap_hijo, ""))
  cmd.Parameters.AddWithValue("@textocorto", txt)
  ' Decimal values are converted to Double for the DOUBLE columns.
  cmd.Parameters.AddWithValue("@cantidad", CDbl(cantidad))
  cmd.Parameters.AddWithValue("@precio", CDbl(precio))
  cmd.Parameters.AddWithValue("@ud", If(ud, ""))
  cmd.Parameters.AddWithValue("@condiciones", If(condiciones, ""))
  cmd.Parameters.AddWithValue("@formula", If(formula, ""))
  cmd.ExecuteNonQuery()
 End Sub
#End Region

#Region "Listado Conceptos"

 ''' <summary>
 ''' Reads header texts and SI/NO switches from the budget's other data. A switch is on only when
 ''' its value is exactly SI, and a missing switch defaults to off.
 ''' </summary>
 Public Sub CargarListado_Conceptos()
  Try
   frmMain.ActivarBarraProgreso()
   frmMain.Cursor = Cursors.WaitCursor
   '----------------------------------------------------------------------
   cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
   cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
   cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
   fecha = pmt.GetOtrosDatos("fecha", "")
   numero_pagina = pmt.GetOtrosDatos("pagina", "1")
   ' A stored header name of #Null# means the budget has no name.
   If cabecera3 = "#Null#" Then
    nombre_presupuesto = ""
   Else
    nombre_presupuesto = cabecera3
   End If
   con_textos = (pmt.GetOtrosDatos("con_textolargo", "NO") = "SI")
   con_precios = (pmt.GetOtrosDatos("con_precios", "NO") = "SI")
   con_lineas = (pmt.GetOtrosDatos("con_lineas", "NO") = "SI")
   con_nulos = (pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI")
   con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")
   con_total_en_letra = (pmt.GetOtrosDatos("con_total_en_letra", "NO") = "SI")
   '-------------------------------------------
   'Primero generamos la tabla de partidas
   'ya que no sabemos cuantas partidas
   'diferentes pueden haber
   CrearInformeBase_Conceptos()
   Dim sql As String
   Dim cmd As OleDbCommand
   ' The Boolean flags are concatenated as True or False literals. The same row goes into
   ' Preferencias and PreferenciasSP, both with page numbering on.
   sql = "INSERT INTO Preferencias(con_textolargo, con_precios, con_lineas, con_logo, con_numero_pagina) VALUES(" &
   con_textos & ", " &
   con_precios & ", " &
   con_lineas & ", " &
   con_logo & ", True)"
   cmd = New OleDbCommand(sql, informe_cnn)
   cmd.ExecuteNonQuery()

   sql = "INSERT INTO PreferenciasSP(con_textolargo, con_precios, con_lineas, con_logo, con_numero_pagina) VALUES(" &
   con_textos & ", " &
   con_precios & ", " &
   con_lineas & ", " &
   con_logo & ", True)"
   cmd = New OleDbCommand(sql, informe_cnn)
   cmd.ExecuteNonQuery()
   'a. El Logo Puede estar almacenado en 3 sitios
   If con_logo Then
    'a.1 Ahora puede estar asignado para todos los presupuestos en el registro de windows
    If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
     ' When the all-budgets registry switch is SI, the registry path is used; otherwise the path
     ' stored for this budget is used.
     ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
    Else
     'a.2 Puede estar asignado para este presupuestos en el listado de Otros Datos
     ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
    End If
    ' Whichever path was chosen, a missing file falls back to the attachments subfolder 0 with the
    ' stored logo file name.
    If Not ExisteArchivo(ruta_logo) Then
     'a.3 Puede estar incrustado en los archivos Adjuntos
     ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
    End If
    ' The logo is copied to a fixed temporary path. When there is no logo, the file at that path
    ' is deleted so one from an earlier listing does not remain.
    If Not ExisteArchivo(ruta_logo) Then
     ruta_logo = ""
     EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
    Else
     CopiarArchivo(ruta_logo, "C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
    End If
   Else
    ruta_logo = ""
    EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
   End If
   'b. Insertamos los datos del entorno
   sql = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina) VALUES(15, ?, ?, ?, ?, " & numero_pagina & ")"
   ' numListado is fixed at 15 for this listing. numero_pagina is concatenated into the SQL, so a
   ' non-numeric stored page value makes this insert throw, and the catch reports it.
   cmd = New OleDbCommand(sql, informe_cnn)
   cmd.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
   cmd.Parameters.AddWithValue("@cab1", If(cabecera1, ""))
   cmd.Parameters.AddWithValue("@cab2", If(cabecera2, ""))
   cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
   cmd.ExecuteNonQuery()
   '-------------------------------------------
   Dim id As Long = 1
   ' Row 0 is skipped. Only selected rows whose concept is not a chapter are added, and id counts
   ' only those, so ids run 1, 2, 3 with no gaps.
   For f As Integer = 1 To frmSpecialView.FlexGrid.Rows.Count - 1
    If frmSpecialView.FlexGrid.Rows(f).Selected Then
     Dim codigo As String = frmSpecialView.FlexGrid.GetDataDisplay(f, "codigo")
     Dim conc As clsConcepto = pmt.Concepto(codigo)
     If Not conc.esCapitulo Then
      AgregarPartidaListado_Conceptos(conc, id)
      id = id + 1
     End If
    End If
   Next

   frmReportVC.Close()

   informe_ds = New DataSet
   ' Loads all five tables into informe_ds under their own names. Unlike the automatic items
   ' listing, no XML copy is written.
   informe_ds.Tables.Clear()
   sql = "SELECT * FROM LineasDescomposicion"
   cmd = New OleDbCommand(sql, informe_cnn)
   Dim da As New OleDbDataAdapter(cmd)
   da.Fill(informe_ds, "LineasDescomposicion")
   sql = "SELECT * FROM otrosDatos"
   cmd = New OleDbCommand(sql, informe_cnn)
   da = New OleDbDataAdapter(cmd)
   da.Fill(informe_ds, "otrosDatos")
   sql = "SELECT * FROM PartidasCapitulos"
   cmd = New OleDbCommand(sql, informe_cnn)
   da = New OleDbDataAdapter(cmd)
   da.Fill(informe_ds, "PartidasCapitulos")
   sql = "SELECT * FROM Preferencias"
   cmd = New OleDbCommand(sql, informe_cnn)
   da = New OleDbDataAdapter(cmd)
   da.Fill(informe_ds, "Preferencias")
   sql = "SELECT * FROM PreferenciasSP"
   cmd = New OleDbCommand(sql, informe_cnn)
   da = New OleDbDataAdapter(cmd)
   da.Fill(informe_ds, "PreferenciasSP")

   frmMain.DesactivarBarraProgreso()
   CargarVistaPrevia("VC")
   frmMain.Cursor = Cursors.Default
  Catch ex As Exception
   frmMain.DesactivarBarraProgreso()
   frmMain.Cursor = Cursors.Default
   MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
   AddLog("modReports.CargarListado_Conceptos: " & ex.Message)
  End Try
 End Sub
 ''' <summary>
 ''' Creates the concepts report schema: item rows, their decomposition lines indexed by padre and
 ''' id, two identical preference tables and a header table.
 ''' </summary>
 Private Sub CrearInformeBase_Conceptos()
  CrearInformeBase()
  informe_cnn = New OleDbConnection
  informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
  informe_cnn.Open()
  '-------------------------------------------
  Dim sql As String
  Dim cmd As OleDbCommand
  sql = "CREATE TABLE PartidasCapitulos([partida] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [textolargo] LONGTEXT, [precio] DOUBLE, [total_en_letra] TEXT(255), [id] LONG UNIQUE)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
  '-------------------------------------------
  sql = "CREATE TABLE LineasDescomposicion([padre] LONG, [codigo] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [cantidad] DOUBLE, [precio] DOUBLE, [importe] DOUBLE, [id] LONG)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
  '-------------------------------------------
  sql = "CREATE INDEX indice1 ON LineasDescomposicion(padre)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
  '-------------------------------------------
  sql = "CREATE INDEX indice2 ON LineasDescomposicion(id)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
  '-------------------------------------------
  sql = "CREATE TABLE Preferencias([con_textolargo] LOGICAL, [con_precios] LOGICAL, [con_lineas] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
  '-------------------------------------------
  sql = "CREATE TABLE PreferenciasSP([con_textolargo] LOGICAL, [con_precios] LOGICAL, [con_lineas] LOGICAL, [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
  '-------------------------------------------
  sql = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100))"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.ExecuteNonQuery()
 End Sub
 ''' <summary>
 ''' Writes the concept's item row under id, then writes its decomposition lines with padre set to
 ''' that same id.
 ''' </summary>
 Private Sub AgregarPartidaListado_Conceptos(ByRef concepto As clsConcepto, ByVal id As Long)
  Dim cmd As OleDbCommand
  Dim id_concepto As Long = concepto.GetDataLong("idx")
  Dim cod As String = concepto.GetDataCodigo()
  Dim ud As String = concepto.GetDataUnidades()
  Dim txt As String = concepto.GetDataTextoCorto()
  If txt.Length > 100 Then txt = txt.Substring(0, 100)
  Dim txt_lrg As String = concepto.GetDataTextoLargo()
  Dim precio As Decimal = concepto.GetDataPrecio()
  Dim total_en_letra As String
  If con_total_en_letra Then
   ' The price is spelled out by Alfanumerico with euros/euro units, uppercased and wrapped in
   ' parentheses; otherwise the column gets an empty string.
   total_en_letra = "( " & Alfanumerico(precio, "euros", "euro").ToUpper() & " )"
  Else
   total_en_letra = ""
  End If
  Dim sql As String = "INSERT INTO PartidasCapitulos(partida, textocorto, textolargo, precio, ud, total_en_letra, id) VALUES(?, ?, ?, ?, ?, ?, " & id & ")"
  cmd = New OleDbCommand(sql, informe_cnn)
  cmd.Parameters.AddWithValue("@partida", If(cod, ""))
  cmd.Parameters.AddWithValue("@textocorto", txt)
  ' The long text is bound as a long Unicode value to match the LONGTEXT column, rather than the
  ' type AddWithValue would infer from a string.
  cmd.Parameters.Add("@textolargo", OleDbType.LongVarWChar).Value = If(txt_lrg, "")
  cmd.Parameters.AddWithValue("@precio", CDbl(precio))
  cmd.Parameters.AddWithValue("@ud", If(ud, ""))
  cmd.Parameters.AddWithValue("@total_en_letra", total_en_letra)
  cmd.ExecuteNonQuery()

  '-----------------------------------------------------
  Dim des As clsDescomposicion = concepto.Descomposicion()

  '-----------------------------------------------------
  If des.numeroHijos() > 0 Then
   Dim pos_hijo As Long
   For f As Integer = 0 To des.numeroHijos() - 1
    pos_hijo = des.data_view(f).Item("idx")
    ' Each child position is passed to AgregarLineaDescomposicion together with the parent id.
    AgregarLineaDescomposicion(id, pos_hijo)
   Next
  Else
   ' A concept with no children still gets one line with an empty code and id 1. This way every
   ' item row has at least one LineasDescomposicion row with its id as padre.
   sql = "INSERT INTO LineasDescomposicion(padre, codigo, id) VALUES (" & id & ", '' , " & 1 & ")"
   cmd = New OleDbCommand(sql, informe_cnn)
   cmd.ExecuteNonQuery()
  End If

 End Sub
#End Region
End Module
