''' <summary>
''' Collects a surface area and up to ten numeric answers for an automatic estimate, then hands over
''' to frmQualitiesAuto. On load it reads OtrosDatos.xml for the surface question texts and
''' Preguntas.xml for the question list, either from pmt.rutaDirectorio in developer mode or from a
''' server folder chosen by codigo_indice, base_tipo and codigo_opciones. Each question becomes a
''' button in tsPreguntas paired by index with a hidden ToolStripTextBox in tsRespuestas, and the
''' user types into the fixed boxes tbRespuesta0 to tbRespuesta9 laid beside them. On Siguiente the
''' typed values are copied into the hidden boxes, checked, stored in the shared respuestas array
''' and written into opciones_auto through SetValueXML. Load calls DesactivarEntorno and FormClosed
''' calls ActivarEntorno, so the environment is restored only when the form is closed, not when it
''' is hidden.
''' </summary>
Public Class frmDetailsAuto

    Private Sub frmDetailsAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' One font shared by every generated question button and answer box.
        Dim font8n As New Font("Tahoma", 8, FontStyle.Regular)
        ' Ten flags, indexes 0 to 9, one per fixed tbRespuesta box; set per question in the loop
        ' below and read when the boxes are positioned.
        Dim multilineas(9) As Boolean
        Dim i As Integer

        ' Kept hidden while the files load and the layout is built; Me.Show at the end reveals the
        ' finished form.
        Me.Visible = False
        Me.MdiParent = frmMain
        ' Paired with ActivarEntorno in FormClosed.
        Call DesactivarEntorno()
        frmMain.Cursor = Cursors.WaitCursor

        Dim ruta As String
        Dim datastream As System.IO.Stream
        Dim view As DataView

        Try
            ' Developer mode disables going back, preloads opciones_auto with a fixed option
            ' summary for known keys and reads both files from the local directory instead of the
            ' server.
            If version_desarrolladores Then
                btAnterior.Enabled = False
                ' Reset first, so a key that matches no case leaves opciones_auto empty, and any
                ' earlier test chapter is forgotten until btProbar sets it again.
                opciones_auto = ""
                codigo_capitulo_pruebas = ""
                ' The key joins base_tipo and codigo_opciones with a hyphen, e.g. base_tipo "N01"
                ' and codigo_opciones "1A2A3A4B5B" give "N01-1A2A3A4B5B", which selects the farm
                ' building summary.
                Select Case base_tipo & "-" & codigo_opciones
                    Case "U01-1A2B3B4D5A6E7B"
                        opciones_auto = "<OPCIONES><OPCION 0>Vivienda unifamiliar ( 1 vivienda unifamiliar ) </OPCION 0><OPCION 1>Tipología : Aislada</OPCION 1><OPCION 2>Nº de plantas : 2 plantas sin sotano</OPCION 2><OPCION 3>Planta baja (PB). Usos : PB Vivienda + (Garaje/almacén en edificio hasta 40 M2)</OPCION 3><OPCION 4>Tamaño de la construcción : Grande 1. Entre 350 y 550 M2</OPCION 4><OPCION 5>Tipo de cimentación : Cimentación superficial</OPCION 5><OPCION 6>Tipo de estructura : Estructura mixta: muros de carga + EH</OPCION 6><OPCION 7>Economía del sistema constructivo proyectado : Normales (económicamente normal)</OPCION 7></OPCIONES>"
                    Case "U01-1C2B3C4C5A6F7A"
                        opciones_auto = "<OPCIONES><OPCION 0>Vivienda unifamiliar ( 1 vivienda unifamiliar ) </OPCION 0><OPCION 1>Tipología : Con 2 medianeras</OPCION 1><OPCION 2>Nº de plantas : 2 plantas sin sótano</OPCION 2><OPCION 3>Planta baja (PB). Usos : PB Vivienda + (Garaje o Local) (1) de 26 a 50 M2</OPCION 3><OPCION 4>Tamaño de la construcción : Mediana 2. Entre 151 y 240 M2</OPCION 4><OPCION 5>Tipo de cimentación : Cimentación superficial</OPCION 5><OPCION 6>Tipo de estructura : Estructura mixta: muros de carga + EM</OPCION 6><OPCION 7>Economía del sistema constructivo proyectado : Sencillos (económicamente barato)</OPCION 7></OPCIONES>"
                    Case "U05-1A2A3A4C5A6A7C"
                        opciones_auto = "<OPCIONES><OPCION 0>Vivienda unifamiliar ( Grupo 11 / 25  viviendas unifamiliares adosadas ) </OPCION 0><OPCION 1>Tipología : En 1 hilera</OPCION 1><OPCION 2>Nº de plantas : 2 Plantas sin sótano</OPCION 2><OPCION 3>Planta baja (PB). Usos : PB Vivienda</OPCION 3><OPCION 4>Tamaño de la construcción : Mediana 2. Entre 130 y 150 M2</OPCION 4><OPCION 5>Tipo de Cimentación : Cimentación superficial</OPCION 5><OPCION 6>Tipo de Estructura : E. Muros de carga</OPCION 6><OPCION 7>Calidad en las terminaciones : Vivienda libre calidad normal</OPCION 7></OPCIONES>"
                    Case "U05-1A2D3A4E5A6B7C"
                        opciones_auto = "<OPCIONES><OPCION 0>Vivienda unifamiliar ( Grupo 11 / 25  viviendas unifamiliares adosadas ) </OPCION 0><OPCION 1>Tipología : En 1 hilera</OPCION 1><OPCION 2>Nº de plantas : 2 Plantas con sótano + buhardilla</OPCION 2><OPCION 3>Planta Baja (PB). Usos : PB Vivienda</OPCION 3><OPCION 4>Tamaño de la construcción : Grande 1. Entre 200 y 300 M2</OPCION 4><OPCION 5>Tipo de Cimentación : Cimentación superficial</OPCION 5><OPCION 6>Tipo de Estructura : Estructura de hormigón (EH)</OPCION 6><OPCION 7>Calidad en las terminaciones : Vivienda libre calidad normal</OPCION 7></OPCIONES>"
                    Case "B04-1B2C3J4E5F6A7B8A9B"
                        opciones_auto = "<OPCIONES><OPCION 0>Bloques de viviendas ( Bloque/s de 21 a 50 viviendas ) </OPCION 0><OPCION 1>Tipología : Bloque/s exento/s 2 ó 3 crujías</OPCION 1><OPCION 2>Nº de plantas (sin EBC) : 4 plantas</OPCION 2><OPCION 3>Planta baja (PB). Ocupación y usos : PB Vivienda 50% + Portal/es + Local/es</OPCION 3><OPCION 4>Espacio Bajo Cubierta (EBC). Ocupación y usos : EBC Local diáfano 100% sin uso específico</OPCION 4><OPCION 5>Planta Sótano (PS). Existencia y usos : PS Garaje: = 1 plaza/vivienda + Local > 11% y < 25%</OPCION 5><OPCION 6>Tamaño de las viviendas (útil) : Viviendas 75% a 100% entre 80 y 105 M2 útiles</OPCION 6><OPCION 7>Tipo de cimentación : Cimentación profunda 1 (entre 1 y 2 m.)</OPCION 7><OPCION 8>Tipo de estructura : Estructura de hormigón EH (1)</OPCION 8><OPCION 9>Diseño del proyecto (influencia en el coste) : Normales (económicamente normal)</OPCION 9></OPCIONES>"
                    Case "N01-1A2A3A4B5B"
                        opciones_auto = "<OPCIONES><OPCION 0>Naves ( Agrícola ) </OPCION 0><OPCION 1>Uso : Almacén cerrado</OPCION 1><OPCION 2>Tipo de Cimentación : Cimentación superficial</OPCION 2><OPCION 3>Estructura : Hormigón</OPCION 3><OPCION 4>Distancia entre ejes estructura : 5 metros</OPCION 4><OPCION 5>Tamaño de la construcción : Entre 500 y 1.000 m2</OPCION 5></OPCIONES>"
                    Case "N03-1B2A3B4B5B6C7A8B"
                        opciones_auto = "<OPCIONES><OPCION 0>Naves ( Industrial ) </OPCION 0><OPCION 1>Tipología : Nave con oficinas dentro del edificio</OPCION 1><OPCION 2>Tipo de Cimentación : Cimentación superficial</OPCION 2><OPCION 3>Estructura : Metálica</OPCION 3><OPCION 4>Distancia entre ejes estructura : 5 metros</OPCION 4><OPCION 5>Superficie de la Nave : Entre 500 y 1.000 m2</OPCION 5><OPCION 6>Superficie de las oficinas : Entre 500 y 1000 m2</OPCION 6><OPCION 7>Plantas (nave) : 1 planta sin sótano</OPCION 7><OPCION 8>Plantas (oficinas) : 2 plantas</OPCION 8></OPCIONES>"
                    Case "N03-1B2A3A4B5B6C7A8B"
                        opciones_auto = "<OPCIONES><OPCION 0>Naves ( Industrial ) </OPCION 0><OPCION 1>Tipología : Nave con oficinas dentro del edificio</OPCION 1><OPCION 2>Tipo de Cimentación : Cimentación superficial</OPCION 2><OPCION 3>Estructura : Hormigón</OPCION 3><OPCION 4>Distancia entre ejes estructura : 5 metros</OPCION 4><OPCION 5>Superficie de la Nave : Entre 500 y 1.000 m2</OPCION 5><OPCION 6>Superficie de las oficinas : Entre 500 y 1000 m2</OPCION 6><OPCION 7>Plantas (nave) : 1 planta sin sótano</OPCION 7><OPCION 8>Plantas (oficinas) : 2 plantas</OPCION 8></OPCIONES>"
                    Case "R05-1A2A3B4B5B6A7B8B9C"
                        opciones_auto = "<OPCIONES><OPCION 0>Urbanizaciones ( Polígonos industriales ) </OPCION 0><OPCION 1>Tipo de polígono : Hasta 25.000 m2</OPCION 1><OPCION 2>Tamaño de las parcelas : De 250 a 500 m2</OPCION 2><OPCION 3>Anchura de las calles : 16 metros</OPCION 3><OPCION 4>Acceso : Directo a carretera/calle con obras de entronque</OPCION 4><OPCION 5>Desvíos de instalaciones : Inexistentes</OPCION 5><OPCION 6>Acometida eléctrica : Enterrada desde poste o C.T. de la compañía</OPCION 6><OPCION 7>Cruce de carretera : Existente con cruce con topo</OPCION 7><OPCION 8>Abastecimiento de agua (acometida) : Directa a red general distancia D > 500 M.</OPCION 8><OPCION 9>Saneamiento (acometida) : Distancia > 500 m.</OPCION 9></OPCIONES>"
                End Select

                ruta = pmt.rutaDirectorio & "\" & "OtrosDatos.xml"
            Else
                ' Each combination of index, base type and option code has its own folder on the
                ' server, so the questions shown depend on the options chosen earlier.
                ruta = "http://www.presupuestos-obra.example/v9/2017/" & codigo_indice & "/" & base_tipo & "/" & codigo_opciones & "/OtrosDatos.xml"
            End If
            Dim request As System.Net.WebRequest = _
                System.Net.WebRequest.Create(ruta)
            Dim datasetPreguntasSuperficie As New DataSet
            ' The Using block disposes the response only after ReadXml has read the whole stream
            ' into the data set.
            Using response As System.Net.WebResponse = request.GetResponse
                datastream = response.GetResponseStream
                datasetPreguntasSuperficie.ReadXml(datastream)
            End Using
            ' Each surface text is found by filtering OtrosDatos on its campo value and taking the
            ' first row; if a field is absent, Item(0) throws and the Catch below ends the load.
            view = New DataView(datasetPreguntasSuperficie.Tables("OtrosDatos"), "[campo]='sup_title'", "", DataViewRowState.Added)
            gbSuperfice.Text = view.Item(0).Item("valor").ToString
            view = New DataView(datasetPreguntasSuperficie.Tables("OtrosDatos"), "[campo]='sup_text'", "", DataViewRowState.Added)
            ' The "<CR>" markers in the stored text become real line breaks, e.g. "a<CR>b" shows
            ' on two lines.
            tbTextoSuperficie.Text = view.Item(0).Item("valor").ToString.Replace("<CR>", vbCrLf)
            view = New DataView(datasetPreguntasSuperficie.Tables("OtrosDatos"), "[campo]='sup_uds'", "", DataViewRowState.Added)
            txtUnidadesSuperficie.Text = view.Item(0).Item("valor").ToString
            view = New DataView(datasetPreguntasSuperficie.Tables("OtrosDatos"), "[campo]='sup_question'", "", DataViewRowState.Added)
            txtPreguntaSuperficie.Text = view.Item(0).Item("valor").ToString
            view = New DataView(datasetPreguntasSuperficie.Tables("OtrosDatos"), "[campo]='sup_explain'", "", DataViewRowState.Added)
            txtResumenSuperficie.Text = view.Item(0).Item("valor").ToString

            If version_desarrolladores Then
                ruta = pmt.rutaDirectorio & "\" & "Preguntas.xml"
            Else
                ruta = "http://www.presupuestos-obra.example/v9/2017/" & codigo_indice & "/" & base_tipo & "/" & codigo_opciones & "/Preguntas.xml"
            End If
            Dim request2 As System.Net.WebRequest = _
                System.Net.WebRequest.Create(ruta)
            ' This stream is left open past the Try so it can be read below, where the Finally
            ' closes it.
            Dim response2 As System.Net.WebResponse = request2.GetResponse
            datastream = response2.GetResponseStream
        Catch ex As Exception
            ' Any failure while fetching either file or reading the surface fields lands here: the
            ' form is closed, the cursor restored, the error logged and shown, and Exit Sub skips
            ' the rest of the load.
            Me.Close()
            frmMain.Cursor = Cursors.Default
            AddLog("frmQualitiesAuto.Load: " & ex.Message)
            MessageBox.Show("Error de conexión con el servidor (Preguntas.xml)")
            Exit Sub

        End Try

        Dim datasetPreguntas As New DataSet
        Try
            ' The Finally closes the stream whether or not ReadXml succeeds.
            datasetPreguntas.ReadXml(datastream)
        Finally
            datastream.Close()
        End Try
        ' Questions are sorted by codigo; this order fixes index i, which pairs button i, hidden
        ' box i, tbRespuesta i and respuestas(i + 1).
        view = New DataView(datasetPreguntas.Tables("Preguntas"), "", "codigo", DataViewRowState.Added)
        ' Both strips start empty so that item i in each strip belongs to question i.
        tsPreguntas.Items.Clear()
        tsRespuestas.Items.Clear()
        For i = 0 To view.Count - 1
            Dim btn As ToolStripButton
            Dim tb As ToolStripTextBox

            btn = New ToolStripButton
            ' A "|" in the question text is a line break, e.g. "Superficie|útil" shows on two
            ' lines.
            btn.Text = view.Item(i).Item("texto").ToString.Replace("|", vbCrLf)
            btn.Font = font8n
            ' Button and answer box carry the same codigo, so either can be traced back to its
            ' question.
            btn.Tag = view.Item(i).Item("codigo")
            btn.TextAlign = ContentAlignment.MiddleLeft
            btn.DisplayStyle = ToolStripItemDisplayStyle.Text
            btn.AutoSize = False
            btn.Width = 270

            tb = New ToolStripTextBox
            tb.Font = font8n
            tb.Tag = view.Item(i).Item("codigo")
            tb.TextBoxTextAlign = HorizontalAlignment.Right
            tb.BorderStyle = BorderStyle.FixedSingle
            tb.AutoSize = False
            tb.Width = 60

            ' A two-line question gets taller items, 32 and 35 pixels instead of 27 and 30, and
            ' its flag makes the matching tbRespuesta box taller too.
            If btn.Text.Contains(vbCrLf) Then
                btn.Height = 32
                tb.Height = 35
                multilineas(i) = True
            Else
                btn.Height = 27
                tb.Height = 30
                multilineas(i) = False
            End If

            tsPreguntas.Items.Add(btn)
            tsRespuestas.Items.Add(tb)

            ' The strip box only stores the value; the user types into the tbRespuesta box placed
            ' over this column, and btSiguiente copies it across.
            tsRespuestas.Items(i).Visible = False

        Next

        ' Shared count used for box visibility, developer defaults, the copy in btSiguiente and
        ' the size of respuestas.
        total_preguntas = view.Count

        Dim posx As Integer
        Dim posy As Integer

        ' Boxes are stacked from y = 21, each 5 pixels below the bottom of the one before; a box
        ' for a two-line question is made 30 high before the next position is worked out, e.g. box
        ' 0 at 30 high puts box 1 at 21 + 30 + 5 = 56.
        posx = tsRespuestas.Location.X + 5
        posy = 21
        tbRespuesta0.Location = New Point(posx, posy)
        If multilineas(0) Then tbRespuesta0.Height = 30
        posy = posy + tbRespuesta0.Height + 5

        tbRespuesta1.Location = New Point(posx, posy)
        If multilineas(1) Then tbRespuesta1.Height = 30
        posy = posy + tbRespuesta1.Height + 5

        tbRespuesta2.Location = New Point(posx, posy)
        If multilineas(2) Then tbRespuesta2.Height = 30
        posy = posy + tbRespuesta2.Height + 5

        tbRespuesta3.Location = New Point(posx, posy)
        If multilineas(3) Then tbRespuesta3.Height = 30
        posy = posy + tbRespuesta3.Height + 5

        tbRespuesta4.Location = New Point(posx, posy)
        If multilineas(4) Then tbRespuesta4.Height = 30
        posy = posy + tbRespuesta4.Height + 5

        tbRespuesta5.Location = New Point(posx, posy)
        If multilineas(5) Then tbRespuesta5.Height = 30
        posy = posy + tbRespuesta5.Height + 5

        tbRespuesta6.Location = New Point(posx, posy)
        If multilineas(6) Then tbRespuesta6.Height = 30
        posy = posy + tbRespuesta6.Height + 5

        tbRespuesta7.Location = New Point(posx, posy)
        If multilineas(7) Then tbRespuesta7.Height = 30
        posy = posy + tbRespuesta7.Height + 5

        tbRespuesta8.Location = New Point(posx, posy)
        If multilineas(8) Then tbRespuesta8.Height = 30
        posy = posy + tbRespuesta8.Height + 5

        tbRespuesta9.Location = New Point(posx, posy)
        If multilineas(9) Then tbRespuesta9.Height = 30


        ' Only the first total_preguntas boxes are shown, e.g. six questions show boxes 0 to 5.
        tbRespuesta0.Visible = total_preguntas > 0
        tbRespuesta1.Visible = total_preguntas > 1
        tbRespuesta2.Visible = total_preguntas > 2
        tbRespuesta3.Visible = total_preguntas > 3
        tbRespuesta4.Visible = total_preguntas > 4
        tbRespuesta5.Visible = total_preguntas > 5
        tbRespuesta6.Visible = total_preguntas > 6
        tbRespuesta7.Visible = total_preguntas > 7
        tbRespuesta8.Visible = total_preguntas > 8
        tbRespuesta9.Visible = total_preguntas > 9

        tbSuperficie.Text = ""
        tbSuperficie.Focus()

        ' Developer mode makes the form taller, lists the chapters of the budget for btProbar and
        ' fills surface 100 and every answer 1 so a test can run at once.
        If version_desarrolladores Then
            Me.Height = 400
            Dim desc As clsDescomposicion
            Dim pmtConcepto As clsConcepto
            Dim cod_capitulo As Long
            Dim codigo As String
            Dim textocorto As String

            ' The children of concept 0 are the chapters; each hijo value is a concept code,
            ' listed as "codigo textocorto" so that btProbar can split the code off at the first
            ' space.
            desc = pmt.Concepto(0).Descomposicion
            For i = 0 To desc.numeroHijos - 1
                cod_capitulo = desc.data_view.Item(i).Item("hijo")
                pmtConcepto = pmt.Concepto(cod_capitulo)
                codigo = pmtConcepto.GetDataCodigo
                textocorto = pmtConcepto.GetDataTextoCorto
                cbCapitulos.Items.Add(codigo & " " & textocorto)

            Next

            tbSuperficie.Text = "100"
            If total_preguntas > 0 Then tbRespuesta0.Text = "1"
            If total_preguntas > 1 Then tbRespuesta1.Text = "1"
            If total_preguntas > 2 Then tbRespuesta2.Text = "1"
            If total_preguntas > 3 Then tbRespuesta3.Text = "1"
            If total_preguntas > 4 Then tbRespuesta4.Text = "1"
            If total_preguntas > 5 Then tbRespuesta5.Text = "1"
            If total_preguntas > 6 Then tbRespuesta6.Text = "1"
            If total_preguntas > 7 Then tbRespuesta7.Text = "1"
            If total_preguntas > 8 Then tbRespuesta8.Text = "1"
            If total_preguntas > 9 Then tbRespuesta9.Text = "1"
        Else
            Me.Height = 354
        End If

        frmMain.Cursor = Cursors.Default
        ' Shown only once the layout is done; focus is set again because the earlier Focus call
        ' ran while the form was still hidden.
        Me.Show()
        tbSuperficie.Focus()

    End Sub

    ''' <summary>
    ''' Runs on every Close of this form, including Cancelar and Anterior, and undoes the
    ''' DesactivarEntorno done in Load.
    ''' </summary>
    Private Sub frmDetailsAuto_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call ActivarEntorno()

    End Sub

    ''' <summary>
    ''' Returns to frmOptionsAuto and replays the stored choices by clicking them again, so that
    ''' form rebuilds its own state through its usual click handlers.
    ''' </summary>
    Private Sub btAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAnterior.Click
        Me.Close()
        frmOptionsAuto.Show()
        frmMain.Cursor = Cursors.WaitCursor

        ' Each stored option from opciones(1) onward is searched by Tag, first in tsOpciones1 and
        ' then in tsOpciones2, and clicked in the order it was chosen; opciones(0) is not
        ' replayed.
        For i = 1 To total_opciones - 1
            Dim encontrado As Boolean = False
            Dim j As Integer = 0
            ' Linear search that stops at the first item whose Tag equals the option, leaving j on
            ' that item.
            While ((Not encontrado) And j < frmOptionsAuto.tsOpciones1.Items.Count)
                If CStr(frmOptionsAuto.tsOpciones1.Items(j).Tag) = opciones(i) Then
                    encontrado = True
                Else
                    j = j + 1
                End If
            End While
            If encontrado Then
                frmOptionsAuto.tsOpciones1.Items(j).PerformClick()
            Else
                j = 0
                While ((Not encontrado) And j < frmOptionsAuto.tsOpciones2.Items.Count)
                    If CStr(frmOptionsAuto.tsOpciones2.Items(j).Tag) = opciones(i) Then
                        encontrado = True
                    Else
                        j = j + 1
                    End If
                End While
                frmOptionsAuto.tsOpciones2.Items(j).PerformClick()

            End If
        Next

        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Checks the surface and the answers, stores them in respuestas and in opciones_auto, then
    ''' moves on to frmQualitiesAuto.
    ''' </summary>
    Private Sub btSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSiguiente.Click
        Dim i As Integer
        Dim texto As String

        ' The surface is the only required value; anything IsNumeric rejects, including an empty
        ' box, stops here.
        If Not (IsNumeric(tbSuperficie.Text)) Then
            MessageBox.Show("Debe introducir una superficie para continuar.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            tbSuperficie.Focus()
            Exit Sub
        End If

        ' Copies each visible box into its hidden strip box so that the checks and storage below
        ' work on the strip by index.
        If total_preguntas > 0 Then tsRespuestas.Items(0).Text = tbRespuesta0.Text
        If total_preguntas > 1 Then tsRespuestas.Items(1).Text = tbRespuesta1.Text
        If total_preguntas > 2 Then tsRespuestas.Items(2).Text = tbRespuesta2.Text
        If total_preguntas > 3 Then tsRespuestas.Items(3).Text = tbRespuesta3.Text
        If total_preguntas > 4 Then tsRespuestas.Items(4).Text = tbRespuesta4.Text
        If total_preguntas > 5 Then tsRespuestas.Items(5).Text = tbRespuesta5.Text
        If total_preguntas > 6 Then tsRespuestas.Items(6).Text = tbRespuesta6.Text
        If total_preguntas > 7 Then tsRespuestas.Items(7).Text = tbRespuesta7.Text
        If total_preguntas > 8 Then tsRespuestas.Items(8).Text = tbRespuesta8.Text
        If total_preguntas > 9 Then tsRespuestas.Items(9).Text = tbRespuesta9.Text

        ' An empty answer is allowed and later stored as "0"; only non-empty text that is not
        ' numeric is rejected, naming the question it belongs to.
        For i = 0 To tsRespuestas.Items.Count - 1

            If Not IsNumeric(tsRespuestas.Items(i).Text) Then
                If tsRespuestas.Items(i).Text <> "" Then
                    MessageBox.Show("Revise la siguiente respuesta: " & tsPreguntas.Items(i).Text, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

        Next

        ' Holds total_preguntas + 1 values: index 0 is the surface and index i is the answer to
        ' question i - 1, e.g. three questions give indexes 0 to 3.
        ReDim respuestas(total_preguntas)

        respuestas(0) = tbSuperficie.Text
        ' SetValueXML writes the surface into opciones_auto under the /SUPERFICIE/ path.
        Call SetValueXML(opciones_auto, "/SUPERFICIE/", tbSuperficie.Text)

        For i = 1 To tsRespuestas.Items.Count

            If tsRespuestas.Items(i - 1).Text = "" Then
                respuestas(i) = "0"
            Else
                respuestas(i) = tsRespuestas.Items(i - 1).Text
            End If

            ' Each answer is stored with its question text, e.g. question "Nº de plantas" answered
            ' "2" becomes "Nº de plantas: 2" under /RESPUESTAS/RESPUESTA 1/, with two-line
            ' questions flattened to one line.
            texto = tsPreguntas.Items(i - 1).Text & ": " & respuestas(i)
            texto = texto.Replace(vbCrLf, " ")
            Call SetValueXML(opciones_auto, "/RESPUESTAS/RESPUESTA " & i & "/", texto)
        Next


        ' Hide rather than Close keeps this instance and its typed values, and FormClosed does not
        ' run, so the environment stays disabled while frmQualitiesAuto is in use.
        Me.Hide()
        frmQualitiesAuto.Show()

    End Sub

    ''' <summary>
    ''' Closing runs FormClosed, which restores the environment.
    ''' </summary>
    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Focus that lands on the Anterior button is moved to the first answer box.
    ''' </summary>
    Private Sub btAnterior_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAnterior.GotFocus
        tbRespuesta0.Focus()
    End Sub

    ''' <summary>
    ''' Both "." and "," are turned into simbolo_decimal and a second separator is dropped, e.g.
    ''' typing "12,5" with simbolo_decimal "." gives "12.5" and a further "," is ignored; Enter is
    ''' swallowed and sent on as Tab to move to the next control.
    ''' </summary>
    Private Sub tbSuperficie_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbSuperficie.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbSuperficie.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub

    ''' <summary>
    ''' Same decimal separator and Enter rules as the surface box; the handlers for boxes 1 to 9
    ''' below repeat them, each checking its own box's text.
    ''' </summary>
    Private Sub tbRespuesta0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta0.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta0.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub
    Private Sub tbRespuesta1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta1.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta1.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub
    Private Sub tbRespuesta2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta2.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta2.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub
    Private Sub tbRespuesta3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta3.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta3.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub
    Private Sub tbRespuesta4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta4.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta4.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub
    Private Sub tbRespuesta5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta5.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta5.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub
    Private Sub tbRespuesta6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta6.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta6.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub
    Private Sub tbRespuesta7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta7.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta7.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub
    Private Sub tbRespuesta8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta8.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta8.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub
    Private Sub tbRespuesta9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRespuesta9.KeyPress

        If e.KeyChar = "." Or e.KeyChar = "," Then
            If Me.tbRespuesta9.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = simbolo_decimal
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            SendKeys.Send(vbTab)

        End If

    End Sub

    ''' <summary>
    ''' Developer test run: picks the chapter code from the combo and then goes through the normal
    ''' Siguiente checks and storage.
    ''' </summary>
    Private Sub btProbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btProbar.Click
        ' Empty combo text does nothing.
        If cbCapitulos.Text <> "" Then
            ' Text typed by hand without a space is taken whole as the chapter code.
            codigo_capitulo_pruebas = Me.cbCapitulos.Text.Split(" "c)(0)
            ' Runs the same handler as the Siguiente button, so the test uses the same validation,
            ' storage and move to frmQualitiesAuto.
            btSiguiente.PerformClick()
        End If

    End Sub
End Class
