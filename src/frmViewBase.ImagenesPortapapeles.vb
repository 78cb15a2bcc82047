#Region "Imports"
Imports System.Data.SqlClient
#End Region

Partial Public Class frmViewBase
    Inherits System.Windows.Forms.Form

#Region "Variables no públicas"

#End Region

#Region "Menu opciones Precio Producto"
    ''' <summary>
    ''' Shows the price form first and then has it load the price of the concept held in
    ''' id_concepto_seleccionado from db_pmt, so the form is already on screen when its data is
    ''' filled in.
    ''' </summary>
    Private Sub mnuOpcionosBaseAbrirPrecioP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesBaseAbrirPrecioP.Click
        frmPriceP.Show()
        frmPriceP.CargarPrecio(id_concepto_seleccionado, db_pmt)
    End Sub
#End Region

#Region "Cortar pegar copiar"

    ''' <summary>
    ''' Redimensiona dinamicamente los controles del formulario
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ColocarCapas()

        'Modificamos su tamaño
        pbAA.Visible = False
        ' Both pbAA pictures are hidden on every layout pass; no branch below makes them visible
        ' again.
        pbAA2.Visible = False

        ' Three layouts are chosen by size: wide and taller than 520 gives a fixed 240-high
        ' attachments box; wide and from 276 to 520 high makes the box grow with the form;
        ' anything else moves both boxes off screen. For example, at width 1200 the boxes sit at
        ' Left 895, and at height 400 the middle branch gives gbAdjuntos a height of 154.
        If Me.Width > 1010 And Me.Height > 520 Then
            gbImagen.Top = 2
            gbImagen.Left = Me.Width - 305
            pbAA.Visible = False
            gbAdjuntos.Top = 180
            gbAdjuntos.Height = 240
            gbAdjuntos.Left = Me.Width - 305
            flpBotones.Visible = True
        ElseIf Me.Width > 1010 And Me.Height > 275 Then
            gbImagen.Top = 2
            gbImagen.Left = Me.Width - 305
            gbAdjuntos.Top = 180
            gbAdjuntos.Height = Me.Height - 246
            gbAdjuntos.Left = Me.Width - 305
            flpBotones.Visible = True

        Else
            ' The boxes are not hidden here but moved to Left 3000, outside the visible area, so
            ' their Visible state stays as other code left it.
            gbImagen.Left = 3000
            gbAdjuntos.Left = 3000
            flpBotones.Visible = False

        End If

        tvAdjuntos.Top = 14
        ' The attachments tree is kept 18 pixels shorter than its group box, in whichever branch
        ' set that box's height above.
        tvAdjuntos.Height = gbAdjuntos.Height - 18

        ' The window's own control box appears only when the button panel is hidden, so the form
        ' always offers one set of window buttons.
        Me.ControlBox = Not flpBotones.Visible

        tvPrecios.Top = 0
        tvPrecios.Left = 0
        ' The Vista branch subtracts 8 more pixels from the width and 10 more from the heights
        ' below, to fit that system's wider window borders.
        If windows_vista Then
            tvPrecios.Width = Me.Width - 13

        Else
            tvPrecios.Width = Me.Width - 5


        End If

        tbBusqueda.Top = tsPrecios.Top + 4

        If tvBusqueda.Visible Then
            If windows_vista Then
                ' When the search tree is shown, the two trees split the height equally and the
                ' search tree starts where the price tree ends. With Height 600 outside Vista,
                ' (600 - 55) / 2 = 272.5 is converted to an Integer by banker's rounding, giving
                ' 272.
                tvPrecios.Height = (Me.Height - 65) / 2
                tvBusqueda.Top = tvPrecios.Height
                tvBusqueda.Height = (Me.Height - 65) / 2
            Else
                tvPrecios.Height = (Me.Height - 55) / 2
                tvBusqueda.Top = tvPrecios.Height
                tvBusqueda.Height = (Me.Height - 55) / 2

            End If
        Else
            If windows_vista Then
                tvPrecios.Height = Me.Height - 65

            Else
                tvPrecios.Height = Me.Height - 55


            End If
        End If


        ' The toolbar positions depend on tvPrecios.Width set above, so ColocarIconos has to run
        ' after the trees are sized.
        ColocarIconos()
    End Sub
    ''' <summary>
    ''' Redimensiona dinamicamente los controles del formulario
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ColocarIconos()
        'Redimensionamos el espacio entre el botón de búsqueda y el labelel textbox
        If numero_paginas > 1 Then
            ' With more than one page, the space left for the page label is also taken from the
            ' spacer. For example, Width 1200 and tslPagina 50 pixels wide give a spacer of 744
            ' and put the search box at Left 936.
            tslEspacio.Width = Me.Width - (400 + 6 + tslPagina.Width)
            tbBusqueda.Left = Me.Width - (208 + 6 + tslPagina.Width)

            'Colocamos el textbox
        Else
            If tvBusqueda.Visible Then
                tslEspacio.Width = Me.Width - 368
                tbBusqueda.Left = Me.Width - 176

            Else
                tslEspacio.Width = Me.Width - 338
                tbBusqueda.Left = Me.Width - 146
            End If
        End If

        If tsbPrecioP.Visible Then
            ' A visible price button takes another 24 pixels from the spacer, so the search box
            ' keeps its place.
            tslEspacio.Width -= 24
        End If

        tvBusqueda.Left = 0
        ' The search tree always copies the price tree's width, which ColocarCapas has just
        ' computed.
        tvBusqueda.Width = tvPrecios.Width

        If windows_vista Then
            flpBotones.Left = Me.Width - 60

        Else
            flpBotones.Left = Me.Width - 50

        End If
    End Sub


    Public Sub Cortar()
        ' Clipboard commands act only when the focused control is the search box, matched by its
        ' name; with any other control focused they do nothing.
        Select Case Me.ActiveControl.Name
            Case "tbBusqueda"
                tbBusqueda.Cut()
        End Select
    End Sub
    Public Sub Copiar()
        Select Case Me.ActiveControl.Name
            Case "tbBusqueda"
                tbBusqueda.Copy()
        End Select
    End Sub
    Public Sub Pegar()
        Select Case Me.ActiveControl.Name
            Case "tbBusqueda"
                tbBusqueda.Paste()
        End Select
    End Sub

#End Region

    Private Sub btImgSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImgSiguiente.Click
        Try
            Dim pos As Integer
            ' lbPosition holds "position / total", for example "3 / 7"; the text before the first
            ' space is the current 1-based position, and the arrays below are read with position -
            ' 1.
            pos = lbPosition.Text.Substring(0, lbPosition.Text.IndexOf(" "))
            pos += 1

            ' The title and label are updated before the image loads, so they show the new
            ' position even if loading then fails.
            gbImagen.Text = "Vista previa (" & nombre_imagenes(pos - 1) & ")"
            lbPosition.Text = pos & " / " & url_imagenes.Length

            Dim url As String
            url = url_imagenes(pos - 1)

            ' Local file URLs are loaded as they are; other addresses first try the ".thumb.jpg"
            ' copy next to the full image, which is saved beside the local path of that image.
            If url.StartsWith("file:///") Then
                CargarImagen(url_imagenes(pos - 1))
            Else
                Dim ruta_local As String = lista_imagenes(pos - 1) & ".thumb.jpg"
                'Si existe el archivo pequeño lo visualizamos; la dirección del grande se conserva para abrirlo
                Dim resultado As Boolean = DescargarArchivo(url & ".thumb.jpg", ruta_local)

                ' If the thumbnail cannot be downloaded, an empty URL hides the viewer and any
                ' other URL is loaded at full size.
                If resultado Then
                    'Cargamos el archivo pequeño
                    CargarImagen(ruta_local)

                    'Compruebo si la imagen es una url completa web
                ElseIf url = "" Then
                    wbImagenes.Visible = False
                Else
                    CargarImagen(url)
                End If
            End If

            btImgAnterior.Enabled = True
            ' Next stays enabled only while there are more images after this one; Previous is
            ' always enabled here because the position has just moved forward by one.
            btImgSiguiente.Enabled = (pos < url_imagenes.Length)
            tvPrecios.Focus()
        Catch ex As Exception
            ' Errors such as a label without a space or a position outside the arrays end up here
            ' and are only logged.
            AddLog("frmViewBase.btImgSiguiente_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub btImgAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImgAnterior.Click
        Try
            Dim pos As Integer
            pos = lbPosition.Text.Substring(0, lbPosition.Text.IndexOf(" "))
            ' Same steps as the Next handler with the position moved back by one; Previous is then
            ' enabled only while the position is above 1.
            pos -= 1

            gbImagen.Text = "Vista previa (" & nombre_imagenes(pos - 1) & ")"
            lbPosition.Text = pos & " / " & url_imagenes.Length

            Dim url As String
            url = url_imagenes(pos - 1)

            If url.StartsWith("file:///") Then
                CargarImagen(url_imagenes(pos - 1))

            Else
                Dim ruta_local As String = lista_imagenes(pos - 1) & ".thumb.jpg"
                'Si existe el archivo pequeño lo visualizamos; la dirección del grande se conserva para abrirlo
                Dim resultado As Boolean = DescargarArchivo(url & ".thumb.jpg", ruta_local)

                If resultado Then
                    'Cargamos el archivo pequeño
                    CargarImagen(ruta_local)

                    'Compruebo si la imagen es una url completa web
                ElseIf url = "" Then
                    wbImagenes.Visible = False
                Else
                    CargarImagen(url)
                End If
            End If


            btImgAnterior.Enabled = (pos > 1)
            btImgSiguiente.Enabled = True
            tvPrecios.Focus()
        Catch ex As Exception
            AddLog("frmViewBase.btImgAnterior_Click: " & ex.Message)
        End Try
    End Sub

#Region "Acciones Adjuntos"

    ''' <summary>
    ''' Clicking a node selects it, enables Adjuntar only while isOpen reports frmGrid1, and for
    ''' image nodes shows the image whose 1-based position is stored in the node's Tag.
    ''' </summary>
    Private Sub tvAdjuntos_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvAdjuntos.NodeMouseClick
        Try
            tvAdjuntos.SelectedNode = e.Node

            If isOpen("frmGrid1") Then
                mnuOpcionesAA_Adjuntar.Enabled = True
            Else
                mnuOpcionesAA_Adjuntar.Enabled = False
            End If

            ' Setting the selected icon to the normal icon keeps the node's picture the same when
            ' it is selected.
            e.Node.SelectedImageKey = e.Node.ImageKey

            If e.Node.ImageKey = "imagen.gif" Then
                gbImagen.Visible = True

                Dim pos As Integer

                pos = e.Node.Tag

                ' A Tag of zero or less means the image is not in the list; the code then falls
                ' through and hides the preview box.
                If pos > 0 Then
                    gbImagen.Text = "Vista previa (" & nombre_imagenes(pos - 1) & ")"
                    lbPosition.Text = pos & " / " & url_imagenes.Length

                    Dim url As String

                    url = url_imagenes(pos - 1)

                    If url.StartsWith("file:///") Then
                        CargarImagen(url_imagenes(pos - 1))


                    Else
                        Dim ruta_local As String = lista_imagenes(pos - 1) & ".thumb.jpg"
                        'Si existe el archivo pequeño lo visualizamos; la dirección del grande se conserva para abrirlo
                        Dim resultado As Boolean = DescargarArchivo(url & ".thumb.jpg", ruta_local)

                        If resultado Then
                            'Cargamos el archivo pequeño
                            CargarImagen(ruta_local)

                            'Compruebo si la imagen es una url completa web
                        ElseIf url = "" Then
                            wbImagenes.Visible = False
                        Else
                            CargarImagen(url)
                        End If
                    End If

                    btImgAnterior.Enabled = (pos > 1)
                    btImgSiguiente.Enabled = (pos < url_imagenes.Length)

                    CargarImagen(url)
                    tvAdjuntos.Focus()

                    ' Leaving here keeps the preview box visible; only paths that reach the line
                    ' below hide it.
                    Exit Sub
                End If

            End If

            gbImagen.Visible = False

        Catch ex As Exception
            AddLog("frmViewBase.tvAdjuntos_NodeMouseClick: " & ex.Message)
        End Try
    End Sub

    Private Sub tvAdjuntos_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvAdjuntos.NodeMouseDoubleClick
        Try
            ' The node's Index is used directly as the index into lista_adjuntos and url_adjuntos,
            ' so the tree's node order has to match the order of those arrays.
            Dim i As Integer = e.Node.Index

            Dim ruta_local As String = lista_adjuntos(i)

            ' A file already on disk is opened directly; otherwise it is downloaded first, and
            ' nothing opens when there is no URL or the download fails.
            If Not ExisteArchivo(ruta_local) Then
                Dim url As String = url_adjuntos(i)

                If Not ExisteArchivo(ruta_local) Then
                    If url = "" Then Exit Sub

                    If Not DescargarArchivo(url, ruta_local) Then
                        Exit Sub
                    End If
                End If

                ' After a download, a path without a dot is not opened; a file that was already on
                ' disk skips this check.
                If Not ruta_local.Contains(".") Then
                    Exit Sub
                End If
            End If

            EjecutarArchivo(ruta_local)
            tvAdjuntos.Focus()
        Catch ex As Exception
            AddLog("frmViewBase.tvAdjuntos_NodeMouseDoubleClick: " & ex.Message)
        End Try

    End Sub

#End Region

#Region "Btn Imagen"
    Private Sub btAbrirImagen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAbrirImagen.Click
        Try
            ' The 1-based position from the label is turned into a 0-based index, and the
            ' full-size image is opened, not the thumbnail.
            Dim pos As Integer = lbPosition.Text.Substring(0, lbPosition.Text.IndexOf(" "))
            pos -= 1

            Dim dir_imagen As String = url_imagenes(pos)
            Dim ruta_local As String = lista_imagenes(pos)

            If Not ExisteArchivo(ruta_local) Then

                ' Without a local copy and without a URL there is nothing to open, so the handler
                ' returns without any message.
                If dir_imagen = "" Then Exit Sub

                If Not DescargarArchivo(dir_imagen, ruta_local) Then
                    Exit Sub
                End If
            End If

            If Not ruta_local.Contains(".") Then
                Exit Sub
            End If

            Dim id_concepto As Long = tvPrecios.SelectedNode.Tag
            Dim concepto As clsConcepto = db_pmt.Concepto(id_concepto)
            Dim cod As String = concepto.GetDataCodigo
            EjecutarArchivo(ruta_local)

            tvPrecios.Focus()
        Catch ex As Exception
            AddLog("frmViewBase.btAbrirImagen_Click: " & ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Downloads url into ruta_destino and returns True only when the whole file was written. A
    ''' wait cursor is shown during the download and is restored to the default on every return
    ''' path.
    ''' </summary>
    Private Function DescargarArchivo(ByVal url As String, ByVal ruta_destino As String) As Boolean
        Try
            frmMain.Cursor = Cursors.WaitCursor
            ' DoEvents lets the new cursor be painted before the blocking request starts.
            My.Application.DoEvents()

            Dim directorio As String

            'Nos quedamos solo con la parte del directorio de la ruta_definitiva
            directorio = My.Computer.FileSystem.GetParentPath(ruta_destino)

            'Comprobamos que existe la carpeta directorio, en caso de no existir la creamos
            CrearCarpeta(directorio)

            ' An empty URL or destination gives False without any request being made.
            If url = vbNullString Or ruta_destino = vbNullString Then
                frmMain.Cursor = Cursors.Default
                Return False
            End If


            'Si ya existe el archivo lo eliminamos
            If ExisteArchivo(ruta_destino) Then
                ' Any earlier file at the destination is removed first, so a failed download does
                ' not leave an old copy that ExisteArchivo would later find.
                EliminarArchivo(ruta_destino)
            End If
            'Creamos la peticion 
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

            Dim response As System.Net.WebResponse

            'Si existe un error en la petición entonce el archivo no existe
            Try
                ' A failed request is treated as the file not existing: it returns False without
                ' logging and without calling ActivarEntorno.
                response = request.GetResponse()
            Catch ex As Exception
                frmMain.Cursor = Cursors.Default
                Return False
            End Try


            'Conocemos el tamaño del archivo (si el servidor lo indica)
            Dim tamaño_esperado As Long = response.ContentLength
            Dim total As Long = 0

            'Obtenemos la respuesta
            Using s As System.IO.Stream = response.GetResponseStream()
                'Creamos el stream de escritura del fichero binario
                Using writer As System.IO.Stream = System.IO.File.Create(ruta_destino)
                    'Copiamos el contenido por bloques
                    Dim data(8191) As Byte
                    ' The body is copied in 8192-byte blocks, with DoEvents after each block so
                    ' the window keeps repainting during long downloads.
                    Dim leidos As Integer = s.Read(data, 0, data.Length)
                    Do While leidos > 0
                        writer.Write(data, 0, leidos)
                        total += leidos
                        Application.DoEvents()
                        leidos = s.Read(data, 0, data.Length)
                    Loop
                End Using
            End Using
            response.Close()

            'Si el tamaño recibido no coincide con el indicado, el archivo está incompleto
            If tamaño_esperado >= 0 AndAlso total <> tamaño_esperado Then
                EliminarArchivo(ruta_destino)
                Throw New System.IO.IOException("Descarga incompleta: " & url)
            End If

            frmMain.Cursor = Cursors.Default

            Return True
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            ActivarEntorno()
            AddLog("frmViewBase.DescargarArchivo: " & ex.Message)
            Return False
        End Try
    End Function

    Private Sub mnuOpcionesAA_Abrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesAA_Abrir.Click
        Try
            ' Same open-or-download steps as the double-click handler, but for the node that is
            ' currently selected.
            Dim i As Integer = tvAdjuntos.SelectedNode.Index

            Dim ruta_local As String = lista_adjuntos(i)

            If Not ExisteArchivo(ruta_local) Then
                Dim url As String = url_adjuntos(i)

                If Not ExisteArchivo(ruta_local) Then
                    If url = "" Then Exit Sub

                    If Not DescargarArchivo(url, ruta_local) Then
                        Exit Sub
                    End If
                End If

                If Not ruta_local.Contains(".") Then
                    Exit Sub
                End If
            End If

            EjecutarArchivo(ruta_local)
            tvAdjuntos.Focus()
        Catch ex As Exception
            AddLog("frmViewBase.mnuOpcionesAA_Abrir_Click: " & ex.Message)
        End Try
    End Sub


    Private Sub mnuOpcionesAA_Adjuntar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesAA_Adjuntar.Click
        Try


            ' The current row of frmGrid1's grid gives the budget item id in its "idx" column; 0
            ' means no item is selected, and the user is told so.
            Dim id_partida As Long = frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "idx")

            If id_partida = 0 Then
                MessageBox.Show("Seleccione primero una partida del presupuesto", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim partida As clsPartida = pmt.Partida(id_partida)

            ' The item's "hijo" value is the id of the concept that will receive the attachment.
            Dim id_concepto As Long = partida.GetDataLong("hijo")

            Dim concepto As clsConcepto = pmt.Concepto(id_concepto)

            Dim modo As String

            ' A blue node is stored in "#" mode, with its text as the path and no URL; any other
            ' node gets a path of rutaAdjuntos\id\name, where id is the node's Tag.
            If tvAdjuntos.SelectedNode.ForeColor = Color.Blue Then
                modo = "#"
            Else
                modo = ""
            End If

            'creamos los datos necesarios para insertar el registro
            Dim nombre_archivo As String
            nombre_archivo = tvAdjuntos.SelectedNode.Text

            Dim id As Long
            id = tvAdjuntos.SelectedNode.Tag

            Dim ruta, url As String

            If modo = "#" Then
                ruta = nombre_archivo
                url = ""
            Else
                ruta = db_pmt.rutaAdjuntos & "\" & id & "\" & nombre_archivo

                ' The remote URL is stored only when the file is not on disk at that path; if the
                ' file exists locally, an empty URL is saved.
                If Not ExisteArchivo(ruta) Then
                    url = url_adjuntos(tvAdjuntos.SelectedNode.Index)
                Else
                    url = ""
                End If
            End If

            concepto.AñadirArchivoAdjunto(id_concepto, ruta, 0, modo, url)
            ' After the record is added, frmAA is asked to refresh its attachments using the file
            ' name.
            frmAA.ActualizarAdjuntos(nombre_archivo)
        Catch ex As Exception
            AddLog("frmViewBase.mnuOpcionesAA_Adjuntar_Click: " & ex.Message)
        End Try
    End Sub

End Class
