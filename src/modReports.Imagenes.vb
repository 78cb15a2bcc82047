' Builds the HTML for a picture listing of a chapter's children, one table per chapter level, by
' walking the chapter's decomposition in order and recursing into children that are themselves
' chapters. For each child that qualifies, its attachments are read from the Adjuntos table
' through the shared OleDb connection of pmt, and every picture file among them becomes a cell
' laid out in one to four columns according to formato_imagenes. Module-level settings
' (tipo_seleccion, formato_imagenes, con_codigo, con_textocorto, con_textolargo, con_titulo,
' titulo) shape the output and must be set before the call. The progress bar and status text on
' frmMain are updated as children are visited. With Option Strict Off, values read from data rows
' are converted implicitly to String and Long.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Partial Module modReports

#Region " Conceptos con imágenes "
    ''' <summary>
    ''' Recursively builds one HTML table with the pictures attached to the children of
    ''' capitulo_hijo. Sub-chapters are descended into through the same function. sub_id and id are
    ''' shared counters that advance for every child, across the whole recursion. Returns "" when
    ''' neither this level nor any sub-chapter emitted a picture.
    ''' </summary>
    Private Function Listado_Imagenes_Capitulo(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, ByVal prof As Integer, ByRef id As Long, ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer) As String
        Dim c_hijo As clsConcepto
        Dim des As clsDescomposicion
        Dim partida_padre As clsPartida
        Dim dvHijos As DataView
        Dim encontrado As Boolean
        Dim codigo_hijo As String
        Dim tipo_archivo As String
        Dim ext_imagen As String
        Dim texto_imagen As String
        Dim url_imagen As String
        Dim pos_padre As Long
        Dim id_hijo As Long
        Dim pos As Integer
        Dim n_imagenes As Long
        Dim cam_img As String
        Dim i As Integer
        Dim s As String
        Dim num_img As Integer = 0
        Dim con_anidados As Boolean = False

        ' The function name serves as the string accumulator; every fragment below is appended to
        ' it, and the final check may still throw it away.
        Listado_Imagenes_Capitulo = ""

        ' At first c_hijo holds the chapter being listed, and only its decomposition is kept.
        ' Inside the loop, c_hijo is reassigned to each child in turn.
        c_hijo = pmt.Concepto(capitulo_hijo)

        des = c_hijo.Descomposicion

        Dim prog_prof As Integer
        Dim num_hijos As Integer = des.numeroHijos

        ' This level owns the progress range from inicio_progreso to fin_progreso, and that range
        ' is split evenly among the children.
        prog_prof = fin_progreso - inicio_progreso

        Dim avance As Decimal
        Dim prog_act As Integer
        Dim prog_ult As Integer

        ' With no children, avance keeps its default of zero and the loop below does not run.
        ' Example: a range of 10 to 50 with 4 children gives avance 10, so child 2 reports 10 +
        ' Floor(2 * 10) = 30.
        If num_hijos > 0 Then avance = CDec(prog_prof) / num_hijos

        Listado_Imagenes_Capitulo &= "<TABLE border=[']0[']>[=]"

        For i = 0 To num_hijos - 1

            prog_act = inicio_progreso + Floor(i * avance)

            frmMain.AsignarPorcentajeProgreso(prog_act)

            ' The decomposition row supplies the partida index. The partida's "hijo" value is the
            ' position of the child concept, and that position is also the key used for its
            ' attachments.
            id_hijo = des.data_view(i).Item("idx")
            partida_padre = pmt.Partida(id_hijo)

            encontrado = False

            pos_padre = partida_padre.GetDataLong("hijo")
            c_hijo = pmt.Concepto(pos_padre)

            codigo_hijo = c_hijo.GetDataCodigo

            texto_imagen = c_hijo.GetDataTextoCorto
            ' The status text shows which child is being processed, as chapter code, a dot, then
            ' child code.
            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo_hijo
            encontrado = False
            ' In selection mode, a child qualifies only when its row in the main grid is selected;
            ' that grid row is the partida position plus one. Otherwise, a child qualifies when
            ' the concept reports that it has pictures.
            If tipo_seleccion = "SELECCION_PARTIDAS" Then
                pos = partida_padre.GetDataPosicion + 1
                encontrado = frmGrid1.FlexGrid.Rows(pos).Selected
            Else
                encontrado = c_hijo.tieneImagenes
            End If
            If encontrado Then
                ' Ordering by posicion makes pictures appear in their stored order, and that order
                ' decides their column placement below.
                s = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & pos_padre & " ORDER BY [posicion]"
                Dim cmdConsulta As New OleDb.OleDbCommand(s, modVarTypes.pmt.cnn)
                Dim adtConsulta As New OleDb.OleDbDataAdapter(cmdConsulta)
                Dim dstConsulta As New DataSet
                adtConsulta.Fill(dstConsulta, "Adjuntos")
                dvHijos = New DataView(dstConsulta.Tables("Adjuntos"))
                For i2 = 0 To dvHijos.Count - 1
                    tipo_archivo = dvHijos.Item(i2).Item("nombre_archivo")
                    n_imagenes = dvHijos.Item(i2).Item("id_referencia")

                    If tipo_archivo.Contains(".") Then
                        ' The extension is everything from the last dot on, lowercased. For
                        ' example, "Plano.JPG" gives ".jpg". A name with no dot gets an empty
                        ' extension and is skipped by the filter below.
                        ext_imagen = tipo_archivo.ToLower.Substring(tipo_archivo.LastIndexOf("."))
                    Else
                        ext_imagen = ""
                    End If
                    ' Only these six extensions count as pictures. Other attachments produce no
                    ' output and do not advance num_img, so they leave no gap in the grid.
                    If ext_imagen = ".bmp" Or ext_imagen = ".pcx" Or ext_imagen = ".gif" Or ext_imagen = ".jpg" Or ext_imagen = ".png" Or ext_imagen = ".tif" Then
                        ' num_img counts pictures at this level only; nested chapters keep their
                        ' own count. Its value modulo the column count decides whether a picture
                        ' opens, continues or closes a row.
                        num_img += 1
                        titulo = dvHijos.Item(i2).Item("titulo")
                        ' An empty title falls back to the attachment's file name.
                        If titulo = "" Then titulo = tipo_archivo
                        cam_img = modVarTypes.pmt.rutaAdjuntos & "\" & n_imagenes & "\" & tipo_archivo
                        ' When the file is not under rutaAdjuntos\id_referencia\, the row's url
                        ' value is used instead. Any failure reading or converting that value
                        ' leaves the image source empty.
                        If Not (ExisteArchivo(cam_img)) Then
                            Try
                                url_imagen = dvHijos.Item(i2).Item("url")
                            Catch ex As Exception
                                url_imagen = ""
                            End Try
                        Else
                            ' For a file found on disk, the image source is a relative thumbnail
                            ' path. For example, reference 12 and file plano.png give
                            ' "12/plano.png.thumb.jpg".
                            url_imagen = n_imagenes & "/" & tipo_archivo & ".thumb.jpg"
                        End If

                        ' Format 1 puts one picture per row. A heading row comes first, then the
                        ' image, and the long text and title sit beside the image or the title
                        ' goes under it.
                        If formato_imagenes = 1 Then

                            Listado_Imagenes_Capitulo &= "<TR><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>"
                            Listado_Imagenes_Capitulo &= "<TD colspan=[']4['] style=[']font-family:tahoma;font-size:14px;font-weight:bold['] align=[']left[']>[=]"
                            ' The heading is the code, the short text, or both separated by
                            ' spaces. When both options are off, the heading cell is still
                            ' written, but empty.
                            If con_codigo Then
                                If con_textocorto Then
                                    texto_imagen = c_hijo.GetDataTextoCorto
                                    s = codigo_hijo & " &nbsp;&nbsp;&nbsp; " & texto_imagen
                                Else
                                    s = codigo_hijo
                                End If
                            Else
                                If con_textocorto Then
                                    texto_imagen = c_hijo.GetDataTextoCorto
                                    s = texto_imagen
                                Else
                                    s = ""
                                End If
                            End If
                            Listado_Imagenes_Capitulo &= s & "</TD></TR>[=]"
                            ' With long text, the title is shown in bold above the long text in a
                            ' wide cell next to the image. Without long text, the title goes under
                            ' the image and an empty spacer cell fills the row.
                            If con_textolargo Then
                                Dim texto_largo As String
                                texto_largo = c_hijo.GetDataTextoLargo
                                Listado_Imagenes_Capitulo &= "<TR valign=[']top[']><TD>&nbsp;&nbsp;</TD><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>[=]"
                                Listado_Imagenes_Capitulo &= "<TD width=[']300[']><IMG width=[']280['] src=[']" & url_imagen & "[']>"
                                Listado_Imagenes_Capitulo &= "</TD><TD>&nbsp;&nbsp;</TD><TD style=[']font-family:tahoma;font-size:14px;width:500px[']>[=]"
                                If con_titulo Then
                                    Listado_Imagenes_Capitulo &= "<B>" & titulo & "</B><BR>[=]"
                                End If
                                Listado_Imagenes_Capitulo &= texto_largo & "</TD></TR>[=]"
                            Else
                                Listado_Imagenes_Capitulo &= "<TR><TD>&nbsp;&nbsp;</TD><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>[=]"
                                Listado_Imagenes_Capitulo &= "<TD width=[']300[']>[=]"
                                Listado_Imagenes_Capitulo &= "<IMG width=[']280['] src=[']" & url_imagen & "[']>"
                                If con_titulo Then
                                    Listado_Imagenes_Capitulo &= "<BR><SPAN style=[']font-family:tahoma;font-size:14px;font-weight:bold['] width=[']290[']>" & titulo & "</SPAN>[=]"
                                End If
                                Listado_Imagenes_Capitulo &= "</TD><TD>&nbsp;&nbsp;</TD><TD width=[']300[']>[=]"
                                Listado_Imagenes_Capitulo &= "&nbsp;</TD></TR>[=]"
                            End If
                            ' Each picture in format 1 ends with its own blank spacer row, so the
                            ' final close below needs no extra row for this format.
                            Listado_Imagenes_Capitulo &= "<TR><TD colspan=[']4[']>&nbsp;</TD></TR>[=]"

                        ElseIf formato_imagenes = 2 Then

                            ' Format 2 places two pictures per row. An odd count opens a new row
                            ' with an indent cell, and an even count adds a second cell to the row
                            ' already open. Example: the 3rd picture (3 mod 2 = 1) starts a new
                            ' row.
                            If num_img Mod 2 = 1 Then
                                Listado_Imagenes_Capitulo &= "<TR valign=[']top['] ><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>[=]"
                                Listado_Imagenes_Capitulo &= "<TD width=[']300['] align=[']center[']>[=]"
                            Else
                                Listado_Imagenes_Capitulo &= "<TD width=[']300['] align=[']center[']>[=]"
                            End If
                            ' Each picture sits in its own nested table with stacked rows:
                            ' heading, image, title, then long text.
                            Listado_Imagenes_Capitulo &= "<TABLE border=[']0[']>[=]"
                            If con_codigo Then
                                If con_textocorto Then
                                    texto_imagen = c_hijo.GetDataTextoCorto
                                    s = codigo_hijo & " &nbsp;&nbsp;&nbsp; " & texto_imagen
                                Else
                                    s = codigo_hijo
                                End If
                                Listado_Imagenes_Capitulo &= "<TR><TD style=[']font-family:tahoma;font-size:12['] align=[']left[']>[=]"
                                Listado_Imagenes_Capitulo &= s & "</TD></TR>[=]"
                            Else
                                ' Unlike format 1, no heading row is written when both code and
                                ' short text are off.
                                If con_textocorto Then
                                    texto_imagen = c_hijo.GetDataTextoCorto
                                    s = texto_imagen
                                    Listado_Imagenes_Capitulo &= "<TR><TD align=[']left[']>[=]"
                                    Listado_Imagenes_Capitulo &= s & "</TD></TR>[=]"
                                End If
                            End If
                            Listado_Imagenes_Capitulo &= "<TR><TD width=[']300[']>[=]"
                            Listado_Imagenes_Capitulo &= "<IMG width=[']280['] src=[']" & url_imagen & "[']>"
                            Listado_Imagenes_Capitulo &= "</TD></TR>[=]"
                            If con_titulo Then
                                Listado_Imagenes_Capitulo &= "<TR><TD style=[']font-family:tahoma;font-size:12;font-weight:bold['] width=[']290[']>[=]"
                                Listado_Imagenes_Capitulo &= titulo & "</TD></TR>[=]"
                            End If
                            If con_textolargo Then
                                Dim texto_largo As String
                                texto_largo = c_hijo.GetDataTextoLargo
                                Listado_Imagenes_Capitulo &= "<TR><TD style=[']font-family:tahoma;font-size:12['] width=[']300[']>[=]"
                                Listado_Imagenes_Capitulo &= texto_largo & "</TD></TR>[=]"
                            End If
                            Listado_Imagenes_Capitulo &= "</TD></TR></TABLE>[=]"
                            ' An odd count leaves the row open with a spacer cell for the next
                            ' picture. An even count closes the row and adds a blank separator
                            ' row.
                            If num_img Mod 2 = 1 Then
                                Listado_Imagenes_Capitulo &= "</TD><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>[=]"
                            Else
                                Listado_Imagenes_Capitulo &= "</TD></TR>[=]"
                                Listado_Imagenes_Capitulo &= "<TR><TD colspan=[']4[']>&nbsp;</TD></TR>[=]"
                            End If
                        ElseIf formato_imagenes = 3 Then

                            ' Format 3 places three pictures per row. Counts with remainder 1 open
                            ' a row, remainders 1 and 2 leave it open, and a multiple of 3 closes
                            ' it. Example: the 5th picture has 5 mod 3 = 2, so it takes the middle
                            ' column.
                            If num_img Mod 3 = 1 Then
                                Listado_Imagenes_Capitulo &= "<TR valign=[']top[']><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>[=]"
                                Listado_Imagenes_Capitulo &= "<TD width=[']290['] align=[']center[']>[=]"
                            Else
                                Listado_Imagenes_Capitulo &= "<TD width=[']290['] align=[']center[']>[=]"
                            End If
                            Listado_Imagenes_Capitulo &= "<TABLE border=[']0[']>[=]"
                            If con_codigo Then
                                If con_textocorto Then
                                    texto_imagen = c_hijo.GetDataTextoCorto
                                    s = codigo_hijo & " &nbsp;&nbsp;&nbsp; " & texto_imagen
                                Else
                                    s = codigo_hijo
                                End If
                                Listado_Imagenes_Capitulo &= "<TR><TD style=[']font-family:tahoma;font-size:12['] align=[']left[']>[=]"
                                Listado_Imagenes_Capitulo &= s & "</TD></TR>[=]"
                            Else
                                If con_textocorto Then
                                    texto_imagen = c_hijo.GetDataTextoCorto
                                    s = texto_imagen
                                    Listado_Imagenes_Capitulo &= "<TR><TD align=[']left[']>[=]"
                                    Listado_Imagenes_Capitulo &= s & "</TD></TR>[=]"
                                End If
                            End If
                            Listado_Imagenes_Capitulo &= "<TR><TD width=[']290[']>[=]"
                            Listado_Imagenes_Capitulo &= "<IMG width=[']280['] src=[']" & url_imagen & "[']>"
                            Listado_Imagenes_Capitulo &= "</TD></TR>[=]"
                            If con_titulo Then
                                Listado_Imagenes_Capitulo &= "<TR><TD style=[']font-family:tahoma;font-size:12;font-weight:bold['] width=[']290[']>[=]"
                                Listado_Imagenes_Capitulo &= titulo & "</TD></TR>[=]"
                            End If
                            If con_textolargo Then
                                Dim texto_largo As String
                                texto_largo = c_hijo.GetDataTextoLargo
                                Listado_Imagenes_Capitulo &= "<TR><TD style=[']font-family:tahoma;font-size:12['] width=[']290[']>[=]"
                                Listado_Imagenes_Capitulo &= texto_largo & "</TD></TR>[=]"
                            End If
                            Listado_Imagenes_Capitulo &= "</TD></TR></TABLE>[=]"
                            If (num_img Mod 3 = 1) Or (num_img Mod 3 = 2) Then
                                Listado_Imagenes_Capitulo &= "</TD><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>[=]"
                            Else
                                Listado_Imagenes_Capitulo &= "</TD></TR>[=]"
                                Listado_Imagenes_Capitulo &= "<TR><TD colspan=[']6[']>&nbsp;</TD></TR>[=]"
                            End If
                        ElseIf formato_imagenes = 4 Then

                            ' Format 4 places four pictures per row with narrower cells. The first
                            ' cell of a row is 200 wide and the rest are 190, and images are drawn
                            ' 190 wide instead of 280.
                            If num_img Mod 4 = 1 Then
                                Listado_Imagenes_Capitulo &= "<TR valign=[']top[']><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>[=]"
                                Listado_Imagenes_Capitulo &= "<TD width=[']200['] align=[']center[']>[=]"
                            Else
                                Listado_Imagenes_Capitulo &= "<TD width=[']190['] align=[']center[']>[=]"
                            End If
                            Listado_Imagenes_Capitulo &= "<TABLE border=[']0[']>[=]"
                            If con_codigo Then
                                If con_textocorto Then
                                    texto_imagen = c_hijo.GetDataTextoCorto
                                    s = codigo_hijo & " &nbsp;&nbsp;&nbsp; " & texto_imagen
                                Else
                                    s = codigo_hijo
                                End If
                                Listado_Imagenes_Capitulo &= "<TR><TD style=[']font-family:tahoma;font-size:12['] align=[']left[']>[=]"
                                Listado_Imagenes_Capitulo &= s & "</TD></TR>[=]"
                            Else
                                If con_textocorto Then
                                    texto_imagen = c_hijo.GetDataTextoCorto
                                    s = texto_imagen
                                    Listado_Imagenes_Capitulo &= "<TR><TD align=[']left[']>[=]"
                                    Listado_Imagenes_Capitulo &= s & "</TD></TR>[=]"
                                End If
                            End If
                            Listado_Imagenes_Capitulo &= "<TR><TD width=[']200[']>[=]"
                            Listado_Imagenes_Capitulo &= "<IMG width=[']190['] src=[']" & url_imagen & "[']>"
                            Listado_Imagenes_Capitulo &= "</TD></TR>[=]"
                            If con_titulo Then
                                Listado_Imagenes_Capitulo &= "<TR><TD style=[']font-family:tahoma;font-size:12;font-weight:bold['] width=[']290[']>[=]"
                                Listado_Imagenes_Capitulo &= titulo & "</TD></TR>[=]"
                            End If
                            If con_textolargo Then
                                Dim texto_largo As String
                                texto_largo = c_hijo.GetDataTextoLargo
                                Listado_Imagenes_Capitulo &= "<TR><TD style=[']font-family:tahoma;font-size:12['] width=[']200[']>[=]"
                                Listado_Imagenes_Capitulo &= texto_largo & "</TD></TR>[=]"
                            End If
                            Listado_Imagenes_Capitulo &= "</TD></TR></TABLE>[=]"
                            ' Remainders 1 to 3 keep the row open for more pictures, and a
                            ' multiple of 4 closes it with a separator row.
                            If (num_img Mod 4 = 1) Or (num_img Mod 4 = 2) Or (num_img Mod 4 = 3) Then
                                Listado_Imagenes_Capitulo &= "</TD><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>[=]"
                            Else
                                Listado_Imagenes_Capitulo &= "</TD></TR>[=]"
                                Listado_Imagenes_Capitulo &= "<TR><TD colspan=[']6[']>&nbsp;</TD></TR>[=]"
                            End If
                        End If
                    End If

                Next
            End If

            ' sub_id is passed by reference, so this count of every visited child carries across
            ' all recursion levels back to the caller.
            sub_id += 1

            If c_hijo.esCapitulo Then
                ' A chapter child advances id once here and once more after the recursion.
                ' Together with whatever the nested call adds, id grows by at least 2 for each
                ' chapter child and by 1 for any other child.
                id += 1
                ' The nested call gets this child's slice of the progress range. Example: start 10
                ' and avance 10 at i = 2 gives a slice from 30 to 40.
                prog_ult = inicio_progreso + Floor((i + 1) * avance)

                ' The child's code becomes the chapter to list. capitulo_padre and pos_cap_padre
                ' are passed down unchanged, and prof grows by one per level.
                s = Listado_Imagenes_Capitulo(capitulo_padre, codigo_hijo, pos_cap_padre, sub_id, prof + 1, id, prog_act, prog_ult)
                ' A nested block is added only when it is not empty. It is preceded by a bold
                ' heading built from the child's code and the short text read for that child.
                If Not (s = "") Then
                    Listado_Imagenes_Capitulo &= "<FONT style=[']font-family:tahoma;font-size:14;font-weight:bold[']>[=]"
                    Listado_Imagenes_Capitulo &= codigo_hijo & " " & texto_imagen & "</FONT><BR><BR>[=]"
                    Listado_Imagenes_Capitulo &= s
                    ' This records that nested content was emitted, so the final check keeps the
                    ' table even when this level has no pictures of its own.
                    con_anidados = True
                End If

            End If

            id += 1

        Next

        ' When the picture count is not a multiple of the column count, the last row is still
        ' open, so it is closed and a spacer row is added before the table ends. Example: format 3
        ' with 4 pictures gives 4 mod 3 = 1, so the row is closed here. Format 1, or a count of
        ' zero, always takes the plain close.
        If Not ((num_img Mod formato_imagenes) = 0) Then
            Listado_Imagenes_Capitulo &= "</TR><TR><TD>&nbsp;</TD></TR></TABLE>[=]"
        Else
            Listado_Imagenes_Capitulo &= "</TABLE>[=]"
        End If

        ' Pictures at this level and nested blocks appended above both count. A chapter whose
        ' pictures are all in sub-chapters keeps those nested blocks.
        If num_img = 0 AndAlso Not con_anidados Then Return ""

        ' This returns the table with this level's pictures and any nested chapter blocks.
        Return Listado_Imagenes_Capitulo

    End Function


#End Region

End Module
