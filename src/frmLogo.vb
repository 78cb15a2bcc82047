''' <summary>
''' Lets the user choose, remove, align and scale a logo image, kept either in per-user settings
''' under "NORNEDOR" when ckLogoAll is checked or in the pmt other-data store otherwise. Load reads
''' from the source named by the saved "imgLogoAll" flag, while btAceptar writes to the source
''' picked by the checkbox at that moment. Choosing a logo copies the file into the attachments
''' subfolder "\0\" and shows it; removing it only clears the path. The isOpening and guardar flags
''' decide whether btAceptar records an undo step through modUndo.NuevoCambio. The PictureBox image
''' is disposed before it is replaced, removed or the form closes, because Image.FromFile keeps its
''' file locked.
''' </summary>
Public Class frmLogo
    ''' <summary>
    ''' Full path of the current logo file, or empty when there is none.
    ''' </summary>
    Private imagen As String
    ''' <summary>
    ''' Decides whether btAceptar writes the logo values or blanks every key.
    ''' </summary>
    Private logotipo_definido As Boolean
    ''' <summary>
    ''' Becomes True on any user change, and only then does btAceptar record an undo step.
    ''' </summary>
    Private guardar As Boolean = False
    ''' <summary>
    ''' Stays True through Load so that filling the combo and the text box there does not count as a
    ''' change.
    ''' </summary>
    Private isOpening As Boolean = True

    Private Sub frmLogo_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles Me.Load

        Me.MdiParent = frmMain

        Me.cbAlignLogo.Items.Clear()
        Me.cbAlignLogo.Items.Add("Izquierda")
        Me.cbAlignLogo.Items.Add("Centrado")
        Me.cbAlignLogo.Items.Add("Derecha")

        If (GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI") Then
            Me.ckLogoAll.CheckState = CheckState.Checked
            Me.imagen = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
            Me.cbAlignLogo.Text = GetSetting("NORNEDOR", "Variables", "imgLogoAlign", "Derecha")
            Me.tbEscala.Text = GetSetting("NORNEDOR", "Variables", "imgLogoEscala", "100")
        Else
            Me.imagen = pmt.GetOtrosDatos("imagenLogo", "")
            ' If the stored full path no longer exists, the path is rebuilt from the attachments
            ' folder and the stored file name: rutaAdjuntos "C:\adj" with "logo.bmp" gives
            ' "C:\adj\0\logo.bmp".
            If Not modFileManager.ExisteArchivo(Me.imagen) Then Me.imagen = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
            Me.cbAlignLogo.Text = pmt.GetOtrosDatos("imgLogoAlign", "Derecha")
            Me.tbEscala.Text = pmt.GetOtrosDatos("imgLogoEscala", "100")
        End If

        ' The logo is shown only when the path is non-empty and the file exists; otherwise the
        ' form starts in the no-logo state.
        If Not Me.imagen = "" And modFileManager.ExisteArchivo(Me.imagen) Then
            Me.btEliminarLogo.Visible = True
            Me.btDefinirLogo.Visible = False
            logotipo_definido = True
            Me.pbLogo.Visible = True
            Me.pbLogo.Image = Image.FromFile(RutaLocal(Me.imagen))
        Else
            Me.btEliminarLogo.Visible = False
            Me.btDefinirLogo.Visible = True
            logotipo_definido = False
            Me.pbLogo.Visible = False
        End If
        ' Cleared only after every control is filled, so later edits are the first to set guardar.
        isOpening = False
        Me.Show()

    End Sub

    Private Sub btAceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btAceptar.Click

        If (Me.ckLogoAll.CheckState = CheckState.Checked) Then
            SaveSetting("NORNEDOR", "Variables", "imgLogoAll", "SI")
            If logotipo_definido = True Then
                SaveSetting("NORNEDOR", "Variables", "imgLogoAlign", Me.cbAlignLogo.Text)
                SaveSetting("NORNEDOR", "Variables", "imagenLogo", Me.imagen)
                ' Height and width are the loaded image's pixel size, not scaled by tbEscala.
                SaveSetting("NORNEDOR", "Variables", "imgLogoHeight", Me.pbLogo.Image.Height.ToString)
                SaveSetting("NORNEDOR", "Variables", "imgLogoWidth", Me.pbLogo.Image.Width.ToString)
                SaveSetting("NORNEDOR", "Variables", "imgLogoEscala", Me.tbEscala.Text)
            Else
                ' Each key is blanked rather than left alone, so an earlier logo is not loaded
                ' again.
                SaveSetting("NORNEDOR", "Variables", "imgLogoAlign", "")
                SaveSetting("NORNEDOR", "Variables", "imagenLogo", "")
                SaveSetting("NORNEDOR", "Variables", "imgLogoHeight", "")
                SaveSetting("NORNEDOR", "Variables", "imgLogoWidth", "")
                SaveSetting("NORNEDOR", "Variables", "imgLogoEscala", "")

            End If
        Else
            SaveSetting("NORNEDOR", "Variables", "imgLogoAll", "NO")
            If logotipo_definido = True Then
                pmt.SetOtrosDatos("imgLogoAlign", Me.cbAlignLogo.Text)
                pmt.SetOtrosDatos("imagenLogo", Me.imagen)
                ' The bare file name is stored so Load can rebuild the path under the attachments
                ' folder.
                pmt.SetOtrosDatos("nombreImagenLogo", My.Computer.FileSystem.GetFileInfo(Me.imagen).Name)
                pmt.SetOtrosDatos("imgLogoHeight", Me.pbLogo.Image.Height.ToString)
                pmt.SetOtrosDatos("imgLogoWidth", Me.pbLogo.Image.Width.ToString)
                pmt.SetOtrosDatos("imgLogoEscala", Me.tbEscala.Text)
            Else
                pmt.SetOtrosDatos("imgLogoAlign", "")
                pmt.SetOtrosDatos("imagenLogo", "")
                pmt.SetOtrosDatos("nombreImagenLogo", "")
                pmt.SetOtrosDatos("imgLogoHeight", "")
                pmt.SetOtrosDatos("imgLogoWidth", "")
                pmt.SetOtrosDatos("imgLogoEscala", "")
            End If
        End If
        ' Toggling ckLogoAll alone does not set guardar, so such a save records no undo step.
        If guardar Then modUndo.NuevoCambio("")
        Me.Close()

    End Sub

    Private Sub btCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btCancelar.Click
        'CANCELAMOS LOS CAMBIOS
        Me.Close()

    End Sub

    Private Sub btDefinirLogo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDefinirLogo.Click

        Dim imagen_nueva As String

        Try
            With frmMain.ofdAbrir
                .Title = "Definir imagen como logo"
                .FileName = ""
                .Filter = "Imágenes BMP (*.bmp)|*.bmp|Imágenes JPEG (*.jpg, *.jpeg)|*.jpg;*.jpeg|Todos los archivos (*.*)|*.*"
                .FilterIndex = 1
                .ShowReadOnly = False
                If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                If .FileName = "" Then Exit Sub
                If Not modFileManager.ExisteArchivo(frmMain.ofdAbrir.FileName) Then
                    MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' Set before the copy, so a failed copy still leaves the form marked as changed.
                Me.guardar = True
                ' The copy keeps the source file name inside the attachments subfolder "\0\".
                imagen_nueva = pmt.rutaAdjuntos & "\0\" & frmMain.ofdAbrir.SafeFileName
                ' The old image is released before copying, because its file stays locked while
                ' shown and may have the same name as the new file.
                LiberarLogo()
                CopiarArchivo(frmMain.ofdAbrir.FileName, imagen_nueva)
                Me.imagen = imagen_nueva
                Me.pbLogo.Image = Image.FromFile(RutaLocal(Me.imagen))
                Me.logotipo_definido = True
                Me.btEliminarLogo.Visible = True
                Me.pbLogo.Visible = True
                Me.btDefinirLogo.Visible = False
            End With
        Catch ex As Exception
            ' State changed before the failure stays as it is: guardar, and the released image.
            AddLog("frmConfigPMT.btDefinirLogo_Click: " & ex.Message)
            MessageBox.Show("No se ha podido establecer el logo. Consulte con el servicio técnico.")
        End Try

    End Sub

    Private Sub btEliminarLogo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btEliminarLogo.Click
        'ELIMINAMOS EL LOGO
        LiberarLogo()
        ' Only the reference is cleared; the copied file in the attachments folder is not deleted
        ' here.
        Me.imagen = ""
        Me.logotipo_definido = False
        Me.pbLogo.Visible = False
        Me.btEliminarLogo.Visible = False
        Me.btDefinirLogo.Visible = True
        Me.guardar = True

    End Sub

    Private Sub pbLogo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbLogo.Click
        'MOSTRAMOS LA IMAGEN EN GRANDE
        If modFileManager.ExisteArchivo(Me.imagen) Then EjecutarArchivo(Me.imagen)

    End Sub

    Private Sub cbAlignLogo_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbAlignLogo.SelectedValueChanged
        If Not isOpening Then Me.guardar = True
    End Sub

    Private Sub tbEscala_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbEscala.TextChanged
        If Not isOpening Then Me.guardar = True
    End Sub

    Private Sub frmLogo_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Releases the image so the logo file is not left locked after the form closes.
        LiberarLogo()
    End Sub

    Private Sub LiberarLogo()
        If Me.pbLogo.Image IsNot Nothing Then
            Dim anterior As Image = Me.pbLogo.Image
            ' The image is detached before Dispose so the PictureBox never paints a disposed
            ' image; the Nothing check makes repeated calls harmless.
            Me.pbLogo.Image = Nothing
            anterior.Dispose()
        End If
    End Sub
End Class
