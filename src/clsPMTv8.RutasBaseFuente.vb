' Extends clsPMTv8 with routines that walk and print the concept tree, record additions for undo,
' and move concepts between this project and the database held in modVarTypes.db_pmt. Routes are
' strings of concept ids such as "/3/5/", built by following Descomposiciones rows from a child up
' through its padre values. The Show* functions turn routes back into chains of codes through
' modTools.GetFirstNode and GetRightRoute. Each SaveUndo_* method appends one dhAÑADIR row to the
' CambiosDH table, stamped with the shared idx_deshacer counter and the current numUndo and
' numDH_subId values, and does nothing while grabar_deshacer is False. The sending and recovery
' routines create concepts and partidas with CrearNuevoConcepto and CrearNuevaPartida, then
' persist them through UpdateDataSet.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid

Partial Public Class clsPMTv8

    ''' <summary>
    ''' Recomputes each certification line of type 3 that is linked to a partida and whose
    ''' description holds the tag &lt;codigo&gt;. It then refreshes that partida's certified
    ''' quantity and its grid row. For example, with codigo "C1" the LIKE pattern is "%&lt;C1&gt;%".
    ''' </summary>
    Public Sub ActualizarReferencias_LineasCertificacion(ByVal codigo As String, ByVal nuevo_valor As Decimal)
        Dim suma As Decimal, parcial As Decimal
        Dim cmd As OleDbCommand
        Dim dv As New DataView
        Dim descripcion As String
        Dim idx As Long, id_partida As Long
        Dim n As Integer
        Dim linea As clsLineaC
        Dim part As clsPartida
        Dim sql As String = "SELECT idx FROM LineasCertificacion WHERE [partida]>0 AND [tipo]=3 AND [descripcion] LIKE ?"
        cmd = New OleDbCommand(sql, cnn)
        cmd.Parameters.AddWithValue("@descripcion", "%<" & codigo & ">%")
        Dim da As New OleDbDataAdapter(cmd)
        Dim ds As New DataSet
        da.Fill(ds, "LineasCertificacion")
        dv = New DataView(ds.Tables("LineasCertificacion"))
        For n = 0 To dv.Count - 1
            idx = CLng(dv(n)("idx"))
            linea = LineaC(idx)
            ' The LIKE query is only a prefilter. This exact, case-sensitive Contains check drops
            ' rows let through by case differences or by wildcard characters such as _ or [ inside
            ' codigo.
            If Not linea.GetDataString("descripcion").Contains("<" & codigo & ">") Then Continue For
            id_partida = linea.GetDataLong("partida")
            part = Partida(id_partida)
            ' The first character of the description is dropped before the keyword test. The
            ' Contains check above guarantees at least two characters, so Substring(1) cannot run
            ' past the end.
            descripcion = linea.GetDataString("descripcion").Substring(1).TrimStart()
            ' Only lines whose remaining text begins with one of these keywords take the new value
            ' as their longitud. Because DE is a plain prefix test, any text starting with DE also
            ' qualifies. Other matching lines keep their longitud but are still recomputed below.
            If descripcion.StartsWith("IGUAL") Or descripcion.StartsWith("DOBLE") Or descripcion.StartsWith("TRIPLE") Or descripcion.StartsWith("A DEDUCIR") Or descripcion.StartsWith("DE") Then linea.SetDataDecimal("longitud", nuevo_valor)
            ' The parcial is recomputed from the line's current fields and stored before the
            ' partida total is summed, so cant_cert includes the updated line.
            parcial = linea.GetParcial()
            linea.SetDataDecimal("parcial", parcial)
            suma = part.LineasCertificacion().GetSuma()
            part.SetDataCantidad("cant_cert", suma)
            ' Runs once per matching line, so a partida with several referencing lines is
            ' re-summed and redrawn several times.
            My.Forms.frmGrid1.ActualizarPartidaConReferencia(id_partida)
        Next
    End Sub

    ''' <summary>
    ''' Records the addition of concept idx so the undo system can later reverse it; campos holds
    ''' just "&lt;idx&gt;n&lt;/idx&gt;".
    ''' </summary>
    Public Sub SaveUndo_AñadirConcepto(ByVal idx As Long)
        ' Nothing is recorded unless frmGrid1 is open and grabar_deshacer is True.
        ' EnviarNuevosConceptos_a_BaseFuente switches grabar_deshacer off, so additions made
        ' during that batch are not recorded.
        If Not modTools.isOpen("frmGrid1") Or Not modVarTypes.grabar_deshacer Then Exit Sub
        modUndo.LimpiarDeshacer()
        Dim campos As String = ""
        campos = campos & "<idx>" & CStr(idx) & "</idx>"
        Dim row As DataRow
        ' idx_deshacer is the running key for CambiosDH rows. It is read here and only advanced
        ' after the row is added, so each record gets a distinct idx.
        Dim idx_dh As Long = idx_deshacer
        row = dataset.Tables("CambiosDH").NewRow()
        row.BeginEdit()
        row("idx") = idx_dh
        ' id takes the shared numUndo value and subId the running numDH_subId, so records written
        ' under the same numUndo are told apart by subId.
        row("id") = modVarTypes.numUndo
        row("tabla") = "Conceptos"
        row("operacion") = dhAÑADIR
        row("campos") = campos
        row("subId") = modVarTypes.numDH_subId
        row.EndEdit()
        dataset.Tables("CambiosDH").Rows.Add(row)
        ' Both counters advance together, so the next record from any SaveUndo_* method gets an
        ' idx and a subId one higher.
        idx_deshacer = idx_deshacer + 1
        modVarTypes.numDH_subId = modVarTypes.numDH_subId + 1
    End Sub

    ''' <summary>
    ''' Records the addition of a decomposition link, child id_hijo at posicion under id_padre,
    ''' keyed by the new row's idx so it can be undone.
    ''' </summary>
    Public Sub SaveUndo_AñadirPartida(ByVal idx As Long, ByVal id_padre As Long, ByVal id_hijo As Long, ByVal posicion As Integer)
        Dim campos As String
        Dim row As DataRow
        Dim idx_dh As Long
        If Not modTools.isOpen("frmGrid1") Or Not modVarTypes.grabar_deshacer Then Exit Sub
        ' The parent's fecha_dp is stamped only when recording is active and a parent other than
        ' the root 0 is given.
        If id_padre > 0 Then Concepto(id_padre).data_row("fecha_dp") = Now
        modUndo.LimpiarDeshacer()
        campos = ""
        ' Example: idx 12, padre 4, hijo 9 and posicion 3 give campos
        ' "<idx>12</idx><padre>4</padre><hijo>9</hijo><posicion>3</posicion>".
        campos = campos & "<idx>" & CStr(idx) & "</idx>"
        campos = campos & "<padre>" & CStr(id_padre) & "</padre>"
        campos = campos & "<hijo>" & CStr(id_hijo) & "</hijo>"
        campos = campos & "<posicion>" & CStr(posicion) & "</posicion>"
        idx_dh = idx_deshacer
        row = dataset.Tables("CambiosDH").NewRow()
        row.BeginEdit()
        row("idx") = idx_dh
        row("id") = modVarTypes.numUndo
        row("tabla") = "Descomposiciones"
        row("operacion") = dhAÑADIR
        row("campos") = campos
        row("subId") = modVarTypes.numDH_subId
        row.EndEdit()
        dataset.Tables("CambiosDH").Rows.Add(row)
        idx_deshacer = idx_deshacer + 1
        modVarTypes.numDH_subId = modVarTypes.numDH_subId + 1
    End Sub

    ''' <summary>
    ''' Records the addition of measurement line idx at posicion within partida id_partida. It uses
    ''' the same gate and counters as the other SaveUndo_* methods, with the record tagged for the
    ''' LineasMedicion table.
    ''' </summary>
    Public Sub SaveUndo_AñadirLineaM(ByVal idx As Long, ByVal id_partida As Long, ByVal posicion As Integer)
        If Not modTools.isOpen("frmGrid1") Or Not modVarTypes.grabar_deshacer Then Exit Sub
        modUndo.LimpiarDeshacer()
        Dim campos As String = ""
        campos = campos & "<idx>" & CStr(idx) & "</idx>"
        campos = campos & "<partida>" & CStr(id_partida) & "</partida>"
        campos = campos & "<posicion>" & CStr(posicion) & "</posicion>"
        Dim row As DataRow
        Dim idx_dh As Long = idx_deshacer
        row = dataset.Tables("CambiosDH").NewRow()
        row.BeginEdit()
        row("idx") = idx_dh
        row("id") = modVarTypes.numUndo
        row("tabla") = "LineasMedicion"
        row("operacion") = dhAÑADIR
        row("campos") = campos
        row("subId") = modVarTypes.numDH_subId
        row.EndEdit()
        dataset.Tables("CambiosDH").Rows.Add(row)
        idx_deshacer = idx_deshacer + 1
        modVarTypes.numDH_subId = modVarTypes.numDH_subId + 1
    End Sub

    ''' <summary>
    ''' Writes the same record as SaveUndo_AñadirLineaM but tags it with the LineasCertificacion
    ''' table, so undo can tell which line table the row belongs to.
    ''' </summary>
    Public Sub SaveUndo_AñadirLineaC(ByVal idx As Long, ByVal id_partida As Long, ByVal posicion As Integer)
        If Not modTools.isOpen("frmGrid1") Or Not modVarTypes.grabar_deshacer Then Exit Sub
        modUndo.LimpiarDeshacer()
        Dim campos As String = ""
        campos = campos & "<idx>" & CStr(idx) & "</idx>"
        campos = campos & "<partida>" & CStr(id_partida) & "</partida>"
        campos = campos & "<posicion>" & CStr(posicion) & "</posicion>"
        Dim row As DataRow
        Dim idx_dh As Long = idx_deshacer
        row = dataset.Tables("CambiosDH").NewRow()
        row.BeginEdit()
        row("idx") = idx_dh
        row("id") = modVarTypes.numUndo
        row("tabla") = "LineasCertificacion"
        row("operacion") = dhAÑADIR
        row("campos") = campos
        row("subId") = modVarTypes.numDH_subId
        row.EndEdit()
        dataset.Tables("CambiosDH").Rows.Add(row)
        idx_deshacer = idx_deshacer + 1
        modVarTypes.numDH_subId = modVarTypes.numDH_subId + 1
    End Sub

    ''' <summary>
    ''' Builds the route of ids from id_concepto up to the root, choosing which parent to follow
    ''' when a concept appears under several. A parent is taken as soon as it is 0, or a chapter
    ''' whose code is a prefix of codigo. If no parent qualifies, the last parent examined is
    ''' followed anyway.
    ''' </summary>
    Public Function GetRutaConceptoBase(ByVal id_concepto As Long, ByVal codigo As String) As String
        Dim cmd As OleDbCommand
        Dim codigo_padre As String
        Dim concep As clsConcepto
        Dim dv As DataView
        Dim encontrado As Boolean
        Dim id As Long
        Dim n As Integer
        Dim ruta As String = "/"
        id = id_concepto
        Do While id <> 0
            ' Ids are prepended, so the route reads root-most first. Starting at 5, whose chosen
            ' parent is 3, whose parent is 0, ruta goes from "/" to "/5/" to "/3/5/". The root 0
            ' itself never appears.
            ruta = "/" & CStr(id) & ruta
            Dim sql As String = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & CStr(id)
            cmd = New OleDbCommand(sql, cnn)
            Dim da As New OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Padres")
            dv = New DataView(ds.Tables("Padres"))
            ' A concept that appears in no Descomposiciones row as hijo ends the walk after being
            ' added to the route.
            If dv.Count = 0 Then id = 0
            encontrado = False
            n = 0
            ' Scanning stops at the first accepted parent, but id keeps whatever parent value was
            ' read last, and that value becomes the next level.
            Do While Not encontrado And n < dv.Count
                id = CLng(dv(n)("padre"))
                If id = 0 Then
                    encontrado = True
                Else
                    concep = Concepto(id)
                    codigo_padre = concep.GetDataCodigo()
                    If concep.esCapitulo() Then
                        If codigo.StartsWith(codigo_padre) Then encontrado = True
                    End If
                End If
                n = n + 1
            Loop
        Loop
        Return ruta
    End Function

    ''' <summary>
    ''' Works like GetRutaConceptoBase, except that id_concepto itself is left out and only accepted
    ''' chapter parents are prepended. The result is the chain of chapters above the concept, for
    ''' example "/2/7/".
    ''' </summary>
    Public Function GetRutaBasePadre(ByVal id_concepto As Long, ByVal codigo As String) As String
        Dim cmd As OleDbCommand
        Dim codigo_padre As String
        Dim concep As clsConcepto
        Dim dv As DataView
        Dim encontrado As Boolean
        Dim id As Long
        Dim n As Integer
        Dim ruta As String = "/"
        Dim sql As String
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        ' Codes starting with % skip the tree walk and get a fixed two-level route made from the
        ' idx values of the concepts coded "A" and "A10".
        If codigo.StartsWith("%") Then
            ruta = "/" & CStr(Concepto("A").GetDataLong("idx")) & "/" & CStr(Concepto("A10").GetDataLong("idx")) & "/"
        Else
            id = id_concepto
            Do While id <> 0
                sql = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & CStr(id)
                cmd = New OleDbCommand(sql, cnn)
                da = New OleDbDataAdapter(cmd)
                ds = New DataSet
                da.Fill(ds, "Padres")
                dv = New DataView(ds.Tables("Padres"))
                If dv.Count = 0 Then id = 0
                encontrado = False
                n = 0
                Do While Not encontrado And n < dv.Count
                    id = CLng(dv(n)("padre"))
                    If id = 0 Then
                        encontrado = True
                    Else
                        concep = Concepto(id)
                        codigo_padre = concep.GetDataCodigo()
                        If concep.esCapitulo() Then
                            ' A chapter is also accepted when it is the concept's only parent,
                            ' even if its code is not a prefix of codigo. Non-chapter parents are
                            ' never added, but the walk still continues through the last parent
                            ' read.
                            If codigo.StartsWith(codigo_padre) Or dv.Count = 1 Then
                                encontrado = True
                                ruta = "/" & CStr(id) & ruta
                            End If
                        End If
                    End If
                    n = n + 1
                Loop
            Loop
        End If
        Return ruta
    End Function

    ''' <summary>
    ''' Builds a route by following the first parent row returned for each concept, with no code
    ''' matching. The result has the same root-most-first shape as GetRutaConceptoBase, ending in
    ''' id_concepto.
    ''' </summary>
    Public Function GetPrimeraRuta(ByVal id_concepto As Long) As String
        Dim cmd As OleDbCommand
        Dim id As Long
        Dim ruta As String = "/"
        id = id_concepto
        Dim sql As String
        Do While id <> 0
            ruta = "/" & CStr(id) & ruta
            sql = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & CStr(id)
            cmd = New OleDbCommand(sql, cnn)
            ' When no row matches, ExecuteScalar returns Nothing and CLng turns it into 0, which
            ' ends the loop; a parent of 0 ends it the same way.
            id = CLng(cmd.ExecuteScalar())
        Loop
        Return ruta
    End Function

    ''' <summary>
    ''' Turns a route of ids into a readable chain of "code (short text)" entries separated by "&gt;
    ''' ". The loop relies on modTools.GetRightRoute eventually reducing the route to exactly "/".
    ''' </summary>
    Public Function ShowTextRoute(ByVal ruta As String) As String
        Dim codigo As String
        Dim concep As clsConcepto
        Dim id As Long
        Dim resto As String
        Dim texto As String = "/"
        resto = ruta
        Do While resto <> "/"
            id = CLng(modTools.GetFirstNode(resto))
            concep = Concepto(id)
            codigo = concep.GetDataCodigo()
            Dim textocorto As String = concep.GetDataTextoCorto()
            ' Each node adds "code (text) §"; the § is a temporary separator that is swapped for
            ' "> " at the end.
            texto = texto & codigo & " (" & textocorto & ") §"
            resto = modTools.GetRightRoute(resto)
        Loop
        ' Drops the leading "/" and the final "§", then replaces the remaining separators. Two
        ' nodes A and B build "/A (x) §B (y) §" and return "A (x) > B (y) " with a trailing space.
        ' The route must hold at least one node, because "/" alone gives a negative length here.
        Return texto.Substring(1, texto.Length - 2).Replace("§", "> ")
    End Function

    ''' <summary>
    ''' Returns only the codes of the route's nodes, joined by "&gt; ".
    ''' </summary>
    Public Function ShowCodesRoute(ByVal ruta As String) As String
        Dim codigo As String
        Dim concep As clsConcepto
        Dim id As Long
        Dim resto As String
        Dim texto As String = ""
        resto = ruta
        Do While resto <> "/"
            id = CLng(modTools.GetFirstNode(resto))
            concep = Concepto(id)
            codigo = concep.GetDataCodigo()
            texto = texto & codigo & " /"
            resto = modTools.GetRightRoute(resto)
        Loop
        ' Cutting the last two characters removes the final " /", and the remaining slashes become
        ' "> ". Nodes A and B give "A /B /", then "A /B", then "A > B".
        Return texto.Substring(0, texto.Length - 2).Replace("/", "> ")
    End Function

    ''' <summary>
    ''' Returns the route with ids replaced by codes, keeping the slash form, such as "/A/B/". If a
    ''' node id has no concept, a message is shown, the loop stops and an empty string is returned.
    ''' </summary>
    Public Function ShowCodesRoute2(ByVal ruta As String) As String
        Dim codigo As String
        Dim concep As clsConcepto
        Dim hay_error As Boolean = False
        Dim id As Long
        Dim resto As String
        Dim texto As String = "/"
        resto = ruta
        Do While resto <> "/" And Not hay_error
            id = CLng(modTools.GetFirstNode(resto))
            If ExisteConcepto(id) Then
                concep = Concepto(id)
                codigo = concep.GetDataCodigo()
                texto = texto & codigo & "/"
            Else
                MessageBox.Show("Error generando la ruta: " & ruta & " (no existe " & CStr(id) & ") " & texto, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                hay_error = True
                texto = ""
            End If
            resto = modTools.GetRightRoute(resto)
        Loop
        Return texto
    End Function

    ''' <summary>
    ''' Shifts every id in the route by id_catalogo without touching the database: with id_catalogo
    ''' 1000, "/3/7/" becomes "/1003/1007/".
    ''' </summary>
    Public Function CodesRouteIds(ByVal id_catalogo As Long, ByVal ruta As String) As String
        Dim id As Long
        Dim resto As String
        Dim texto As String = "/"
        resto = ruta
        Do While resto <> "/"
            id = CLng(modTools.GetFirstNode(resto))
            id = id_catalogo + id
            texto = texto & CStr(id) & "/"
            resto = modTools.GetRightRoute(resto)
        Loop
        Return texto
    End Function

    ''' <summary>
    ''' Sends one concept from this project to db_pmt and files it there. The concept is placed as
    ''' the last child of chapter N, which is created under the root if missing. When db_pmt's title
    ''' contains PREOC, the concept is also inserted, in code order, into the nearest matching
    ''' subfamily chapter. A summary line is appended to texto_conceptos_enviados.
    ''' </summary>
    Public Sub EnviarConcepto_a_BaseFuente(ByVal codigo As String, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer)
        Dim codigo_hijo As String, subfamilia As String, codigo_sin_prefijo As String
        Dim hijo As clsConcepto, concep As clsConcepto, capitulo As clsConcepto
        Dim desc_capitulo As clsDescomposicion, desc_raiz As clsDescomposicion
        Dim insertado As Boolean, posicion_encontrada As Boolean
        Dim id_hijo As Long, id_concepto As Long, id_capitulo As Long
        Dim n As Integer, posicion As Integer
        Dim textocorto As String
        ' DescargarConcepto is called on db_pmt with this project and codigo before anything else,
        ' and the lookup of codigo in db_pmt further down depends on it having run.
        modVarTypes.db_pmt.DescargarConcepto(Me, codigo, codigo, inicio_progreso, fin_progreso)
        If Not modVarTypes.db_pmt.ExisteConcepto("N") Then
            desc_raiz = modVarTypes.db_pmt.Concepto(0L).Descomposicion()
            If desc_raiz.numeroHijos() = 0 Then
                posicion = 1
            Else
                ' The new chapter N goes after the root's last child, taking that child's posicion
                ' plus one, or 1 when the root has no children.
                posicion = CInt(desc_raiz.data_view(desc_raiz.numeroHijos() - 1)("posicion")) + 1
            End If
            id_capitulo = modVarTypes.db_pmt.CrearNuevoConcepto()
            capitulo = modVarTypes.db_pmt.Concepto(id_capitulo)
            With capitulo
                .datos.codigo = "N"
                .datos.textocorto = "NUEVOS CONCEPTOS"
                .datos.es_capitulo = True
                .datos.contiene_subcapitulos = False
                .datos.tipo = "0"
                .datos.uso = 1
            End With
            capitulo.SetDatos()
            modVarTypes.db_pmt.CrearNuevaPartida(0L, id_capitulo, posicion)
        Else
            capitulo = modVarTypes.db_pmt.Concepto("N")
            id_capitulo = capitulo.GetDataLong("idx")
        End If
        desc_capitulo = capitulo.Descomposicion()
        ' The concept is appended as the last child of N, numbered after the existing children.
        posicion = desc_capitulo.numeroHijos() + 1
        concep = modVarTypes.db_pmt.Concepto(codigo)
        id_concepto = concep.GetDataLong("idx")
        modVarTypes.db_pmt.CrearNuevaPartida(id_capitulo, id_concepto, posicion)
        ' Saved before the subfamily search, so the N placement is already persisted when the
        ' search runs.
        modVarTypes.db_pmt.UpdateDataSet("PMT")
        If modVarTypes.db_pmt.titulo.ToUpper().Contains("PREOC") Then
            ' The first character of the code is stripped, then trailing characters are removed
            ' one at a time to find a subfamily. For "X123A" the candidates are "123", "12" and
            ' "1".
            codigo_sin_prefijo = codigo.Substring(1)
            subfamilia = codigo_sin_prefijo.Substring(0, codigo_sin_prefijo.Length - 1)
            insertado = False
            Do While subfamilia <> "" And Not insertado
                If modVarTypes.db_pmt.ExisteConcepto(subfamilia) Then
                    capitulo = modVarTypes.db_pmt.Concepto(subfamilia)
                    ' Only a chapter without subchapters can take the concept; other matches and
                    ' missing codes shorten the candidate further. If every candidate fails,
                    ' subfamilia ends as "" and only the N placement is reported.
                    If capitulo.esCapitulo() And Not capitulo.contieneSubcapitulos() Then
                        insertado = True
                        id_capitulo = capitulo.GetDataLong("idx")
                        desc_capitulo = capitulo.Descomposicion()
                        posicion_encontrada = False
                        n = 0
                        Do While n < desc_capitulo.numeroHijos() And Not posicion_encontrada
                            id_hijo = CLng(desc_capitulo.data_view(n)("hijo"))
                            hijo = modVarTypes.db_pmt.Concepto(id_hijo)
                            codigo_hijo = hijo.GetDataCodigo()
                            If codigo_hijo.StartsWith("N") Then codigo_hijo = codigo.Substring(1)
                            ' Children are scanned until the first one whose code sorts after the
                            ' stripped code, and the concept is inserted at that 1-based position.
                            ' If none sorts after it, the concept goes after all children.
                            ' IncrementarPosiciones shifts the existing children to make room.
                            If codigo_hijo > codigo_sin_prefijo Then
                                posicion_encontrada = True
                            Else
                                n = n + 1
                            End If
                        Loop
                        posicion = n + 1
                        desc_capitulo.IncrementarPosiciones(posicion)
                        modVarTypes.db_pmt.CrearNuevaPartida(id_capitulo, id_concepto, posicion)
                        ' The extra parent link counts as one more appearance of the concept.
                        concep.Sumar1Aparicion()
                    Else
                        subfamilia = subfamilia.Substring(0, subfamilia.Length - 1)
                    End If
                Else
                    subfamilia = subfamilia.Substring(0, subfamilia.Length - 1)
                End If
            Loop
        Else
            subfamilia = ""
        End If
        modVarTypes.db_pmt.UpdateDataSet("PMT")
        ' Targets whose title lacks PREOC set subfamilia to "" above, so they always get the
        ' shorter message.
        If subfamilia = "" Then
            modVarTypes.texto_conceptos_enviados = modVarTypes.texto_conceptos_enviados & vbCrLf & "  " & codigo & ": insertado en el capítulo N (NUEVOS CONCEPTOS)"
        Else
            textocorto = modVarTypes.db_pmt.Concepto(subfamilia).GetDataTextoCorto()
            modVarTypes.texto_conceptos_enviados = modVarTypes.texto_conceptos_enviados & vbCrLf & "  " & codigo & ": insertado en el capítulo N (NUEVOS CONCEPTOS) y en la subfamilia " & subfamilia & " (" & textocorto & ")"
        End If
    End Sub

    ''' <summary>
    ''' Files concept codigo of this project into the nearest subfamily chapter of its own code. It
    ''' uses the same search and ordered insertion as EnviarConcepto_a_BaseFuente, but on the full
    ''' code, with no prefix stripping and no chapter N. For code "123A" the candidates are "123",
    ''' "12" and "1".
    ''' </summary>
    Public Sub AñadirConcepto_a_CapituloUnitarios(ByVal codigo As String)
        Dim codigo_hijo As String, subfamilia As String, codigo_concepto As String
        Dim hijo As clsConcepto
        Dim concep As clsConcepto = Concepto(codigo)
        Dim capitulo As clsConcepto
        Dim desc_capitulo As clsDescomposicion
        Dim insertado As Boolean, posicion_encontrada As Boolean
        Dim id_hijo As Long
        Dim id_concepto As Long = concep.GetDataLong("idx")
        codigo_concepto = codigo
        subfamilia = codigo_concepto.Substring(0, codigo_concepto.Length - 1)
        insertado = False
        Dim id_capitulo As Long
        Dim n As Integer, posicion As Integer
        Dim textocorto As String
        Do While subfamilia <> "" And Not insertado
            If ExisteConcepto(subfamilia) Then
                capitulo = Concepto(subfamilia)
                If capitulo.esCapitulo() And Not capitulo.contieneSubcapitulos() Then
                    insertado = True
                    id_capitulo = capitulo.GetDataLong("idx")
                    desc_capitulo = capitulo.Descomposicion()
                    posicion_encontrada = False
                    n = 0
                    Do While n < desc_capitulo.numeroHijos() And Not posicion_encontrada
                        id_hijo = CLng(desc_capitulo.data_view(n)("hijo"))
                        hijo = Concepto(id_hijo)
                        codigo_hijo = hijo.GetDataCodigo()
                        If codigo_hijo > codigo_concepto Then
                            posicion_encontrada = True
                        Else
                            n = n + 1
                        End If
                    Loop
                    posicion = n + 1
                    desc_capitulo.IncrementarPosiciones(posicion)
                    CrearNuevaPartida(id_capitulo, id_concepto, posicion)
                    concep.Sumar1Aparicion()
                Else
                    subfamilia = subfamilia.Substring(0, subfamilia.Length - 1)
                End If
            Else
                subfamilia = subfamilia.Substring(0, subfamilia.Length - 1)
            End If
        Loop
        ' Changes are saved and the PMT dataset is cleared whether or not a subfamily was found;
        ' the summary line is written only on success.
        UpdateDataSet("PMT")
        ClearDataSet("PMT")
        If subfamilia <> "" Then
            textocorto = Concepto(subfamilia).GetDataTextoCorto()
            modVarTypes.texto_conceptos_enviados = modVarTypes.texto_conceptos_enviados & vbCrLf & "  " & codigo & ": insertado en la subfamilia " & subfamilia & " (" & textocorto & ")"
        End If
    End Sub

    ''' <summary>
    ''' Sends each child of this project's chapter N that db_pmt does not already have, one at a
    ''' time through EnviarConcepto_a_BaseFuente, with grabar_deshacer off meanwhile.
    ''' </summary>
    Public Sub EnviarNuevosConceptos_a_BaseFuente()
        Dim codigo As String
        Dim hijo As clsConcepto, capitulo As clsConcepto
        Dim desc As clsDescomposicion
        Dim id_hijo As Long
        Dim n As Integer, num_hijos As Integer
        Try
            My.Forms.frmMain.Cursor = Cursors.WaitCursor
            My.Forms.frmMain.ActivarBarraProgreso()
            modVarTypes.grabar_deshacer = False
            capitulo = Concepto("N")
            desc = capitulo.Descomposicion()
            num_hijos = desc.numeroHijos()
            ' Each child gets 100 progress units. With 4 children the bar spans 400, and the child
            ' at index 2 covers 200 to 300; that range is passed on so the inner download can
            ' advance within it.
            My.Forms.frmMain.IniciarBarraProgreso(num_hijos * 100)
            For n = 0 To num_hijos - 1
                My.Forms.frmMain.AsignarPorcentajeProgreso(n * 100)
                id_hijo = CLng(desc.data_view(n)("hijo"))
                hijo = Concepto(id_hijo)
                codigo = hijo.GetDataCodigo()
                ' Codes already in db_pmt are skipped, so running this again sends only the ones
                ' still missing.
                If Not modVarTypes.db_pmt.ExisteConcepto(codigo) Then
                    EnviarConcepto_a_BaseFuente(codigo, n * 100, (n + 1) * 100)
                End If
                My.Application.DoEvents()
            Next
            modVarTypes.grabar_deshacer = True
            My.Forms.frmMain.DesactivarBarraProgreso()
            My.Forms.frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            ' Any error stops the whole batch. The cleanup repeats the normal exit path, so
            ' grabar_deshacer, the progress bar and the cursor are restored before the message is
            ' shown.
            modTools.AddLog("clsPMTv8.EnviarNuevosConceptos_a_BaseFuente: " & ex.Message)
            modVarTypes.grabar_deshacer = True
            My.Forms.frmMain.DesactivarBarraProgreso()
            My.Forms.frmMain.Cursor = Cursors.Default
            MessageBox.Show("Error enviando los conceptos a la base fuente. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds concept codigo in this project from an older Jet database file. It recurses first
    ''' into the components, so each child exists before the parent's partida points to it. Concepts
    ''' already present are left alone, which also ends the recursion for shared children.
    ''' </summary>
    Public Sub RecuperarNuevoConcepto_BaseAnterior(ByVal ruta_base_anterior As String, ByVal codigo As String)
        Dim cantidad As Decimal
        Dim cmd As OleDbCommand
        Dim cnn_anterior As New OleDbConnection
        Dim codigo_hijo As String
        Dim concep As clsConcepto, hijo As clsConcepto
        Dim dv As DataView
        Dim id_concepto As Long, id_hijo As Long, id_partida As Long
        Dim n As Integer
        Dim part As clsPartida
        Dim posicion As Integer
        Dim precio As Decimal
        Dim sql As String
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        If ExisteConcepto(codigo) Then Exit Sub
        ' Each call, including each recursive one, opens its own connection to the older file and
        ' closes it on both normal exits.
        cnn_anterior.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_base_anterior
        cnn_anterior.Open()
        ' DP rows list the components of codigo. Their id becomes the posicion of each new
        ' partida, so ordering by id keeps the original order.
        sql = "SELECT * FROM DP WHERE [partida]=? ORDER BY id"
        cmd = New OleDbCommand(sql, cnn_anterior)
        cmd.Parameters.AddWithValue("@partida", codigo)
        da = New OleDbDataAdapter(cmd)
        ds = New DataSet
        da.Fill(ds, "DP")
        dv = New DataView(ds.Tables("DP"))
        ' The concept record is created before its children are processed and is only filled in at
        ' the end, once its decomposition exists.
        id_concepto = CrearNuevoConcepto()
        For n = 0 To dv.Count - 1
            codigo_hijo = dv(n)("codigo").ToString()
            If codigo_hijo <> "" Then
                RecuperarNuevoConcepto_BaseAnterior(ruta_base_anterior, codigo_hijo)
                hijo = Concepto(codigo_hijo)
                id_hijo = hijo.GetDataLong("idx")
                posicion = CInt(dv(n)("id"))
                precio = hijo.GetDataPrecio()
                id_partida = CrearNuevaPartida(id_concepto, id_hijo, posicion)
                part = Partida(id_partida)
                With part
                    .datos.factor = 1D
                    .datos.cantidad_tipo = 0D
                    .datos.importe_tipo = 0D
                    cantidad = modTools.TDec(dv(n)("cantidadReal").ToString())
                    .datos.cantidad_real = cantidad
                    ' The real amount is the real quantity times the child's price, rounded to two
                    ' decimals: 2.5 at 10.333 gives 25.8325, stored as 25.83.
                    .datos.importe_real = modTools.RoundDec(cantidad * precio, 2)
                    .datos.cantidad_cert = 0D
                    .datos.importe_cert = 0D
                    .datos.porcentaje = ""
                    .datos.desv_tipo = ""
                    .datos.modificado = 0
                    .datos.adjuntos = ""
                End With
                part.SetDatos()
            End If
            My.Application.DoEvents()
        Next
        ' With an empty code only the components are created, and no Partidas row is read for the
        ' parent.
        If codigo = "" Then
            cnn_anterior.Close()
            Exit Sub
        End If
        concep = Concepto(id_concepto)
        sql = "SELECT * FROM Partidas WHERE [codigo]=?"
        cmd = New OleDbCommand(sql, cnn_anterior)
        cmd.Parameters.AddWithValue("@codigo", codigo)
        da = New OleDbDataAdapter(cmd)
        ds = New DataSet
        da.Fill(ds, "Partidas")
        dv = New DataView(ds.Tables("Partidas"))
        cnn_anterior.Close()
        With concep
            .datos.codigo = codigo
            ' Reads the first Partidas row for codigo, so the older file needs at least one such
            ' row.
            .datos.ud = dv(0)("ud").ToString()
            .datos.textocorto = dv(0)("textocorto").ToString()
            .datos.resumen = dv(0)("resumen").ToString()
            .datos.textolargo = dv(0)("textolargo").ToString()
            .datos.es_capitulo = CBool(dv(0)("esCap").ToString())
            .datos.contiene_subcapitulos = CBool(dv(0)("CSC").ToString())
            .datos.tipo = ""
            .datos.profundidad = 0
            .datos.adjuntos = ""
            .datos.uso = 0
            ' A non-chapter with components takes the price recomputed from its new decomposition.
            ' One without components takes the stored precio, and a chapter with components gets
            ' no price set here.
            If concep.Descomposicion().numeroHijos() > 0 Then
                If Not concep.esCapitulo() Then
                    concep.ActualizarPrecio()
                    .datos.precio = concep.GetDataPrecio()
                End If
            Else
                .datos.precio = modTools.TDec(dv(0)("precio").ToString())
            End If
        End With
        concep.SetDatos()
    End Sub

    ''' <summary>
    ''' Runs one SQL statement on cnn inside its own transaction, so the statement either commits or
    ''' is rolled back, and any error is rethrown to the caller. OleDb allows only one transaction
    ''' per connection, so cnn must be open with no transaction pending.
    ''' </summary>
    Public Sub Ejecutar(ByVal sql_command As String)
        Dim cmd As OleDbCommand
        Dim trans As OleDbTransaction = cnn.BeginTransaction()
        cmd = New OleDbCommand(sql_command, cnn)
        cmd.Transaction = trans
        Try
            cmd.ExecuteNonQuery()
        Catch
            ' The statement failed, so its effects are rolled back before the original exception
            ' is rethrown.
            trans.Rollback()
            cmd.Dispose()
            Throw
        End Try
        ' A failed commit is rolled back and the exception is passed on to the caller.
        Try
            trans.Commit()
        Catch ex As Exception
            trans.Rollback()
            cmd.Dispose()
            Throw
        End Try
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Finds every concept whose uso is 0 and places them all under a new root-level chapter coded
    ''' _PP_, marking each as used so it appears in the tree again.
    ''' </summary>
    Public Sub RecuperarPartidasPerdidas()
        Dim cmd As OleDbCommand
        Dim concep As clsConcepto, capitulo As clsConcepto
        Dim desc_raiz As clsDescomposicion
        Dim dv As DataView
        Dim id_capitulo As Long, id_concepto As Long, id_partida As Long
        Dim n As Integer, posicion As Integer
        Dim sql As String = "SELECT idx FROM Conceptos WHERE [uso]=0"
        cmd = New OleDbCommand(sql, cnn)
        Dim da As New OleDbDataAdapter(cmd)
        Dim ds As New DataSet
        da.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))
        If dv.Count > 0 Then
            My.Forms.frmMain.txtInfo.Text = "Recuperando partidas perdidas..."
            ' The chapter is created only after the query, so it is not among the concepts being
            ' recovered. It is placed after the root's last child, or at 1 on an empty root.
            id_capitulo = CrearNuevoConcepto()
            capitulo = Concepto(id_capitulo)
            With capitulo
                .datos.codigo = "_PP_"
                .datos.ud = ""
                .datos.textocorto = "PARTIDAS PERDIDAS"
                .datos.textolargo = ""
                .datos.es_capitulo = True
                .datos.contiene_subcapitulos = False
                .datos.profundidad = 0
                .datos.uso = 1
                .datos.adjuntos = ""
            End With
            capitulo.SetDatos()
            desc_raiz = Concepto(0L).Descomposicion()
            If desc_raiz.numeroHijos() = 0 Then
                posicion = 1
            Else
                posicion = CInt(desc_raiz.data_view(desc_raiz.numeroHijos() - 1)("posicion")) + 1
            End If
            id_partida = CrearNuevaPartida(0L, id_capitulo, posicion)
            For n = 0 To dv.Count - 1
                id_concepto = CLng(dv(n)("idx"))
                ' Recovered concepts are numbered 1, 2, 3 and so on, in query order.
                CrearNuevaPartida(id_capitulo, id_concepto, n + 1)
                concep = Concepto(id_concepto)
                concep.SetDataInteger("uso", 1)
                concep.SetDataInteger("prof", 0)
                My.Application.DoEvents()
            Next
            ' Only the Conceptos and Descomposiciones tables are saved here.
            UpdateDataSet("Conceptos")
            UpdateDataSet("Descomposiciones")
        End If
    End Sub
End Class
