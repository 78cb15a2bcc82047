' Routes the main window's Edit and View menu commands to the active MDI child, picking the target
' by the child's Name string and calling that form's own Cortar, Copiar, Pegar, SeleccionarTodo,
' SubirNivel or BajarNivel. Undo and redo either go to the shared RestoreUndo/RestoreRedo, guarded
' by the numUndo/numRedo counters, or fall back to sending keystrokes to the focused control. View
' toggles flip a menu check mark, store the choice as a setting or through pmt.UpdateOtrosDatos,
' set a matching flag such as rellenar_vacios or con_columnas_tipo, and redraw frmGrid1 at its
' current cell. Special paste runs frmGrid1.Pegar between raising and clearing the shared
' pegado_especial flag, with codigo_especial read beforehand. Most handlers catch exceptions, log
' them with AddLog and show a generic message.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '----- MENÚ EDITAR
    Public Sub mnuEditCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCut.Click
        ' The clipboard handlers do nothing when no child is open or the search box has focus. The
        ' active child is matched only by its Name, so a renamed form or any form not listed here
        ' is silently ignored.
        Try
            If ActiveMdiChild Is Nothing Then Exit Sub
            If tbBusqueda.Focused Then Exit Sub

            Select Case ActiveMdiChild.Name
                Case "frmGrid1"
                    frmGrid1.Cortar()
                Case "frmGrid2"
                    frmGrid2.Cortar()
                Case "frmGridM"
                    frmGridM.Cortar()
                Case "frmGridC"
                    frmGridC.Cortar()
                Case "frmLongText"
                    frmLongText.Cortar()
                Case "frmNotes"
                    frmNotes.Cortar()
                Case "frmSearch"
                    frmSearch.Cortar()
                Case "frmViewBase"
                    frmViewBase.Cortar()
            End Select
        Catch ex As Exception
            ' The handler name is prefixed so the log entry can be traced to the menu command; the
            ' user only sees the generic message.
            AddLog("frmMain.mnuEditCut_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        Try
            If ActiveMdiChild Is Nothing Then Exit Sub
            ' Copying uses the same guards and Name dispatch as cutting, calling each form's
            ' Copiar.
            If tbBusqueda.Focused Then Exit Sub

            Select Case ActiveMdiChild.Name
                Case "frmGrid1"
                    frmGrid1.Copiar()
                Case "frmGrid2"
                    frmGrid2.Copiar()
                Case "frmGridM"
                    frmGridM.Copiar()
                Case "frmGridC"
                    frmGridC.Copiar()
                Case "frmLongText"
                    frmLongText.Copiar()
                Case "frmNotes"
                    frmNotes.Copiar()
                Case "frmSearch"
                    frmSearch.Copiar()
                Case "frmViewBase"
                    frmViewBase.Copiar()
            End Select
        Catch ex As Exception
            AddLog("frmMain.mnuEditCopy_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Try
            If ActiveMdiChild Is Nothing Then Exit Sub
            ' Plain paste uses the same guards and dispatch, calling each form's Pegar; the
            ' special paste below treats the search box differently.
            If tbBusqueda.Focused Then Exit Sub

            Select Case ActiveMdiChild.Name
                Case "frmGrid1"
                    frmGrid1.Pegar()
                Case "frmGrid2"
                    frmGrid2.Pegar()
                Case "frmGridM"
                    frmGridM.Pegar()
                Case "frmGridC"
                    frmGridC.Pegar()
                Case "frmLongText"
                    frmLongText.Pegar()
                Case "frmNotes"
                    frmNotes.Pegar()
                Case "frmSearch"
                    frmSearch.Pegar()
                Case "frmViewBase"
                    frmViewBase.Pegar()
            End Select
        Catch ex As Exception
            AddLog("frmMain.mnuEditPaste_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    '----- PEGADO ESPECIAL ------
    Private Sub mnuEditSpecialPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSpecialPaste.Click
        Try
            If ActiveMdiChild Is Nothing Then Exit Sub
            ' Unlike plain paste, special paste pastes into the search box itself when that box
            ' has focus.
            If tbBusqueda.Focused Then tbBusqueda.Paste() : Exit Sub

            ' Only frmGrid1 supports special paste; with any other child active the command does
            ' nothing.
            If ActiveMdiChild.Name = "frmGrid1" Then
                ' The route stored under CopyPaste/lineasD_origen defaults to "/" when absent.
                ' GetProfRoute must return 2 for it; otherwise the user is told to select a single
                ' chapter and nothing is pasted.
                Dim ruta As String = GetSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")
                If GetProfRoute(ruta) <> 2 Then
                    MessageBox.Show("Para utilizar esta opción seleccione un único capítulo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' pegado_especial is raised before the code check and lowered again on every exit:
                ' short code, after pasting, or in the Catch. It is therefore only True while this
                ' handler runs.
                pegado_especial = True
                codigo_especial = GetSetting("NORNEDOR", "CopyPaste", "codigo_especial", "")
                ' A missing setting yields "", so a missing or too short code ends the command
                ' silently. Or evaluates both sides, which causes no error here because an empty
                ' string has Length 0.
                If codigo_especial = "" Or codigo_especial.Length < 3 Then
                    pegado_especial = False
                    Exit Sub
                End If
                ' Only the first three characters are kept, e.g. a stored "ABCDE" becomes "ABC".
                ' That value is then shown in the notice below.
                codigo_especial = codigo_especial.Substring(0, 3)

                MessageBox.Show("Esta opción se utiliza para agregar un capítulo a la base de precios definitiva. " & vbNewLine & _
                    "Las descomposiciones de los precios de este capitulo reemplazarán a las anteriores " & vbNewLine & _
                    "manteniendo intactas las de los precios que no le pertenezcan directamente. " & vbNewLine & _
                    "El codigo especial es actualmente el siguiente: " & codigo_especial, _
                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' Pegar runs while pegado_especial is True and codigo_especial holds the
                ' three-character code.
                frmGrid1.Pegar()

                pegado_especial = False
            End If
        Catch ex As Exception
            ' The flag is cleared first so it does not stay raised after an error.
            pegado_especial = False
            AddLog("frmMain.mnuEditSpecialPaste_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDelete.Click
        If ActiveMdiChild Is Nothing Then Exit Sub

        ' A focused grid of a grid window runs its own Delete-key path (a key sent after a menu click
        ' reaches no control under Mono without a window manager); a focused text box loses what the Delete key removes (the
        ' selection, else the next character); any other focused control gets the Delete key.
        If TypeOf ActiveMdiChild.ActiveControl Is C1.Win.C1FlexGrid.C1FlexGrid AndAlso ActiveMdiChild.ActiveControl.Focused AndAlso ActiveMdiChild.Name Like "frmGrid?" Then CType(ActiveMdiChild, Object).mnuOpcionesRejillaEliminar_Click(sender, e) : Exit Sub
        Dim texto As TextBox = TryCast(ActiveMdiChild.ActiveControl, TextBox)
        If texto IsNot Nothing AndAlso texto.Focused AndAlso Not texto.ReadOnly Then
            ' With nothing selected, one character is selected for removal, or two when a CRLF
            ' starts at the caret. E.g. in "ab" & vbCrLf & "cd" with SelectionStart 2, Mid(Text,
            ' 3, 2) is vbCrLf, so the whole line break goes. At the end of the text Math.Min(1, 0)
            ' gives 0, and nothing is removed.
            If texto.SelectionLength = 0 Then texto.SelectionLength = If(Mid(texto.Text, texto.SelectionStart + 1, 2) = vbCrLf, 2, Math.Min(1, texto.TextLength - texto.SelectionStart))
            texto.SelectedText = "" : Exit Sub
        End If
        ' The Delete keystroke is the fallback when neither a grid window's grid nor an editable
        ' focused text box is active; a focused read-only text box also ends up here.
        SendKeys.Send("{Delete}")
    End Sub

    Private Sub mnuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSelectAll.Click
        Try
            If ActiveMdiChild Is Nothing Then Exit Sub

            ' Select all exists only for the four grid windows, and other children are ignored.
            ' Unlike cut, copy and paste, focus on the search box is not checked.
            Select Case ActiveMdiChild.Name
                Case "frmGrid1"
                    frmGrid1.SeleccionarTodo()
                Case "frmGrid2"
                    frmGrid2.SeleccionarTodo()
                Case "frmGridM"
                    frmGridM.SeleccionarTodo()
                Case "frmGridC"
                    frmGridC.SeleccionarTodo()
            End Select
        Catch ex As Exception
            AddLog("frmMain.mnuEditSelectAll_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ' ----- UNDO/REDO -----
    Public Sub mnuEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUndo.Click
        If ActiveMdiChild Is Nothing Then Exit Sub

        ' frmViewBase undoes through RestoreUndo directly, and only when numUndo counts at least
        ' one stored step.
        If ActiveMdiChild.Name = "frmViewBase" Then
            If numUndo = 0 Then Exit Sub

            RestoreUndo()
        ElseIf ActiveMdiChild.Name.StartsWith("frmGrid") Then
            ' Grid windows also need the toolbar undo button to be enabled, so the menu never
            ' undoes while that button is disabled.
            If tsbDeshacer.Enabled Then
                If numUndo = 0 Then Exit Sub

                ' FinishEditing ends any cell edit in progress on the active grid before
                ' RestoreUndo changes the data.
                Select Case ActiveMdiChild.Name
                    Case "frmGrid1" : frmGrid1.FlexGrid.FinishEditing()
                    Case "frmGrid2" : frmGrid2.FlexGrid.FinishEditing()
                    Case "frmGridM" : frmGridM.FlexGrid.FinishEditing()
                    Case "frmGridC" : frmGridC.FlexGrid.FinishEditing()
                End Select

                RestoreUndo()
            End If
        ElseIf ActiveMdiChild.Name = "frmAA" Then
            ' For frmAA and frmLongText the caption decides. With a "*" in it, Ctrl+Z goes to the
            ' focused control so that control's own undo applies; otherwise RestoreUndo runs
            ' without checking numUndo.
            If frmAA.Text.Contains("*") = True Then
                SendKeys.Send("^Z")
            Else
                RestoreUndo()
            End If
        ElseIf ActiveMdiChild.Name = "frmLongText" Then
            If frmLongText.Text.Contains("*") = True Then
                SendKeys.Send("^Z")
            Else
                RestoreUndo()
            End If
        Else
            ' Any other child gets a plain Ctrl+Z keystroke.
            SendKeys.Send("^Z")
        End If
    End Sub

    Public Sub mnuEditRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditRedo.Click
        If ActiveMdiChild Is Nothing Then Exit Sub

        ' Redo mirrors undo case by case, using numRedo, tsbRehacer and RestoreRedo.
        If ActiveMdiChild.Name = "frmViewBase" Then
            If numRedo = 0 Then Exit Sub

            RestoreRedo()
        ElseIf ActiveMdiChild.Name.StartsWith("frmGrid") Then
            If tsbRehacer.Enabled Then
                If numRedo = 0 Then Exit Sub

                Select Case ActiveMdiChild.Name
                    Case "frmGrid1" : frmGrid1.FlexGrid.FinishEditing()
                    Case "frmGrid2" : frmGrid2.FlexGrid.FinishEditing()
                    Case "frmGridM" : frmGridM.FlexGrid.FinishEditing()
                    Case "frmGridC" : frmGridC.FlexGrid.FinishEditing()
                End Select

                RestoreRedo()
            End If
        ElseIf ActiveMdiChild.Name = "frmAA" Then
            If frmAA.Text.Contains("*") = True Then
                ' "+^Z" is Shift+Ctrl+Z in SendKeys notation, sent as the redo keystroke when the
                ' caption has a "*".
                SendKeys.Send("+^Z")
            Else
                RestoreRedo()
            End If
        ElseIf ActiveMdiChild.Name = "frmLongText" Then
            If frmLongText.Text.Contains("*") = True Then
                SendKeys.Send("+^Z")
            Else
                RestoreRedo()
            End If
        Else
            SendKeys.Send("+^Z")
        End If
    End Sub

    '----- MENÚ VER
    Public Sub mnuViewBaseFuente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewBaseFuente.Click
        ' The command does nothing while db_pmt.rutaOriginal equals null_pmt.rutaOriginal.
        If db_pmt.rutaOriginal = null_pmt.rutaOriginal Then Exit Sub

        ' frmSearch is closed whenever the command runs, and then frmViewBase is toggled: closed
        ' if open, shown otherwise. ColocarGrids lays the windows out again in both cases.
        If isOpen("frmSearch") Then
            frmSearch.Close()
        End If

        If isOpen("frmViewBase") Then
            frmViewBase.Close()
        Else
            frmViewBase.Show()
        End If

        ColocarGrids()
    End Sub

    Public Sub mnuViewRejillaC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRejillaC.Click
        ' Unchecking stores "NO" and closes the window. Checking stores "SI" but does not open
        ' frmGridC here.
        If mnuViewRejillaC.Checked = True Then
            mnuViewRejillaC.Checked = False
            SaveSetting("NORNEDOR", "Settings", "VerRejillaC", "NO")

            If isOpen("frmGridC") Then frmGridC.Close()
        Else
            mnuViewRejillaC.Checked = True
            SaveSetting("NORNEDOR", "Settings", "VerRejillaC", "SI")

            ' After checking, frmGrid1.BajarNivel is called only when frmGridC is closed,
            ' frmGrid1's route is not the root "/", and frmGridM or frmGrid2 is open. And and Or
            ' evaluate every isOpen call.
            If isOpen("frmGridC") = False And ruta_grid1 <> "/" Then
                If isOpen("frmGridM") Or isOpen("frmGrid2") Then
                    frmGrid1.BajarNivel()
                End If
            End If
        End If
    End Sub

    Public Sub mnuViewRejillaM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRejillaM.Click
        If mnuViewRejillaM.Checked = True Then
            mnuViewRejillaM.Checked = False
            SaveSetting("NORNEDOR", "Settings", "VerRejillaM", "NO")

            If isOpen("frmGridM") Then frmGridM.Close()
        Else
            mnuViewRejillaM.Checked = True
            SaveSetting("NORNEDOR", "Settings", "VerRejillaM", "SI")

            ' The same rule as for the C grid, with frmGridC and frmGrid2 as the other windows
            ' checked.
            If isOpen("frmGridM") = False And ruta_grid1 <> "/" Then
                If isOpen("frmGridC") Or isOpen("frmGrid2") Then
                    frmGrid1.BajarNivel()
                End If
            End If
        End If
    End Sub

    Public Sub mnuViewRejilla2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRejilla2.Click
        If mnuViewRejilla2.Checked = True Then
            mnuViewRejilla2.Checked = False
            SaveSetting("NORNEDOR", "Settings", "VerRejilla2", "NO")

            If isOpen("frmGrid2") Then frmGrid2.Close()
        Else
            mnuViewRejilla2.Checked = True
            SaveSetting("NORNEDOR", "Settings", "VerRejilla2", "SI")

            ' The same rule again, checking frmGridM and frmGridC.
            If isOpen("frmGrid2") = False And ruta_grid1 <> "/" Then
                If isOpen("frmGridM") Or isOpen("frmGridC") Then
                    frmGrid1.BajarNivel()
                End If
            End If
        End If
    End Sub

    Private Sub mnuViewFilasVacias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFilasVacias.Click
        ' Empty-row filling is stored per user under CfgUser, while the column toggles below are
        ' stored through pmt.UpdateOtrosDatos.
        If mnuViewFilasVacias.Checked Then
            mnuViewFilasVacias.Checked = False
            SaveSetting("NORNEDOR", "CfgUser", "confRellenarVacios", "NO")

            rellenar_vacios = False
        Else
            mnuViewFilasVacias.Checked = True
            SaveSetting("NORNEDOR", "CfgUser", "confRellenarVacios", "SI")

            rellenar_vacios = True
        End If
        Try
            ' The redraw passes the current row and column so the cursor stays in place. A failure
            ' here is only logged, with no message to the user.
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Catch ex As Exception
            AddLog("frmMain.mnuViewFilasVacias_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuViewColsTipo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewColsTipo.Click
        ' Unlike the next three handlers, the toggle here sits outside the Try, so only errors
        ' from the redraw are caught and logged.
        If mnuViewColsTipo.Checked Then
            mnuViewColsTipo.Checked = False
            pmt.UpdateOtrosDatos("con_columnas_tipo", "NO")
            con_columnas_tipo = False
        Else
            mnuViewColsTipo.Checked = True
            pmt.UpdateOtrosDatos("con_columnas_tipo", "SI")
            con_columnas_tipo = True
        End If

        Try
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Catch ex As Exception
            AddLog("frmMain.mnuViewColsTipo_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuViewColsReal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewColsReal.Click
        Try
            ' The Real, Cert and TA column toggles share this pattern: check mark, stored
            ' "SI"/"NO", flag, redraw. Any error from storing or redrawing is only logged.
            If mnuViewColsReal.Checked Then
                mnuViewColsReal.Checked = False
                pmt.UpdateOtrosDatos("con_columnas_real", "NO")
                con_columnas_real = False
            Else
                mnuViewColsReal.Checked = True
                pmt.UpdateOtrosDatos("con_columnas_real", "SI")
                con_columnas_real = True
            End If

            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Catch ex As Exception
            AddLog("frmMain.mnuViewColsReal_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuViewColsCert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewColsCert.Click
        Try
            If mnuViewColsCert.Checked Then
                mnuViewColsCert.Checked = False
                pmt.UpdateOtrosDatos("con_columnas_cert", "NO")
                con_columnas_cert = False
            Else
                mnuViewColsCert.Checked = True
                pmt.UpdateOtrosDatos("con_columnas_cert", "SI")
                con_columnas_cert = True
            End If

            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Catch ex As Exception
            AddLog("frmMain.mnuViewColsCert_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuViewColsTA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewColsTA.Click
        Try
            If mnuViewColsTA.Checked Then
                mnuViewColsTA.Checked = False
                pmt.UpdateOtrosDatos("con_columnas_ta", "NO")
                con_columnas_ta = False
            Else
                mnuViewColsTA.Checked = True
                pmt.UpdateOtrosDatos("con_columnas_ta", "SI")
                con_columnas_ta = True
            End If

            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Catch ex As Exception
            AddLog("frmMain.mnuViewColsTA_Click: " & ex.Message)
        End Try
    End Sub

    Public Sub mnuViewSubir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewSubir.Click
        '
        ' se coloca desde aqui xq se entiende mejor el codigo
        '
        panelInfo.Visible = False

        ' panelInfo is hidden before the child check, so it is hidden even when no child is open.
        If ActiveMdiChild Is Nothing Then Exit Sub

        ' frmGrid2, frmGridM and frmGridC go up within their own grid. Any other child, frmGrid1
        ' included, gives focus to frmGrid1 and goes up there.
        Select Case ActiveMdiChild.Name
            Case "frmGrid2"
                frmGrid2.SubirNivel()
            Case "frmGridM"
                frmGridM.SubirNivel()
            Case "frmGridC"
                frmGridC.SubirNivel()
            Case Else
                frmGrid1.Focus()
                frmGrid1.SubirNivel()
        End Select
    End Sub

    Public Sub mnuViewBajar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewBajar.Click
        If ActiveMdiChild Is Nothing Then Exit Sub

        ' Only frmGrid2 goes down on its own. Every other active child, frmGridM and frmGridC
        ' included, makes frmGrid1 take focus and go down.
        Select Case ActiveMdiChild.Name
            Case "frmGrid2"
                frmGrid2.BajarNivel()
            Case Else
                frmGrid1.Focus()
                frmGrid1.BajarNivel()
        End Select
    End Sub

End Class
