' Builds the data for the decomposition listing report in a new Jet database.
' CargarListado_Descompuestos reads the print options from pmt and calls
' CrearInformeBase_Descompuestos to create the tables and open informe_cnn, so that call must come
' before any insert. It then fills Capitulos from the selected top-level Descomposiciones rows.
' For each chapter it calls CargarPartidasListado_Descompuestos, which recurses through
' sub-chapters and passes leaf items to AgregarPartidaListado_Descompuestos. All of these share
' module-level state: informe_cnn, the con_* flags, tipo_seleccion, tipo_listado and the
' descompuestos_introducidos key string. Finally it removes empty chapters, flags the last one,
' loads every table into informe_ds and opens the preview.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Imports C1.Win.C1FlexGrid
Imports MSXML2



Partial Module modReports

    'Devoluciones de funciones

    'variables locales

    '===============================================================================================
    '===============================           LISTADO DE DESCOMPOSICIONES =========================
    '===============================================================================================
    Public Sub CargarListado_Descompuestos()
        Dim act_cmd As OleDbCommand
        Dim sql As String

        Dim codigo As String
        Dim nombre As String
        Dim concepto As clsConcepto
        Dim r As DataRow
        Dim dv As DataView

        Dim sub_id As Integer
        Dim order_id As Long
        Dim order_capitulo As Long
        Dim precio As Decimal
        Dim i As Integer
        Dim partida As clsPartida
        Dim pos_cap_padre As Long

        Dim cmdBuilder As OleDbCommandBuilder
        Dim da As OleDbDataAdapter
        Dim ds As DataSet

        ' Any exception from any step lands in the single Catch below, which hides the progress
        ' bar, restores the cursor, shows a generic message and logs the text; informe_cnn is not
        ' closed there.
        Try
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' Header texts are cut to 100 characters because the matching otrosDatos columns are
            ' TEXT(100).
            cabecera1 = TLeft(pmt.GetOtrosDatos("cab1"), 100)
            cabecera2 = TLeft(pmt.GetOtrosDatos("cab2"), 100)
            cabecera3 = TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100)
            fecha = pmt.GetOtrosDatos("fecha")
            ' CType throws on a non-numeric page setting, which sends control to the Catch.
            numero_pagina = CType(pmt.GetOtrosDatos("pagina", "1"), Integer)

            ' The literal "#Null#" is treated as no budget name, so nombrePresupuesto gets an
            ' empty string.
            If cabecera3 = "#Null#" Then
                nombre_presupuesto = ""
            Else
                nombre_presupuesto = cabecera3
            End If

            ' Each flag is True only when the setting is exactly "SI"; a missing setting defaults
            ' to "NO" and so gives False. The recursive loaders read these module-level flags
            ' later.
            con_textos = (pmt.GetOtrosDatos("con_textolargo", "NO") = "SI")
            con_precios = (pmt.GetOtrosDatos("con_precios", "NO") = "SI")
            con_lineas = (pmt.GetOtrosDatos("con_lineas", "NO") = "SI")
            con_nulos = (pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI")
            con_logo = (pmt.GetOtrosDatos("con_logo", "NO") = "SI")
            con_total_en_letra = (pmt.GetOtrosDatos("con_total_en_letra", "NO") = "SI")

            CrearInformeBase_Descompuestos()
            ' Preferencias and PreferenciasSP get the same flags and differ only in
            ' con_numero_pagina: True here and False in the second insert. CStr of a Boolean
            ' yields True or False, which Jet SQL accepts as literals.
            sql = "INSERT INTO Preferencias(con_textolargo, con_precios, con_lineas, con_logo, con_numero_pagina) VALUES(" & _
                    CStr(con_textos) & ", " & _
                    CStr(con_precios) & ", " & _
                    CStr(con_lineas) & ", " & _
                    CStr(con_logo) & ", True)"
            act_cmd = New OleDbCommand(sql, informe_cnn)
            act_cmd.ExecuteNonQuery()

            sql = "INSERT INTO PreferenciasSP(con_textolargo, con_precios, con_lineas, con_logo, con_numero_pagina) VALUES(" & _
                    CStr(con_textos) & ", " & _
                    CStr(con_precios) & ", " & _
                    CStr(con_lineas) & ", " & _
                    CStr(con_logo) & ", False)"
            act_cmd = New OleDbCommand(sql, informe_cnn)
            act_cmd.ExecuteNonQuery()

            ' The global registry logo is used when imgLogoAll is "SI"; otherwise the budget's own
            ' imagenLogo is used. If that file is missing, the code falls back to nombreImagenLogo
            ' under the "0" subfolder of the attachments path. A found file is copied to the fixed
            ' temp logo path. Otherwise that temp file is deleted, so a logo from an earlier run
            ' does not stay there.
            If con_logo Then
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
                Else
                    ruta_logo = pmt.GetOtrosDatos("imagenLogo")
                End If
                If Not ExisteArchivo(ruta_logo) Then
                    ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "") 'Comenzamos a buscar las imagenes desde el nivel Inicial
                End If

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

            ' OleDb binds "?" parameters by position, not by name, so the four AddWithValue calls
            ' must stay in the column order. If(x, "") turns Nothing into an empty string. The
            ' listing number is fixed at 8.
            sql = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina) VALUES(8, ?, ?, ?, ?, " & _
                    CStr(numero_pagina) & ")"

            act_cmd = New OleDbCommand(sql, informe_cnn)
            act_cmd.Parameters.AddWithValue("?", If(nombre_presupuesto, ""))
            act_cmd.Parameters.AddWithValue("?", If(cabecera1, ""))
            act_cmd.Parameters.AddWithValue("?", If(cabecera2, ""))
            act_cmd.Parameters.AddWithValue("?", If(fecha, ""))
            act_cmd.ExecuteNonQuery()

            ' tipo_seleccion decides which top-level Descomposiciones rows (padre = 0) become
            ' chapters. Only their idx is read; the data itself is fetched through pmt below.
            If tipo_seleccion = "TODO" Then
                'Seleccionamos todas las descomposiciones del presupuesto
                sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            ElseIf tipo_seleccion = "INTERVALO" Then
                'Seleccionamos todas las descomposiciones del presupuesto
                sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & _
                    CStr(capitulo_inicial) & _
                    "AND [posicion]<=" & _
                    CStr(capitulo_final) & " ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_CAPITULOS" Then
                Dim pos As Long
                'Seleccionamos todas las descomposiciones del presupuesto
                sql = "SELECT idx FROM Descomposiciones WHERE (False"
                ' Grid rows from 2 to Count - 2 are scanned, and every selected row with idx > 0
                ' adds an OR term. Starting with "(False" lets each term be appended the same way
                ' and matches nothing when no row is selected. For example, selected idx 5 and 9
                ' give WHERE (False OR ([idx]=5) OR ([idx]=9)).
                For i = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    pos = CType(frmGrid1.FlexGrid.GetData(i, "idx"), Long)
                    If pos > 0 And frmGrid1.FlexGrid.Rows(i).Selected Then
                        sql += " OR ([idx]=" & pos & ")"
                    End If
                Next i
                sql += ") ORDER BY posicion"
            ElseIf tipo_seleccion = "SELECCION_PARTIDAS" Then
                Dim pos As Long
                ' Selects the rows whose hijo is the last node of ruta_grid1. Single items are
                ' then filtered by grid selection inside CargarPartidasListado_Descompuestos.
                pos = GetLastNode(ruta_grid1)
                'Seleccionamos todas las descomposiciones del presupuesto
                sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & CStr(pos)
            End If

            ' This query runs on the budget connection pmt.cnn, not on the report database.
            act_cmd = New OleDbCommand(sql, pmt.cnn)
            da = New OleDbDataAdapter(act_cmd)
            ds = New DataSet

            da.Fill(ds, "Capitulos")
            dv = New DataView(ds.Tables("Capitulos"))

            ' For each selected row, the partida's hijo concept gives the chapter code and short
            ' name. The amount is imp_real or imp_tipo according to tipo_listado. The partida's
            ' position is stored as id, so a later ORDER BY id keeps budget order.
            ' Capitulos.codigo is UNIQUE, so a repeated chapter code throws.
            For i = 0 To dv.Count - 1
                order_capitulo = CType(dv(i)("idx"), Long)

                partida = pmt.Partida(order_capitulo)

                order_id = partida.GetDataLong("hijo")

                concepto = pmt.Concepto(order_id)
                codigo = concepto.GetDataCodigo()
                nombre = TLeft(concepto.GetDataTextoCorto(), 100)
                If tipo_listado = "REAL" Then
                    precio = partida.GetDataDecimal("imp_real")
                Else
                    precio = partida.GetDataDecimal("imp_tipo")
                End If

                pos_cap_padre = partida.GetDataPosicion

                sql = "INSERT INTO Capitulos(codigo, nombre, importe, id, esUltimo) " & _
                    "VALUES(?, ?, ?, " & CStr(pos_cap_padre) & ", False)"
                act_cmd = New OleDbCommand(sql, informe_cnn)
                act_cmd.Parameters.AddWithValue("?", If(codigo, ""))
                act_cmd.Parameters.AddWithValue("?", If(nombre, ""))
                act_cmd.Parameters.AddWithValue("?", CDbl(precio))
                act_cmd.ExecuteNonQuery()
            Next i

            sql = "SELECT * FROM Capitulos ORDER BY id"
            act_cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(act_cmd)
            ds = New DataSet
            da.Fill(ds, "Capitulos")
            dv = New DataView(ds.Tables("Capitulos"))

            ' Resets the "<chapter|code>" key string that AgregarPartidaListado_Descompuestos uses
            ' to skip repeated items within one run.
            partidas_introducidas = ""
            descompuestos_introducidos = ""

            ' Each chapter owns 100 progress units, [i*100, (i+1)*100], which the recursion
            ' subdivides among the children.
            Call frmMain.IniciarBarraProgreso(dv.Count * 100)
            For i = 0 To dv.Count - 1
                Call frmMain.AsignarPorcentajeProgreso(i * 100)
                pos_cap_padre = TLng(dv(i)("id").ToString)
                ' Each chapter gets its own block of row ids: a chapter at position 3 starts at
                ' 30001. order_id and sub_id are passed ByRef and advanced by the recursion.
                order_id = pos_cap_padre * 10000 + 1
                sub_id = 1
                codigo = dv(i)("codigo").ToString
                precio = TDec(dv(i)("importe").ToString)
                ' A chapter with zero amount is skipped unless null concepts are requested or the
                ' budget is a price base.
                If con_nulos Or (pmt.esBasePrecios Or precio <> 0) Then
                    ' The chapter code is passed both as the grouping key for every row below it
                    ' and as the concept where the descent starts.
                    Call CargarPartidasListado_Descompuestos(codigo, codigo, pos_cap_padre, sub_id, 1, order_id, i * 100, (i + 1) * 100)
                End If
                My.Application.DoEvents()
                pmt.ClearDataSet("Conceptos")
                pmt.ClearDataSet("Descomposiciones")
            Next i

            Call frmMain.AsignarPorcentajeProgreso(dv.Count * 100)
            frmMain.txtInfo.Text = ""
            My.Application.DoEvents()

            'Eliminamos los capitulos que no tengan partidas filtradas
            sql = "DELETE * FROM Capitulos WHERE NOT codigo IN (SELECT DISTINCT capitulo FROM PartidasCapitulos)"
            ' Removes chapters whose code never appears as capitulo in PartidasCapitulos: chapters
            ' skipped above, or chapters whose items were all filtered out.
            act_cmd = New OleDbCommand(sql, informe_cnn)
            act_cmd.ExecuteNonQuery()

            'Actualizamos el ultimo capítulo del presupuesto
            sql = "SELECT * FROM Capitulos ORDER BY id DESC"
            ' Sorting by id DESC puts the last chapter in budget order at row 0. The command
            ' builder needs the UNIQUE codigo column to generate the UPDATE that writes esUltimo
            ' back.
            act_cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(act_cmd)
            cmdBuilder = New OleDbCommandBuilder(da)
            ds = New DataSet
            da.Fill(ds, "Capitulos")

            If ds.Tables("Capitulos").Rows.Count > 0 Then
                r = ds.Tables("Capitulos").Rows(0)
                r("esUltimo") = True
                da.Update(ds, "Capitulos")
            End If

            informe_ds = New DataSet

            informe_ds.Tables.Clear()

            ' All six report tables are loaded into informe_ds under their own names before
            ' CargarVistaPrevia("DD") is called.
            sql = "SELECT * FROM Capitulos"
            act_cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(act_cmd)
            da.Fill(informe_ds, "Capitulos")

            sql = "SELECT * FROM LineasDescomposicion"
            act_cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(act_cmd)
            da.Fill(informe_ds, "LineasDescomposicion")

            sql = "SELECT * FROM otrosDatos"
            act_cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(act_cmd)
            da.Fill(informe_ds, "otrosDatos")

            sql = "SELECT * FROM PartidasCapitulos"
            act_cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(act_cmd)
            da.Fill(informe_ds, "PartidasCapitulos")

            sql = "SELECT * FROM Preferencias"
            act_cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(act_cmd)
            da.Fill(informe_ds, "Preferencias")

            sql = "SELECT * FROM PreferenciasSP"
            act_cmd = New OleDbCommand(sql, informe_cnn)
            da = New OleDbDataAdapter(act_cmd)
            da.Fill(informe_ds, "PreferenciasSP")

            frmMain.DesactivarBarraProgreso()
            Call CargarVistaPrevia("DD")

            frmMain.Cursor = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = System.Windows.Forms.Cursors.Default
            MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
            AddLog("modReports.CargarListado_Descompuestos: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Calls CrearInformeBase, then opens a Jet 4.0 connection on ruta_informe_base and keeps it
    ''' open in informe_cnn for the callers. It then creates six empty tables with their indexes.
    ''' CREATE TABLE throws if a table with that name already exists. The column sizes set the
    ''' truncation limits used by the loaders.
    ''' </summary>
    Private Sub CrearInformeBase_Descompuestos()
        Dim act_cmd As OleDbCommand

        Dim sql As String

        CrearInformeBase()

        informe_cnn = New OleDbConnection()
        informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
        informe_cnn.Open()

        ' esUltimo marks the last chapter after pruning; codigo is UNIQUE, so each chapter code
        ' may appear only once.
        sql = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, " & _
            "[nombre] TEXT(100), [importe] DOUBLE, [id] LONG, [esUltimo] LOGICAL)"
        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()

        ' Holds both heading rows (esCap True, ud 'tit', idCap '-') and item rows. id is UNIQUE,
        ' which is why the loaders advance the shared id after every row.
        sql = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), " & _
            "[capitulo] TEXT(30), [partida] TEXT(30), [ud] TEXT(3), " & _
            "[textocorto] TEXT(100), [textolargo] LONGTEXT, [precio] DOUBLE, [esCap] LOGICAL, [prof] LONG, " & _
            "[total_en_letra] TEXT(255), " & _
            "[id] LONG UNIQUE)"
        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()

        sql = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"

        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()
        sql = "CREATE INDEX indice2 ON PartidasCapitulos(capitulo)"

        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()

        ' Lines refer to their PartidasCapitulos row through padre = that row's id. Headings and
        ' items without children get one placeholder line with an empty codigo and id 1.
        sql = "CREATE TABLE LineasDescomposicion([padre] LONG, " & _
            "[codigo] TEXT(30), [ud] TEXT(3), " & _
            "[textocorto] TEXT(100), [cantidad] DOUBLE, [precio] DOUBLE, [importe] DOUBLE, [id] LONG)"
        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()
        sql = "CREATE INDEX indice1 ON LineasDescomposicion(padre)"
        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()
        sql = "CREATE INDEX indice2 ON LineasDescomposicion(id)"
        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()

        sql = "CREATE TABLE Preferencias([con_textolargo] LOGICAL, [con_precios] LOGICAL, " & _
            "[con_lineas] LOGICAL, " & _
            "[con_logo] LOGICAL, " & _
            "[con_numero_pagina] LOGICAL)"
        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()

        sql = "CREATE TABLE PreferenciasSP([con_textolargo] LOGICAL, [con_precios] LOGICAL, " & _
            "[con_lineas] LOGICAL, " & _
            "[con_logo] LOGICAL, " & _
            "[con_numero_pagina] LOGICAL)"
        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()

        sql = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), " & _
            "[cab1] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [titulo] TEXT(100))"

        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Walks the decomposition of capitulo_hijo. Kept sub-chapters write a heading row and recurse
    ''' with prof + 1. Codes containing "@" write a heading row without recursion. Other selected
    ''' items go to AgregarPartidaListado_Descompuestos. sub_id and id are ByRef, so numbering
    ''' continues across the whole top chapter and its nested levels.
    ''' </summary>
    Private Sub CargarPartidasListado_Descompuestos(ByVal capitulo_padre As String, _
        ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, _
        ByVal prof As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)
        Dim act_cmd As OleDbCommand

        Dim sql As String
        Dim desc As clsDescomposicion
        Dim hijo As Long
        Dim order_id As Long
        Dim pos As Integer
        Dim codigo As String
        Dim nombre As String
        Dim concepto As clsConcepto
        Dim partida As clsPartida
        Dim i As Integer
        Dim inc As Decimal
        Dim progreso As Integer
        Dim progress As Integer
        Dim esta_seleccionando As Boolean

        desc = pmt.Concepto(capitulo_hijo).Descomposicion

        ' inc is the share of the progress range for each child and stays 0 when there are none.
        ' For example, range 200-300 with 4 children gives inc 25, so child 2 reports 250, and a
        ' sub-chapter there recurses over 250-275.
        If desc.numeroHijos > 0 Then
            inc = CDec((fin_progreso - inicio_progreso)) / desc.numeroHijos
        End If
        For i = 0 To desc.numeroHijos - 1
            progress = inicio_progreso + Floor(i * inc)
            Call frmMain.AsignarPorcentajeProgreso(progress)

            order_id = desc.data_view(i)("idx")
            partida = pmt.Partida(order_id)
            esta_seleccionando = False

            hijo = partida.GetDataLong("hijo")
            concepto = pmt.Concepto(hijo)
            codigo = concepto.GetDataCodigo

            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo

            ' A sub-chapter is kept with null concepts or a price base. Otherwise it is kept only
            ' when its amount (imp_real or imp_tipo) is non-zero.
            If concepto.esCapitulo Then
                esta_seleccionando = False
                If con_nulos Or pmt.esBasePrecios Then
                    esta_seleccionando = True
                Else
                    If tipo_listado = "REAL" Then
                        esta_seleccionando = (partida.GetDataDecimal("imp_real") <> 0)
                    Else
                        esta_seleccionando = (partida.GetDataDecimal("imp_tipo") <> 0)
                    End If
                End If

                If esta_seleccionando Then
                    nombre = TLeft(concepto.GetDataTextoCorto, 100)
                    ' A heading row under the top chapter code, plus its placeholder line in
                    ' LineasDescomposicion keyed by the same id.
                    sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, esCap, ud, prof, id) VALUES(" & _
                        "'-', ?, ?, ?, True, 'tit', " & CStr(prof) & ", " & _
                        CStr(id) & _
                    ")"

                    act_cmd = New OleDbCommand(sql, informe_cnn)
                    act_cmd.Parameters.AddWithValue("?", If(capitulo_padre, ""))
                    act_cmd.Parameters.AddWithValue("?", If(codigo, ""))
                    act_cmd.Parameters.AddWithValue("?", If(nombre, ""))
                    act_cmd.ExecuteNonQuery()

                    sql = "INSERT INTO LineasDescomposicion(padre, codigo, id) VALUES (" & _
                        CStr(id) & ", '' , " & _
                        "1" & _
                    ")"

                    act_cmd = New OleDbCommand(sql, informe_cnn)
                    act_cmd.ExecuteNonQuery()

                    ' id moves past the heading before recursing, so the children never reuse the
                    ' heading's id.
                    id += 1
                    My.Application.DoEvents()
                    progreso = inicio_progreso + Floor((i + 1) * inc)
                    Call CargarPartidasListado_Descompuestos(capitulo_padre, codigo, pos_cap_padre, sub_id, prof + 1, id, progress, progreso)
                Else 'Si no hay conceptos de partida, pasamos al siguiente concepto balanceando la profundidad

                    ' A skipped sub-chapter still consumes an id here, and another at the end of
                    ' the loop.
                    id += 1
                End If
            Else
                ' In SELECCION_PARTIDAS the item's grid row is its position + 1, and only the
                ' selection state counts. Other modes use the chapter rule but test quantities
                ' (cant_real or cant_tipo) instead of amounts.
                If tipo_seleccion = "SELECCION_PARTIDAS" Then
                    pos = partida.GetDataPosicion + 1
                    esta_seleccionando = frmGrid1.FlexGrid.Rows(pos).Selected
                Else
                    If con_nulos Or pmt.esBasePrecios Then
                        esta_seleccionando = True
                    Else
                        If tipo_listado = "REAL" Then
                            esta_seleccionando = (partida.GetDataDecimal("cant_real") <> 0)
                        Else
                            esta_seleccionando = (partida.GetDataDecimal("cant_tipo") <> 0)
                        End If
                    End If
                End If

                ' Codes containing "@" are always written as headings, whatever the selection
                ' says, and they do not advance sub_id.
                If codigo.Contains("@") Then
                    nombre = concepto.GetDataTextoCorto
                    sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, esCap, ud, prof, id) VALUES(" & _
                        "'-', ?, ?, ?, True, 'tit', " & CStr(prof) & ", " & _
                        CStr(id) & _
                    ")"

                    act_cmd = New OleDbCommand(sql, informe_cnn)
                    act_cmd.Parameters.AddWithValue("?", If(capitulo_padre, ""))
                    act_cmd.Parameters.AddWithValue("?", If(codigo, ""))
                    act_cmd.Parameters.AddWithValue("?", If(nombre, ""))
                    act_cmd.ExecuteNonQuery()

                    sql = "INSERT INTO LineasDescomposicion(padre, codigo, id) VALUES (" & _
                        CStr(id) & ", '' , " & _
                        "1" & _
                    ")"

                    act_cmd = New OleDbCommand(sql, informe_cnn)
                    act_cmd.ExecuteNonQuery()

                    id += 1
                Else
                    ' sub_id grows for every non-"@" item, selected or not, so item numbers keep
                    ' budget order with gaps. For example, items 1 and 3 selected with item 2
                    ' filtered out get sub_id 1 and 3.
                    If esta_seleccionando Then
                        Call AgregarPartidaListado_Descompuestos(concepto, capitulo_padre, capitulo_hijo, pos_cap_padre, sub_id, prof, id)
                    End If
                    sub_id += 1
                End If

            End If
            ' Every child advances id once more here, so each written row gets a distinct id
            ' within the chapter's block.
            id += 1
            My.Application.DoEvents()
        Next i

    End Sub

    ''' <summary>
    ''' Writes one item row in PartidasCapitulos and its decomposition lines. The row id is
    ''' id_descompuesto from the caller, and the lines use it as their parent. The item is skipped
    ''' if the same code was already written under the same top chapter; the caller still advances
    ''' sub_id and id.
    ''' </summary>
    Private Sub AgregarPartidaListado_Descompuestos( _
        ByRef concepto As clsConcepto, _
        ByVal capitulo_padre As String, ByVal capitulo_hijo As String, _
        ByVal pos_cap_padre As Long, ByVal sub_id As Integer, ByVal prof As Integer, _
        ByVal id_descompuesto As Long)
        Dim act_cmd As OleDbCommand

        Dim sql As String
        Dim desc As clsDescomposicion

        Dim idx As Long

        Dim codigo As String
        Dim ud As String
        Dim i As Integer
        Dim precio As Decimal
        Dim nombre_corto As String
        Dim nombre_largo As String
        Dim total_en_letra As String
        Dim ID_BBDD As String

        ' idCap is the sub-chapter code or the top chapter position, followed by the formatted
        ' sub_id. For example, position 3 and sub_id 7 give "3." & Format3N(7).
        If indices_por_codigo Then
            ID_BBDD = capitulo_hijo & "." & Format3N(sub_id)
        Else
            'Montaje de la partida. Se lista en una sola tabla el capítulo y le partida, buscar ID_BBDD
            ID_BBDD = CStr(pos_cap_padre) & "." & Format3N(sub_id)
        End If

        'Datos del concepto
        idx = concepto.GetDataLong("idx")
        codigo = concepto.GetDataCodigo()
        ud = concepto.GetDataUnidades()
        nombre_corto = concepto.GetDataTextoCorto()
        ' Cut to 100 characters to fit the TEXT(100) textocorto column.
        If nombre_corto.Length > 100 Then
            nombre_corto = nombre_corto.Substring(0, 100)
        End If
        nombre_largo = concepto.GetDataTextoLargo()
        precio = concepto.GetDataPrecio
        ' The key is checked before inserting but only added after a successful insert, so a
        ' failed insert does not mark the item as written.
        If descompuestos_introducidos.Contains("<" & capitulo_padre & "|" & codigo & ">") Then
            'Con este If evitamos que entren descompuestos repetidos.
            Exit Sub
        End If

        ' The price written out in words, uppercased and wrapped in parentheses, for the TEXT(255)
        ' total_en_letra column.
        If con_total_en_letra Then
            total_en_letra = "( " & Alfanumerico(precio, "euros", "euro").ToUpper & " )"
        Else
            total_en_letra = ""
        End If

        ' The eight "?" parameters are bound by position and must match the column order; prof and
        ' id are inlined as numbers.
        sql = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, textolargo, precio, esCap, ud, prof, total_en_letra, id) VALUES(" & _
            "?, ?, ?, ?, ?, ?, False, ?, " & CStr(prof) & ", ?, " & CStr(id_descompuesto) & _
        ")"

        act_cmd = New OleDbCommand(sql, informe_cnn)
        act_cmd.Parameters.AddWithValue("?", If(ID_BBDD, ""))
        act_cmd.Parameters.AddWithValue("?", If(capitulo_padre, ""))
        act_cmd.Parameters.AddWithValue("?", If(codigo, ""))
        act_cmd.Parameters.AddWithValue("?", If(nombre_corto, ""))
        act_cmd.Parameters.AddWithValue("?", If(nombre_largo, ""))
        act_cmd.Parameters.AddWithValue("?", CDbl(precio))
        act_cmd.Parameters.AddWithValue("?", If(ud, ""))
        act_cmd.Parameters.AddWithValue("?", If(total_en_letra, ""))
        act_cmd.ExecuteNonQuery()

        descompuestos_introducidos += "<" & capitulo_padre & "|" & codigo & ">"

        desc = concepto.Descomposicion

        ' An item with no children gets one placeholder line. Otherwise each child idx goes to
        ' AgregarLineaDescomposicion with this item's id as parent.
        If desc.numeroHijos = 0 Then
            sql = "INSERT INTO LineasDescomposicion(padre, codigo, id) VALUES (" & _
                    CStr(id_descompuesto) & ", '' , " & _
                    "1" & _
                ")"

            act_cmd = New OleDbCommand(sql, informe_cnn)
            act_cmd.ExecuteNonQuery()
        Else
            For i = 0 To desc.numeroHijos - 1
                idx = desc.data_view(i)("idx")
                AgregarLineaDescomposicion(id_descompuesto, idx)
            Next i
        End If

    End Sub

End Module
