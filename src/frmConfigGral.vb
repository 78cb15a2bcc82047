' Loads the user's preferences from the per-user settings store into this form's controls, and
' writes them back under the same keys when Aceptar is pressed, then applies grid visibility, row
' height and font to whichever grid forms are open. Load disables the environment and makes the
' form an MDI child of frmMain, and FormClosed re-enables it, so any path that closes the form
' restores the environment. Most options are stored as "SI"/"NO" strings and read back by
' comparing with "SI", so any other stored text loads as unchecked. Cancel saves nothing, but the
' default-directory button saves its own setting at once.
Option Strict Off
Option Explicit On

Public Class frmConfigGral

    ''' <summary>
    ''' Each GetSetting call supplies the value used when the key is absent. Any exception closes
    ''' the form and is logged, so a bad stored value never leaves a half-filled dialog open.
    ''' </summary>
    Private Sub frmConfigGral_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim s As String
            Dim tamaño_letra As Single

            ' This line uses frmMain's default instance, so the dialog lives inside the main MDI
            ' window.
            MdiParent = frmMain
            ' This call pairs with ActivarEntorno in FormClosed. Every close, including the one in
            ' the Catch block, must go through Close so that the environment is re-enabled.
            DesactivarEntorno()

            ' Any stored value other than "Certificado" or "Tipo" selects Presupuesto, and so does
            ' a missing key, because the default is "Presupuesto".
            s = GetSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Presupuesto")
            If s = "Certificado" Then
                rbCertificado.Checked = True
            ElseIf s = "Tipo" Then
                rbDesviacionTipo.Checked = True
            Else
                rbPresupuesto.Checked = True
            End If
            ' The mapping matches the one above, but the default differs. With no stored key,
            ' "Certificado" selects the Certificado radio, not Presupuesto.
            s = GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado")
            If s = "Certificado" Then
                rbCertificadoPartidas.Checked = True
            ElseIf s = "Tipo" Then
                rbDesviacionTipoPartidas.Checked = True
            Else
                rbPresupuestoPartidas.Checked = True
            End If

            ' A box is checked only when the stored text is exactly "SI". For example, a stored
            ' "NO" or "si" leaves confABC unchecked.
            Me.cbIncluirCapitulos.Checked = (GetSetting("NORNEDOR", "CfgUser", "confABC", "SI") = "SI")
            Me.cbIncluirPartidas.Checked = (GetSetting("NORNEDOR", "CfgUser", "confABP", "SI") = "SI")
            Me.cbIncluirElementos.Checked = (GetSetting("NORNEDOR", "CfgUser", "confABD", "SI") = "SI")
            Me.cbOcultarRepeticionesElementos.Checked = (GetSetting("NORNEDOR", "CfgUser", "confORR", "SI") = "SI")
            ' Setting Checked raises CheckedChanged only when the value actually changes, so this
            ' line syncs Enabled even when the stored value equals the designer's initial state.
            Me.cbOcultarRepeticionesElementos.Enabled = Me.cbIncluirElementos.Checked
            Me.cbCoincidirMayusculasMinisculas.Checked = (GetSetting("NORNEDOR", "CfgUser", "confCMM", "NO") = "SI")
            Me.cbPalabrasCompletas.Checked = (GetSetting("NORNEDOR", "CfgUser", "confSPC", "NO") = "SI")

            'Rejillas visibles
            Me.cbRejillaMediciones.Checked = (GetSetting("NORNEDOR", "Settings", "VerRejillaM", "SI") = "SI")
            ' The grid-visibility and column keys live in the "Settings" section, not "CfgUser".
            ' The save code uses the same sections, so the two must stay matched.
            Me.cbRejillaCertificaciones.Checked = (GetSetting("NORNEDOR", "Settings", "VerRejillaC", "SI") = "SI")
            Me.cbRejillaDescomp.Checked = (GetSetting("NORNEDOR", "Settings", "VerRejilla2", "SI") = "SI")

            'Columnas que presentar
            Me.cbColumnaReal.Checked = (GetSetting("NORNEDOR", "Settings", "VerColumnaReal", "SI") = "SI")
            Me.cbColumnaCertificado.Checked = (GetSetting("NORNEDOR", "Settings", "VerColumnaCertificado", "SI") = "SI")
            Me.cbColumnaTipo.Checked = (GetSetting("NORNEDOR", "Settings", "VerColumnaTipo", "SI") = "SI")

            ' There is no Else branch here, so an unrecognised stored value leaves the radios as
            ' the designer set them. On save, a state with neither of the first two checked is
            ' written as "El mejor".
            s = GetSetting("NORNEDOR", "CfgUser", "opcionAJP", "El mejor")
            If s = "Por defecto" Then
                rbPorDefecto.Checked = True
            ElseIf s = "Por exceso" Then
                rbPorExceso.Checked = True
            ElseIf s = "El mejor" Then
                rbElMejor.Checked = True
            End If
            ' These texts are loaded unvalidated. Only the save checks them with IsNumeric, and it
            ' skips a non-numeric entry.
            Me.tbNumeroVueltas.Text = GetSetting("NORNEDOR", "CfgUser", "numVueltasAJP", "3")
            Me.tbMargenError.Text = GetSetting("NORNEDOR", "CfgUser", "margenErrorAJP", "0.01")
            Me.cbUtilizarMaterialesAuxiliares.Checked = (GetSetting("NORNEDOR", "CfgUser", "confUMA", "SI") = "SI")

            Me.cbRellenarVacios.Checked = (GetSetting("NORNEDOR", "CfgUser", "confRellenarVacios", "NO") = "SI")
            Me.cbConfirmarReemplazo.Checked = (GetSetting("NORNEDOR", "CfgUser", "confPreguntarReemp", "NO") = "SI")
            Me.cbConfirmarEliminacion.Checked = (GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "NO") = "SI")
            Me.cbCopiarLineasMedicion.Checked = (GetSetting("NORNEDOR", "CfgUser", "confCopiarLM", "NO") = "SI")
            Me.cbTransferirArchivosAdjuntos.Checked = (GetSetting("NORNEDOR", "CfgUser", "confCopiarAA", "SI") = "SI")
            Me.cbEnviarTodosAA.Checked = (GetSetting("NORNEDOR", "CfgUser", "EnviarTodosAA", "NO") = "SI")
            Me.cbRecuperarPartidasPerdidas.Checked = (GetSetting("NORNEDOR", "CfgUser", "confBC3recuperarPP", "NO") = "SI")
            Me.cbMostrarMenuInicio.Checked = (GetSetting("NORNEDOR", "CfgUser", "showMenuInicial", "SI") = "SI")
            Me.cbRecordarUltimoDirectorio.Checked = (GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "NO") = "SI")
            Me.cbPredecirCodigo.Checked = (GetSetting("NORNEDOR", "CfgUser", "confPredCodigo", "SI") = "SI")
            Me.tbAltoFila.Text = GetSetting("NORNEDOR", "CfgUser", "confRowHeight", "18")
            ' This key sits in section "CfgUsr", unlike the others, and the save uses the same
            ' spelling. The box is checked only for "XML", and the save writes "XML" or "MDB".
            Me.cbXML.Checked = (GetSetting("NORNEDOR", "CfgUsr", "printMethod", "XML") = "XML")
            ' The logic is inverted: the box is checked when guardarLive is "NO". With the default
            ' "SI" it starts unchecked, and the save writes "NO" for a checked box.
            Me.cbGuardarLive.Checked = (GetSetting("NORNEDOR", "CfgUser", "guardarLive", "SI") = "NO")

            ' The key name "confFontFamiliy" is spelled the same way in the save, so the two must
            ' change together. Setting Text to a family missing from the list still shows that
            ' text.
            s = GetSetting("NORNEDOR", "CfgUser", "confFontFamiliy", "Tahoma")
            Me.cbFontFamily.Items.Add("Arial")
            Me.cbFontFamily.Items.Add("Calibri")
            Me.cbFontFamily.Items.Add("Courier")
            Me.cbFontFamily.Items.Add("Verdana")
            Me.cbFontFamily.Items.Add("Tahoma")
            Me.cbFontFamily.Items.Add("Times New Roman")
            Me.cbFontFamily.Text = s

            ' CSng throws on a non-numeric stored size, which sends control to the Catch block and
            ' closes the form. A stored "8" loads as 8.
            tamaño_letra = CSng(GetSetting("NORNEDOR", "CfgUser", "confFontSize", "8"))
            Me.tbFontSize.Text = tamaño_letra.ToString

            Me.Show()
        Catch ex As Exception
            ' Closing first fires FormClosed, which re-enables the environment before the error is
            ' logged.
            Me.Close()
            AddLog("frmConfigGral.Load: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the environment disabled in Load, then returns focus to frmGrid1 when it is open.
    ''' </summary>
    Private Sub frmConfigGral_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ActivarEntorno()
        If isOpen("frmGrid1") Then frmGrid1.Focus()
    End Sub

    ''' <summary>
    ''' Writes each control back in order, then updates open windows. The steps are not
    ''' transactional: if a later step throws, settings written before it stay saved, and the form
    ''' stays open showing the error.
    ''' </summary>
    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Dim newFont As Font
        Try
            'Columna % Resumen
            If rbCertificado.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Certificado")
            ElseIf rbDesviacionTipo.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Tipo")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Presupuesto")
            End If
            'Columna % Partidas
            If rbCertificadoPartidas.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado")
            ElseIf rbDesviacionTipoPartidas.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Tipo")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Presupuesto")
            End If

            ' Each single-line If/Else writes "SI" or "NO", which is the format Load compares
            ' against.
            If (cbIncluirCapitulos.Checked) Then SaveSetting("NORNEDOR", "CfgUser", "confABC", "SI") Else SaveSetting("NORNEDOR", "CfgUser", "confABC", "NO")
            If (cbIncluirPartidas.Checked) Then SaveSetting("NORNEDOR", "CfgUser", "confABP", "SI") Else SaveSetting("NORNEDOR", "CfgUser", "confABP", "NO")
            If (cbIncluirElementos.Checked) Then SaveSetting("NORNEDOR", "CfgUser", "confABD", "SI") Else SaveSetting("NORNEDOR", "CfgUser", "confABD", "NO")
            If (cbOcultarRepeticionesElementos.Checked) Then SaveSetting("NORNEDOR", "CfgUser", "confORR", "SI") Else SaveSetting("NORNEDOR", "CfgUser", "confORR", "NO")
            If (cbCoincidirMayusculasMinisculas.Checked) Then SaveSetting("NORNEDOR", "CfgUser", "confCMM", "SI") Else SaveSetting("NORNEDOR", "CfgUser", "confCMM", "NO")
            If (cbPalabrasCompletas.Checked) Then SaveSetting("NORNEDOR", "CfgUser", "confSPC", "SI") Else SaveSetting("NORNEDOR", "CfgUser", "confSPC", "NO")

            'Rejillas visibles
            If (cbRejillaMediciones.Checked) Then
                ' Compares the box with frmMain's menu item, not with the stored value. Only a
                ' change of state updates the menu, the setting and the windows. When the box
                ' already matches the menu, nothing is saved for this grid.
                If Not (frmMain.mnuViewRejillaM.Checked) Then
                    frmMain.mnuViewRejillaM.Checked = True
                    SaveSetting("NORNEDOR", "Settings", "VerRejillaM", "SI")
                    ' When the grid is switched on, is not open, ruta_grid1 is not "/", and one of
                    ' the other two detail grids is open, frmGrid1.BajarNivel is called.
                    If Not isOpen("frmGridM") And Not (ruta_grid1 = "/") Then
                        If (isOpen("frmGridC") Or isOpen("frmGrid2")) Then frmGrid1.BajarNivel()
                    End If
                End If
            Else : If (frmMain.mnuViewRejillaM.Checked) Then
                    frmMain.mnuViewRejillaM.Checked = False
                    SaveSetting("NORNEDOR", "Settings", "VerRejillaM", "NO")
                    ' Switching a grid off also closes its window if it is open.
                    If isOpen("frmGridM") Then frmGridM.Close()
                End If
            End If
            ' Follows the same change-only pattern as the grid above, with frmGridC as the target
            ' and frmGridM/frmGrid2 as the other detail grids.
            If (cbRejillaCertificaciones.Checked) Then
                If Not (frmMain.mnuViewRejillaC.Checked) Then
                    frmMain.mnuViewRejillaC.Checked = True
                    SaveSetting("NORNEDOR", "Settings", "VerRejillaC", "SI")
                    If Not isOpen("frmGridC") And Not (ruta_grid1 = "/") Then
                        If (isOpen("frmGridM") Or isOpen("frmGrid2")) Then frmGrid1.BajarNivel()
                    End If
                End If
            Else : If (frmMain.mnuViewRejillaC.Checked) Then
                    frmMain.mnuViewRejillaC.Checked = False
                    SaveSetting("NORNEDOR", "Settings", "VerRejillaC", "NO")
                    If isOpen("frmGridC") Then frmGridC.Close()
                End If
            End If
            ' Follows the same pattern for frmGrid2, checking frmGridM and frmGridC.
            If (cbRejillaDescomp.Checked) Then
                If Not (frmMain.mnuViewRejilla2.Checked) Then
                    frmMain.mnuViewRejilla2.Checked = True
                    SaveSetting("NORNEDOR", "Settings", "VerRejilla2", "SI")
                    If Not isOpen("frmGrid2") And Not (ruta_grid1 = "/") Then
                        If (isOpen("frmGridM") Or isOpen("frmGridC")) Then frmGrid1.BajarNivel()
                    End If
                End If
            Else : If (frmMain.mnuViewRejilla2.Checked) Then
                    frmMain.mnuViewRejilla2.Checked = False
                    SaveSetting("NORNEDOR", "Settings", "VerRejilla2", "NO")
                    If isOpen("frmGrid2") Then frmGrid2.Close()
                End If
            End If

            'Columnas que presentar
            If cbColumnaReal.Checked Then
                SaveSetting("NORNEDOR", "Settings", "VerColumnaReal", "SI")
            Else
                SaveSetting("NORNEDOR", "Settings", "VerColumnaReal", "NO")
            End If
            If cbColumnaCertificado.Checked Then
                SaveSetting("NORNEDOR", "Settings", "VerColumnaCertificado", "SI")
            Else
                SaveSetting("NORNEDOR", "Settings", "VerColumnaCertificado", "NO")
            End If
            If cbColumnaTipo.Checked Then
                SaveSetting("NORNEDOR", "Settings", "VerColumnaTipo", "SI")
            Else
                SaveSetting("NORNEDOR", "Settings", "VerColumnaTipo", "NO")
            End If

            'Parámetros de ajuste
            If IsNumeric(tbNumeroVueltas.Text) Then SaveSetting("NORNEDOR", "CfgUser", "numVueltasAJP", tbNumeroVueltas.Text)
            ' A non-numeric entry is dropped silently and the previous stored value is kept. For
            ' example, "abc" leaves margenErrorAJP unchanged.
            If IsNumeric(tbMargenError.Text) Then SaveSetting("NORNEDOR", "CfgUser", "margenErrorAJP", tbMargenError.Text)
            ' "El mejor" is written whenever neither of the first two radios is checked.
            If rbPorDefecto.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "opcionAJP", "Por defecto")
            ElseIf rbPorExceso.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "opcionAJP", "Por exceso")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "opcionAJP", "El mejor")
            End If
            'Varios
            If cbRellenarVacios.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confRellenarVacios", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confRellenarVacios", "NO")
            End If
            ' Refreshes the shared rellenar_vacios variable from the value just saved, so other
            ' code sees the new setting at once. No other option in this method updates a variable
            ' this way.
            rellenar_vacios = GetSetting("NORNEDOR", "CfgUser", "confRellenarVacios", "NO") = "SI"
            If cbConfirmarReemplazo.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confPreguntarReemp", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confPreguntarReemp", "NO")
            End If
            If cbConfirmarEliminacion.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "NO")
            End If
            If cbCopiarLineasMedicion.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confCopiarLM", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confCopiarLM", "NO")
            End If
            If cbTransferirArchivosAdjuntos.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confCopiarAA", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confCopiarAA", "NO")
            End If
            If cbEnviarTodosAA.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "EnviarTodosAA", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "EnviarTodosAA", "NO")
            End If
            If cbUtilizarMaterialesAuxiliares.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confUMA", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confUMA", "NO")
            End If

            ' The stored value is the inverse of the box. The Guardar toolbar button is toggled
            ' only when frmGrid1 is closed. Otherwise the change waits, which is why
            ' cbGuardarLive_Click warns the user.
            If cbGuardarLive.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "guardarLive", "NO")
                If Not (isOpen("frmGrid1")) Then frmMain.tsbGuardar.Visible = True
            Else
                SaveSetting("NORNEDOR", "CfgUser", "guardarLive", "SI")
                If Not (isOpen("frmGrid1")) Then frmMain.tsbGuardar.Visible = False
            End If

            If cbRecuperarPartidasPerdidas.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confBC3recuperarPP", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confBC3recuperarPP", "NO")
            End If
            If cbMostrarMenuInicio.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "showMenuInicial", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "showMenuInicial", "NO")
            End If
            If cbRecordarUltimoDirectorio.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confUltimoDir", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confUltimoDir", "NO")
            End If
            If Me.cbPredecirCodigo.Checked Then
                SaveSetting("NORNEDOR", "CfgUser", "confPredCodigo", "SI")
            Else
                SaveSetting("NORNEDOR", "CfgUser", "confPredCodigo", "NO")
            End If
            If cbXML.Checked Then
                SaveSetting("NORNEDOR", "CfgUsr", "printMethod", "XML")
            Else
                SaveSetting("NORNEDOR", "CfgUsr", "printMethod", "MDB")
            End If

            ' The family is saved as typed, with no check against the list.
            SaveSetting("NORNEDOR", "CfgUser", "confFontFamiliy", cbFontFamily.Text)
            ' Family and size are saved before CSng below. A non-numeric size is not saved and
            ' CSng then throws, skipping the row height and every open-grid update.
            If IsNumeric(tbFontSize.Text) Then SaveSetting("NORNEDOR", "CfgUser", "confFontSize", tbFontSize.Text)

            ' One Font object is built here and assigned to every open grid. For example, family
            ' "Tahoma" and size "9" give a 9-point regular Tahoma.
            newFont = New Font(cbFontFamily.Text, CSng(tbFontSize.Text), FontStyle.Regular)
            ' A non-numeric row height skips both the row height and the font for the three detail
            ' grids, while frmGrid1 below still gets the new font. CInt rounds, so "18.6" becomes
            ' 19.
            If IsNumeric(tbAltoFila.Text) Then
                SaveSetting("NORNEDOR", "CfgUser", "confRowHeight", tbAltoFila.Text)
                If isOpen("frmGrid2") Then
                    frmGrid2.FlexGrid.Rows.DefaultSize = CInt(tbAltoFila.Text)
                    frmGrid2.FlexGrid.Font = newFont
                End If
                If isOpen("frmGridM") Then
                    frmGridM.FlexGrid.Rows.DefaultSize = CInt(tbAltoFila.Text)
                    frmGridM.FlexGrid.Font = newFont
                End If
                If isOpen("frmGridC") Then
                    frmGridC.FlexGrid.Rows.DefaultSize = CInt(tbAltoFila.Text)
                    frmGridC.FlexGrid.Font = newFont
                End If
            End If

            ' frmGrid1 is reformatted and its view refreshed at the current cell before the font
            ' is set. Then each detail grid that is open is refilled through frmGrid1.
            If isOpen("frmGrid1") Then
                frmGrid1.InicializarFormatoRejilla()
                frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
                frmGrid1.FlexGrid.Font = newFont
                If isOpen("frmGridM") Then frmGrid1.ActualizarLineasMedicion()
                If isOpen("frmGridC") Then frmGrid1.ActualizarLineasCertificacion()
                If isOpen("frmGrid2") Then frmGrid1.ActualizarDescomposicion()
            End If

            ' The form is closed only when every step succeeded. This fires FormClosed, which
            ' re-enables the environment.
            Me.Close()
        Catch ex As Exception
            ' The form is left open so the user can correct the input and retry. Settings written
            ' before the failure are not rolled back.
            AddLog("frmConfigGral.btAceptar_Click: " & ex.Message)
            MessageBox.Show("No se pudo aplicar la configuración: " & ex.Message, "NORNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Control changes are discarded. A directory already chosen with btDirDefecto stays saved.
    ''' </summary>
    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The hide-repetitions option only makes sense when elements are included, so it is enabled
    ''' only while that box is checked.
    ''' </summary>
    Private Sub cbIncluirElementos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIncluirElementos.CheckedChanged
        Me.cbOcultarRepeticionesElementos.Enabled = Me.cbIncluirElementos.Checked
    End Sub

    Private Sub btVisual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVisual.Click
        ' Opens frmConfigVisual modelessly through its default instance. This form stays open
        ' alongside it.
        frmConfigVisual.Show()
    End Sub

    Private Sub btEditarColumnas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEditarColumnas.Click
        ' Hiding instead of closing keeps the environment disabled, because ActivarEntorno runs
        ' only on FormClosed. frmConfigCols shows this form again when it closes.
        Me.Hide()
        frmConfigCols.Show()
    End Sub

    ''' <summary>
    ''' Resets only the three layout controls, to the same defaults Load uses when their keys are
    ''' absent. Nothing is stored until Aceptar.
    ''' </summary>
    Private Sub btDefecto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDefecto.Click
        Me.tbAltoFila.Text = "18"
        Me.cbFontFamily.Text = "Tahoma"
        Me.tbFontSize.Text = "8"
    End Sub

    ''' <summary>
    ''' Borrows frmMain's folder dialog. It starts from the "ultimoDir" setting, or from the
    ''' application folder plus "\Presupuestos\", but writes the choice to a different key,
    ''' "dirDefecto". The write happens immediately, without waiting for Aceptar.
    ''' </summary>
    Private Sub btDirDefecto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDirDefecto.Click
        Dim dirInicial As String
        Dim dirPpto As String
        Try
            With frmMain.fbdDestino
                .Description = "Seleccionar directorio por defecto"

                dirInicial = My.Application.Info.DirectoryPath & "\Presupuestos\"
                .SelectedPath = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", dirInicial)

                ' A cancelled dialog or an empty path leaves any existing dirDefecto untouched.
                If .ShowDialog = DialogResult.Cancel Then
                    Exit Sub
                ElseIf (.SelectedPath = "") Then
                    Exit Sub
                End If
                dirPpto = .SelectedPath
            End With

            SaveSetting("NORNEDOR", "CfgUser", "dirDefecto", dirPpto)
        Catch ex As Exception
            AddLog("frmConfigGral.btDirDefecto_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Click fires on user clicks, not when Load sets Checked, so the warning appears only for an
    ''' interactive change while a budget is open. The change itself is not reverted.
    ''' </summary>
    Private Sub cbGuardarLive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGuardarLive.Click
        If isOpen("frmGrid1") Then
            MessageBox.Show("Debera cerrar el presupuesto actual para que se cambie la forma de guardarlo", "NORNEDOR")
        End If
    End Sub

End Class
