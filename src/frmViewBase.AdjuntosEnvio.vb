' Copies catalogue concepts from the base database (db_pmt) into the working budget (pmt), shows a
' concept's attachments as a tree with an image preview, and pages through text-search results.
' Insertar1 and Insertar2 follow the same steps: reuse or create a budget item on the current grid
' row, link it to the catalogue code with SetCodigoHijo, then refresh that grid.
' MostrarArchivosAdjuntos fills the shared arrays lista_imagenes, url_imagenes, nombre_imagenes,
' lista_adjuntos and url_adjuntos in step with the tree nodes, and calls CargarImagen for the
' first image. The paging buttons move pagina_actual within numero_paginas and rebuild tvBusqueda
' from tvConceptos nodes by index, ten per page.
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid
Imports System.IO

Partial Public Class frmViewBase
    Inherits System.Windows.Forms.Form

#Region "Dimensions"

#End Region

#Region "Traspasar conceptos"

    ''' <summary>
    ''' Inserts into the main grid at the level given by ruta_grid1. In the student build it stops
    ''' before any change when a limit is passed. It then fills or creates the current row's item,
    ''' forces a first chapter into an empty budget, and links the catalogue code.
    ''' </summary>
    Public Sub Insertar1(ByVal id_concepto As Long)
        'Traspasar concepto a la Base de Datos
        '-------------------------------------------------------------------
        If version_estudiantes Then
            'Se está limitando el número de capítulos y de partidas
            If frmGrid1.vista_capitulos Then
                ' The count has no WHERE clause, so it covers every row of the working budget's
                ' Conceptos table. With 4 or more rows the warning shows and the sub returns
                ' without touching the grid.
                Dim q As String = "SELECT COUNT(*) AS total FROM Conceptos"
                Dim cmd As OleDbCommand = New OleDbCommand(q, pmt.cnn)
                If CInt(cmd.ExecuteScalar) > 3 Then
                    MessageBox.Show("En la versión demostrativa no se pueden sobrepasar" & _
                                    " los " & 3 & " capítulos (o subcapítulos)." & vbCrLf & _
                                    "Si desea adquirir la versión completa seleccione la" & _
                                    " opción correspondiente en el menú Ayuda o visite" & _
                                    " nuestra página web.", _
                                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Else
                ' Outside the chapter view the limit is on items instead: 10 or more items block
                ' the insert.
                If pmt.TotalPartidas > 9 Then
                    MessageBox.Show("En la versión demostrativa no se pueden sobrepasar" & _
                                    " las " & 9 & " partidas." & vbCrLf & _
                                    "Si desea adquirir la versión completa seleccione la" & _
                                    " opción correspondiente en el menú Ayuda o visite" & _
                                    " nuestra página web.", _
                                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If
        End If

        frmMain.Cursor = Cursors.WaitCursor

        Dim con_sc, es_capitulo As Boolean
        Dim c As clsConcepto
        Dim nuevo_concepto As clsConcepto = Nothing
        Dim id_nuevo_concepto, id_concepto_padre, id_nueva_partida As Long

        ' The source concept is read from the catalogue database (db_pmt). Every later lookup uses
        ' the working budget (pmt).
        c = db_pmt.Concepto(id_concepto)

        Dim cod, cod_cat As String
        cod_cat = c.GetDataCodigo()
        ' The code shown on the current row tells whether the row is occupied. A filled row gets a
        ' new row inserted through InsertarRegistro. An empty row is reused and only recorded as a
        ' change through NuevoCambio.
        cod = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "codigo")

        If cod <> "" Then
            frmGrid1.InsertarRegistro()
        Else
            NuevoCambio("frmGrid1")
        End If

        'Añadir la partida al Presto
        id_nueva_partida = frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "idx")

        'Si no existe una partida en la fila actual (id_nueva_partida=0),
        'entonces la creamos:
        If id_nueva_partida = 0 Then
            ' At the root path "/" the item hangs from parent 0 and is always a chapter. Its
            ' subchapter flag follows permitir_mezclar.
            If ruta_grid1 = "/" Then
                id_concepto_padre = 0
                es_capitulo = True
                con_sc = (permitir_mezclar)

            Else
                ' Below the root the parent is the last node of ruta_grid1. The new concept is a
                ' chapter only when that parent contains subchapters and mixing is not allowed.
                id_concepto_padre = GetLastNode(ruta_grid1)
                es_capitulo = _
                    pmt.Concepto(id_concepto_padre).contieneSubcapitulos And _
                    Not permitir_mezclar
                con_sc = False
            End If
            ' The new concept gets esCap, conSC, tipo "0" and uso 1 before it is linked as an
            ' item.
            id_nuevo_concepto = pmt.CrearNuevoConcepto()
            nuevo_concepto = pmt.Concepto(id_nuevo_concepto)
            nuevo_concepto.SetDataBoolean("esCap", es_capitulo)
            nuevo_concepto.SetDataBoolean("conSC", con_sc)
            nuevo_concepto.SetDataString("tipo", "0")
            nuevo_concepto.SetDataInteger("uso", 1)
            ' The grid row minus one is passed as the item position, so row 3 gives position 2.
            id_nueva_partida = pmt.CrearNuevaPartida(id_concepto_padre, _
                                                    id_nuevo_concepto, _
                                                    frmGrid1.FlexGrid.Row - 1)
            ' Storing the item id in the row's idx column ties the grid row to the budget item, so
            ' later reads of idx find it.
            frmGrid1.FlexGrid.SetData(frmGrid1.FlexGrid.Row, _
                                      "idx", _
                                      id_nueva_partida)

        End If

        'Añadir contenido en el Presto
        If ruta_grid1 = "/" Then
            ' An empty budget at the root first gets a chapter coded C01 with a fixed short text.
            ' The view then moves down into it with BajarNivel, and a fresh item is created there.
            ' The catalogue concept is therefore linked inside that chapter, not at the root.
            If pmt.estaVacio Then
                'Forzamos la introducción de un capítulo
                pmt.SetCodigoHijo(id_nueva_partida, "", "C01")
                pmt.Concepto("C01").SetDataString("textocorto", "CAPITULO UNO")
                frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, _
                                         frmGrid1.FlexGrid.Col)
                frmGrid1.BajarNivel()
                ' The parent is read again from ruta_grid1 after BajarNivel, so the new item goes
                ' under the level now shown.
                id_concepto_padre = GetLastNode(ruta_grid1)
                id_nuevo_concepto = pmt.CrearNuevoConcepto()
                nuevo_concepto = pmt.Concepto(id_nuevo_concepto)
                nuevo_concepto.SetDataBoolean("esCap", es_capitulo)
                nuevo_concepto.SetDataBoolean("conSC", con_sc)
                nuevo_concepto.SetDataString("tipo", "0")
                nuevo_concepto.SetDataInteger("uso", 1)
                id_nueva_partida = pmt.CrearNuevaPartida(id_concepto_padre, _
                                                         id_nuevo_concepto, _
                                                         frmGrid1.FlexGrid.Row - 1)
            End If
        End If
        ' The old code is passed as empty, and the catalogue code becomes the item's concept.
        pmt.SetCodigoHijo(id_nueva_partida, "", cod_cat)

        ' The refresh only runs when the code now exists in the budget. Attachments on a work area
        ' 1024 pixels wide or less also hide the Tipo column, save that choice, and set showAA to
        ' "SI".
        If pmt.ExisteConcepto(cod_cat) Then
            If pmt.Concepto(cod_cat).tieneAdjuntos Then
                Dim pantalla As Rectangle
                pantalla = My.Computer.Screen.WorkingArea
                If pantalla.Width <= 1024 Then
                    'Colapsar columna Tipo para aumentar visibilidad
                    'del botón de adjuntos
                    If frmMain.mnuViewColsTipo.Checked Then
                        frmMain.mnuViewColsTipo.Checked = False
                        pmt.UpdateOtrosDatos("con_columnas_tipo", "NO")
                        con_columnas_tipo = False
                    End If
                End If
                pmt.UpdateOtrosDatos("showAA", "SI")
            End If

            ' The refresh is asked for at the row below the insertion point.
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row + 1, frmGrid1.FlexGrid.Col)
        End If

        ' Focus goes back to this form before the cursor is restored.
        Me.Activate()
        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Same steps as Insertar1, but for the second grid under ruta_grid2. There are no student
    ''' limits and no root or empty-budget case. The new concept is always a plain item, with esCap
    ''' and conSC false.
    ''' </summary>
    Public Sub Insertar2(ByVal id_concepto As Long)
        'Traspasar concepto a la Base de Datos (dentro de Partida Alzada)
        '-------------------------------------------------------------------
        frmMain.Cursor = Cursors.WaitCursor

        Dim c As clsConcepto
        Dim nuevo_concepto As clsConcepto
        Dim id_nuevo_concepto, id_concepto_padre, id_nueva_partida As Long
        Dim cod_cat, cod As String

        c = db_pmt.Concepto(id_concepto)
        cod_cat = c.GetDataCodigo()
        ' The code is read before InsertarRegistro, so it belongs to the row that was current when
        ' the call began. That value is later passed to SetCodigoHijo as the old code.
        cod = frmGrid2.FlexGrid.GetDataDisplay(frmGrid2.FlexGrid.Row, "codigo")

        If cod <> "" Then
            frmGrid2.InsertarRegistro()
        Else
            NuevoCambio("frmGrid2")
        End If

        'Añadir la partida al Presto
        id_nueva_partida = frmGrid2.FlexGrid.GetData(frmGrid2.FlexGrid.Row, "idx")
        If id_nueva_partida = 0 Then
            id_nuevo_concepto = pmt.CrearNuevoConcepto()
            ' The parent is always the last node of ruta_grid2.
            id_concepto_padre = GetLastNode(ruta_grid2)
            nuevo_concepto = pmt.Concepto(id_nuevo_concepto)
            nuevo_concepto.SetDataBoolean("esCap", False)
            nuevo_concepto.SetDataBoolean("conSC", False)
            nuevo_concepto.SetDataString("tipo", "0")
            nuevo_concepto.SetDataInteger("uso", 1)
            id_nueva_partida = pmt.CrearNuevaPartida(id_concepto_padre, _
                                                    id_nuevo_concepto, _
                                                    frmGrid2.FlexGrid.Row - 1)
            frmGrid2.FlexGrid.SetData(frmGrid2.FlexGrid.Row, _
                                      "idx", _
                                      id_nueva_partida)
        End If

        'Añadir contenido en el Presto
        pmt.SetCodigoHijo(id_nueva_partida, cod, cod_cat)
        ' The refresh points at the row below the insertion point, as in Insertar1.
        frmGrid2.ActualizarVista(frmGrid2.FlexGrid.Row + 1, frmGrid2.FlexGrid.Col)

        Me.Activate()
        frmMain.Cursor = Cursors.Default

    End Sub

#End Region

#Region "Botones Vista Web"

    ''' <summary>
    ''' Opens a fixed web address through Run_Explorer, with empty parameters and path.
    ''' </summary>
    Private Sub btWebPELVORO_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                            Handles btWebPELVORO.Click
        Dim url As String = "http://www.fabricante.example"
        Dim parms As String = ""
        Dim path As String = ""
        Run_Explorer(url, parms, path)
    End Sub


    Private Sub btWebNORNEDOR_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                            Handles btWebNORNEDOR.Click
        ' The address ends with the catalogue code of id_concepto_seleccionado, so each concept
        ' opens its own photo page.
        Dim url As String = "http://www.fabricante.example/nornedor/web/ver_fotos_" & _
                             db_pmt.Concepto(id_concepto_seleccionado).GetDataCodigo

        Dim parms As String = ""
        Dim path As String = ""
        Run_Explorer(url, parms, path)
    End Sub

#End Region

#Region "Mostrar Archivos Adjuntos"

    ''' <summary>
    ''' Rebuilds the attachment tree and preview for one catalogue concept. Images fill both the
    ''' image arrays and the general arrays. Other files fill only the general arrays. Panel
    ''' visibility is then set from the two counters.
    ''' </summary>
    Private Sub MostrarArchivosAdjuntos(ByVal id_concepto As Long)
        'Genera el árbol de adjuntos del concepto
        '-------------------------------------------------------------------
        Dim cmd As OleDbCommand
        Dim dv As DataView
        Dim nombre_adj, ruta_adj, titulo As String
        Dim id_referencia As Long
        Dim i, j As Integer
        Dim extension As String
        Dim tiene_gif As Boolean

        gbImagen.Text = "Vista previa"

        'Crear los arrays necesarios
        i = 0 ' maneja las imágenes
        j = 0 ' maneja el resto de adjuntos
        Erase lista_imagenes
        Erase url_imagenes
        Erase nombre_imagenes
        tvAdjuntos.Nodes.Clear()

        ' The user setting VerAdjuntosBase set to "NO" hides both panels. It returns after the
        ' arrays and the tree have already been cleared.
        Dim v As String = GetSetting("NORNEDOR", "Settings", "VerAdjuntosBase", "YES")
        If v = "NO" Then
            gbImagen.Visible = False
            gbAdjuntos.Visible = False
            Exit Sub
        End If

        'Generar la consulta y el adaptador
        Dim q As String
        ' The Long id is concatenated into the query. Rows are ordered by posicion, so the tree
        ' follows the stored order.
        q = "SELECT * FROM Adjuntos " & _
            "WHERE " & _
            " [id_concepto]=" & id_concepto & _
            " " & _
            "ORDER BY [posicion];"
        cmd = New OleDbCommand(q, db_pmt.cnn)
        Dim da As OleDbDataAdapter
        da = New OleDbDataAdapter(cmd)
        Dim ds As New DataSet
        da.Fill(ds, "Adjuntos")
        dv = New DataView(ds.Tables("Adjuntos"))

        'Recoge los valores devueltos por la consulta
        '------------------------------------------------------------
        For p As Integer = 0 To dv.Count - 1
            nombre_adj = dv.Item(p)!nombre_archivo
            titulo = dv.Item(p)!titulo
            id_referencia = dv.Item(p)!id_referencia

            'devuelve el valor en minúsculas
            If nombre_adj.Contains(".") Then
                ' The extension runs from the last dot, in lower case and with the dot, so
                ' "Plano.Final.PDF" gives ".pdf". A name without a dot gets "".
                extension = nombre_adj.ToLower.Substring(nombre_adj.LastIndexOf("."))
            Else
                extension = ""
            End If

            ' A title of "#" means nombre_archivo is used as the path itself. Any other row is
            ' looked up under rutaAdjuntos\id_referencia, so reference 57 and "foto.jpg" give
            ' rutaAdjuntos\57\foto.jpg.
            If titulo = "#" Then
                ruta_adj = nombre_adj
            Else
                Dim subcarpeta As String
                subcarpeta = db_pmt.rutaAdjuntos & "\" & id_referencia
                ruta_adj = subcarpeta & "\" & nombre_adj
            End If


            ' Image extensions join the preview list only until a "#" row has been seen. After
            ' that, images take the other branch and get an icon but no preview slot.
            If (Not tiene_gif) And (extension = ".jpg" Or _
                extension = ".gif" Or _
                extension = ".bmp" Or _
                extension = ".png" Or _
                extension = ".tif") Then

                Dim vista_previa As String = ruta_adj & ".thumb.jpg"
                Dim ruta_vista_previa As String
                If ExisteArchivo(vista_previa) Then
                    ruta_vista_previa = "file:///" & vista_previa.ToString
                ElseIf ExisteArchivo(ruta_adj) Then
                    ruta_vista_previa = "file:///" & ruta_adj.ToString
                Else
                    ruta_vista_previa = dv.Item(p)!url
                End If

                ' Each image grows the three image arrays by one slot, so they always hold i
                ' entries in the same order.
                ReDim Preserve lista_imagenes(i)
                ReDim Preserve nombre_imagenes(i)
                ReDim Preserve url_imagenes(i)
                lista_imagenes(i) = ruta_adj
                nombre_imagenes(i) = nombre_adj
                url_imagenes(i) = ruta_vista_previa
                i = i + 1

                tvAdjuntos.Nodes.Add(nombre_adj)
                tvAdjuntos.Nodes(j).ImageKey = "imagen.gif"
                ' The tag is set after i is raised, so the first image node gets 1, the second 2,
                ' and so on. Non-image nodes get 0 below.
                tvAdjuntos.Nodes(j).Tag = i

                ReDim Preserve lista_adjuntos(j)
                ReDim Preserve url_adjuntos(j)
                lista_adjuntos(j) = ruta_adj
                url_adjuntos(j) = ruta_vista_previa
                j = j + 1


            Else
                'Archivos adjuntos que no son imágenes
                Dim ruta_vista_previa As String
                If ExisteArchivo(ruta_adj) Then
                    ruta_vista_previa = "file:///" & ruta_adj.ToString
                Else
                    ruta_vista_previa = dv.Item(p)!url
                End If

                tvAdjuntos.Nodes.Add(nombre_adj)
                If titulo = "#" Then
                    ' A "#" row sets tiene_gif, which keeps all later images out of the preview
                    ' list, and shows the node in blue.
                    tiene_gif = True
                    tvAdjuntos.Nodes(j).ImageKey = "null.jpg"
                    tvAdjuntos.Nodes(j).ForeColor = Color.Blue
                ElseIf extension = ".doc" Then
                    tvAdjuntos.Nodes(j).ImageKey = "icono_word.jpg"
                ElseIf extension = ".docx" Then
                    tvAdjuntos.Nodes(j).ImageKey = "icono_word.jpg"
                ElseIf extension = ".rar" Then
                    tvAdjuntos.Nodes(j).ImageKey = "icono_rar.jpg"
                ElseIf extension = ".zip" Then
                    tvAdjuntos.Nodes(j).ImageKey = "icono_zip.jpg"
                ElseIf extension = ".jpg" Then
                    tvAdjuntos.Nodes(j).ImageKey = "imagen.gif"
                ElseIf extension = ".gif" Then
                    tvAdjuntos.Nodes(j).ImageKey = "imagen.gif"
                ElseIf extension = ".tif" Then
                    tvAdjuntos.Nodes(j).ImageKey = "imagen.gif"
                ElseIf extension = ".bmp" Then
                    tvAdjuntos.Nodes(j).ImageKey = "imagen.gif"
                ElseIf extension = ".png" Then
                    tvAdjuntos.Nodes(j).ImageKey = "imagen.gif"
                ElseIf extension = ".xls" Then
                    tvAdjuntos.Nodes(j).ImageKey = "excel.ico"
                ElseIf extension = ".xlsx" Then
                    tvAdjuntos.Nodes(j).ImageKey = "excel.ico"
                ElseIf extension = ".dwg" Then
                    tvAdjuntos.Nodes(j).ImageKey = "icono_dwg.png"
                ElseIf extension = ".pdf" Then
                    tvAdjuntos.Nodes(j).ImageKey = "icono_pdf16.jpg"
                End If

                ReDim Preserve lista_adjuntos(j)
                ReDim Preserve url_adjuntos(j)
                tvAdjuntos.Nodes(j).Tag = 0
                lista_adjuntos(j) = ruta_adj
                url_adjuntos(j) = ruta_vista_previa
                j = j + 1
            End If
        Next

        If i > 0 Then
            'Mostrar las imágenes de la ficha de adjuntos
            gbImagen.Visible = True

            'Mostrar el primer archivo gif (si existe la ruta, sino desde la web)
            Dim ruta_vista_previa As String = url_imagenes(0)
            If ruta_vista_previa.StartsWith("file:///") Then
                CargarImagen(url_imagenes(0))
            Else
                Dim vista_previa As String = lista_imagenes(0) & ".thumb.jpg"
                If ruta_vista_previa <> "" Then
                    CargarImagen(ruta_vista_previa & ".thumb.jpg")
                Else
                    wbImagenes.Visible = False
                End If
            End If

            ' Previous starts disabled at the first image. Next and the position label only appear
            ' with more than one image, so 3 images show "1 / 3".
            btImgAnterior.Enabled = False
            btImgSiguiente.Enabled = (i > 1)
            lbPosition.Visible = (i > 1)
            lbPosition.Text = "1 / " & i
            gbImagen.Text = "Vista previa (" & nombre_imagenes(0) & ")"
        Else
            gbImagen.Visible = False
        End If

        ' The attachments panel shows whenever at least one row produced a node, images included.
        If j > 0 Then
            gbAdjuntos.Visible = True
        Else
            gbAdjuntos.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Writes a small HTML page that centres the image in a 180-wide table and scales it on load,
    ''' then points wbImagenes at that file.
    ''' </summary>
    Public Sub CargarImagen(ByVal url As String)
        'Genera una página web temporal que redimensiona
        'el tamaño de la foto. Después la visualiza.

        'Generar una página temporal para redimensionar la imagen
        Dim codigo_html As String = ""
        ' Bracket tokens stand for characters that are awkward inside VB strings: [»] for a tab,
        ' ['] for a double quote, [=] for CRLF and [ ] for a non-breaking space. They are all
        ' swapped at the end of the build.
        codigo_html += "<!DOCTYPE HTML PUBLIC [']-//W3C//DTD HTML 3.2//EN[']>[=]"
        codigo_html += "<HTML>[=]"
        codigo_html += "<HEAD>[=]"
        codigo_html += "[»]<META http-equiv=[']Content-Type['] "
        codigo_html += "content=[']text/html;charset=iso-8859-1[']>[=]"
        codigo_html += "[»]<TITLE>Imágenes</TITLE>[=]"
        codigo_html += "[»]<SCRIPT LANGUAGE=[']JavaScript[']>[=]"
        codigo_html += "[»][»]function redim(img) {[=]"
        ' Images wider than 4:3 are fixed to 180 wide, and others to 135 high. 800x600 gives a
        ' ratio of 1.333, over 1.33, so the width is set to 180. 600x800 gives 0.75, so the height
        ' is set to 135.
        codigo_html += "[»][»][»]prop = img.width / img.height[=]"
        codigo_html += "[»][»][»][»]if (prop > 1.33) {img.width = 180}[=]"
        codigo_html += "[»][»][»][»]else {img.height = 135 }[=]"
        codigo_html += "[»][»]}[=]"
        codigo_html += "[»]</SCRIPT>[=]"
        codigo_html += "</HEAD>[=]"
        codigo_html += "<BODY style=[']margin:0[']" & _
            " background=[']white[']" & _
            " scroll=[']auto[']>[=]"
        codigo_html += "[»]<TABLE align=[']center[']" & _
            " width=[']180[']><TR " & _
            "height=[']120[']>[=]"
        codigo_html += "<TD align=[']center[']>[=]"
        ' Every "Ñ" in the address is replaced by ".N." before it goes into the src attribute.
        codigo_html += "[»][»]<IMG src=[']" + url.Replace("Ñ", ".N.") + _
                       "['][=]"
        codigo_html += "onload=[']redim(this)[']>[=]"
        codigo_html += "[»]</TD></TR></TABLE>[=]"
        codigo_html += "</BODY></HTML>"
        codigo_html = codigo_html.Replace("[»]", Chr(9)). _
            Replace("[']", Chr(34)). _
            Replace("[=]", Chr(13) & Chr(10)). _
            Replace("[ ]", "&nbsp;")

        'Generar un fichero html temporal
        Dim fich As FileStream
        Dim ruta_archivo As String
        ' The file name is the current time text with slashes, colons and spaces removed. Two
        ' calls within the same second reuse the same file.
        ruta_archivo = My.Application.Info.DirectoryPath & _
                       "\Temp\listados\" & _
                       "imagen_" & _
                       Now.ToString.Replace("/", "").Replace(":", "").Replace(" ", "") & _
                       ".html"
        ' The file is created (or truncated) and closed, then reopened for writing, so the page is
        ' written into an empty file.
        fich = New FileStream(ruta_archivo, FileMode.Create, FileAccess.Write)
        '--close and Reopen the file to clear it 
        fich.Close()
        fich = New FileStream(ruta_archivo, FileMode.Open, FileAccess.Write)
        '--wrap the file stream in a StreamWriter 
        Dim sw As New StreamWriter(fich, System.Text.Encoding.GetEncoding(1252))
        ' The page declares iso-8859-1; code page 1252 agrees with it for the accented title.
        sw.Write(codigo_html)
        ' Closing the writer flushes the page to disk before the browser loads it.
        sw.Close()
        fich.Close()

        wbImagenes.Navigate(ruta_archivo)
        wbImagenes.Visible = True

    End Sub

#End Region

#Region "Menu Opciones"

    ''' <summary>
    ''' The menu item runs the same path as the button by clicking it in code.
    ''' </summary>
    Private Sub mnuOpcionesBaseEnviar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesBaseEnviar.Click
        btInsertar1.PerformClick()
    End Sub

    ''' <summary>
    ''' The menu item runs the same path as the second insert button.
    ''' </summary>
    Private Sub mnuOpcionesBaseEnviarDP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesBaseEnviarDP.Click
        btInsertar2.PerformClick()
    End Sub

    Private Sub mnuOpcionesBaseEnviarAdjuntos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesBaseEnviarAdjuntos.Click
        ' Opens the attachment-sending form.
        frmEnviarAA.Show()
    End Sub

    Private Sub mnuOpcionesBaseAbrirCarpeta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesBaseAbrirCarpeta.Click
        Dim id_concepto As Long
        ' The selected price node's Tag holds the catalogue concept id. Missing concepts and
        ' concepts without attachments end here silently.
        id_concepto = tvPrecios.SelectedNode.Tag
        If Not db_pmt.ExisteConcepto(id_concepto) Then
            Exit Sub
        End If
        Dim c As clsConcepto = db_pmt.Concepto(id_concepto)
        If Not c.tieneAdjuntos Then
            Exit Sub
        End If
        Dim cod As String
        cod = c.GetDataCodigo

        Dim carpeta As String
        ' The folder opened is rutaAdjuntos\id_concepto, and EjecutarArchivo receives it.
        carpeta = db_pmt.rutaAdjuntos & "\" & id_concepto
        EjecutarArchivo(carpeta)
    End Sub

#End Region

#Region "Buscar Texto"

    ''' <summary>
    ''' Runs the search and then fits the layout. No results hide the search tree and make tvPrecios
    ''' fill the form minus 55 pixels. With results, the first child of the first node is selected
    ''' (or the first node if it has none), and the view jumps there. Any error is logged with this
    ''' method's name and reported to the user.
    ''' </summary>
    Private Sub btBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBuscar.Click
        Try
            BuscarTextoBase()

            If total_conceptos = 0 Then
                tvBusqueda.Visible = False
                btCerrarBusqueda.Visible = False

                'Cambiar el tamaño y la posición de tvPrecios
                tvPrecios.Height = Me.Height - 55

                Me.ColocarCapas()
            Else
                tvBusqueda.Visible = True
                btCerrarBusqueda.Visible = True

                Me.WindowState = FormWindowState.Minimized
                Me.WindowState = FormWindowState.Normal
                ColocarGrids()
                ' An empty result tree stops here, before any node is selected.
                If tvBusqueda.Nodes.Count = 0 Then Exit Sub

                If tvBusqueda.Nodes(0).Nodes.Count > 0 Then
                    tvBusqueda.SelectedNode = tvBusqueda.Nodes(0).Nodes(0)
                Else
                    tvBusqueda.SelectedNode = tvBusqueda.Nodes(0)
                End If
                GoTo_Nodo(tvBusqueda.SelectedNode)

                Me.ColocarCapas()

                tvBusqueda.Focus()
            End If
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
            AddLog("frmViewBase.btBuscar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación." & _
                            " Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub btAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAnterior.Click
        Try
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()

            Dim nodo As String
            Dim c As clsConcepto
            Dim indice As Integer

            btSiguiente.Enabled = True
            ' capitulos and rutas_nodos are cleared before AñadirConcepto refills the tree for the
            ' new page.
            capitulos = ""
            rutas_nodos = ""

            tvBusqueda.Nodes.Clear()
            tvBusqueda.Enabled = False
            pagina_actual = pagina_actual - 1

            ' Reaching page 1 disables Previous. Next is enabled again because a later page now
            ' exists.
            If pagina_actual = 1 Then
                btAnterior.Enabled = False
            End If
            tslPagina.Text = "Página " & pagina_actual & _
                             " de " & numero_paginas

            ' Pages before the last are always full, so the loop takes ten indices: page 2 reads
            ' nodes 10 to 19 of tvConceptos.
            For indice = (pagina_actual - 1) * 10 To (pagina_actual * 10) - 1
                nodo = tvConceptos.Nodes.Item(indice).Text
                c = db_pmt.Concepto(nodo)
                Me.AñadirConcepto(c)
            Next

            tvBusqueda.ExpandAll()
            ' The tree is sorted after it is expanded, and it is only enabled once it has been
            ' rebuilt.
            tvBusqueda.Sort()
            tvBusqueda.Enabled = True

            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()

        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
            ' Errors reset the cursor and progress bar, log with the method name, and show a
            ' generic message.
            AddLog("frmViewBase.btAnterior_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación." & _
                            " Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub btSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSiguiente.Click
        Try
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()

            Dim nodo As String
            Dim c As clsConcepto
            Dim indice As Integer

            btAnterior.Enabled = True
            capitulos = ""
            rutas_nodos = ""

            tvBusqueda.Nodes.Clear()
            tvBusqueda.Enabled = False
            pagina_actual = pagina_actual + 1

            ' Reaching numero_paginas disables Next.
            If pagina_actual = numero_paginas Then
                btSiguiente.Enabled = False
            End If
            tslPagina.Text = "Página " & pagina_actual & _
                             " de " & numero_paginas

            ' The last page may be short, so the loop stops at total_conceptos - 1 and also at the
            ' page end. With 23 concepts, page 3 reads indices 20 to 22.
            For indice = (pagina_actual - 1) * 10 To total_conceptos - 1
                If indice >= pagina_actual * 10 Then
                    Exit For
                End If
                nodo = tvConceptos.Nodes.Item(indice).Text
                c = db_pmt.Concepto(nodo)
                Me.AñadirConcepto(c)
            Next

            tvBusqueda.ExpandAll()
            tvBusqueda.Sort()
            tvBusqueda.Enabled = True

            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
            ' Errors reset the cursor and progress bar, log with the method name, and show a
            ' generic message.
            AddLog("frmViewBase.btSiguiente_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación." & _
                            " Consulte al servicio técnico.")
        End Try
    End Sub

#End Region

End Class
