' Shows the new percentages and discounts in four summary labels, and handles this report form's
' buttons and option combos. Each of the combos cbANP1, cbANP2, cbAND1 and cbAND2 sends its entry
' to either the PEM or the PEC label. When any of them changes, ColocarTextosNuevos rebuilds the
' labels and then ActualizarImportes runs. Both the summary button and the return button call
' GuardarOpciones first. Button2 and Button3 open note editors that disable this form while they
' are open and write their text back when they close.
Partial Public Class frmReportRM
    Inherits System.Windows.Forms.Form

    'Variables que controlan la existencia de códigos de descomposición superiores a los nuevos precios
    'y descuentos

    Private Sub ColocarTextosNuevos()
        'Esta función coloca en los cuadros los textos de los nuevos precios y descuentos
        'con expresiones adecuadas
        lbNDE.Visible = True
        ' All four labels are made visible on every call, even those that end up with empty text.
        lbNDC.Visible = True
        lbNPE.Visible = True
        lbNPC.Visible = True

        ' For the PEM percentage label, when both combos say "sobre PEM" the nonzero entries are
        ' joined. For example, np1 and np2 both nonzero with text boxes "5" and "3" give "5 + 3",
        ' and only np1 nonzero gives "5". The zero test uses np1 and np2, but the shown text comes
        ' from the text boxes.
        If (cbANP1.Text = "sobre PEM") And (cbANP2.Text = "sobre PEM") Then
            If (np1 <> 0) And (np2 <> 0) Then
                lbNPE.Text = tbNuevoPorcentaje1.Text & " + " & tbNuevoPorcentaje2.Text
            Else
                If np1 <> 0 Then
                    lbNPE.Text = tbNuevoPorcentaje1.Text
                Else
                    If np2 <> 0 Then
                        lbNPE.Text = tbNuevoPorcentaje2.Text
                    Else
                        lbNPE.Text = ""
                    End If
                End If
            End If
        Else
            ' Only one combo can target PEM here, so at most one entry is shown. For example,
            ' cbANP1 "sobre PEM" with cbANP2 "sobre PEC" puts percentage 1 here and percentage 2
            ' in lbNPC.
            If cbANP1.Text = "sobre PEM" Then
                If np1 <> 0 Then
                    lbNPE.Text = tbNuevoPorcentaje1.Text
                Else
                    lbNPE.Text = ""
                End If
            Else
                If cbANP2.Text = "sobre PEM" Then
                    If np2 <> 0 Then
                        lbNPE.Text = tbNuevoPorcentaje2.Text
                    Else
                        lbNPE.Text = ""
                    End If
                Else
                    ' Neither combo targets PEM, so the label is cleared rather than left with a
                    ' value from an earlier call.
                    lbNPE.Text = ""
                End If
            End If
        End If
        ' The discount label follows the same rules, using cbAND1/cbAND2, nd1/nd2 and the
        ' tbNuevoDescuento text boxes.
        If (cbAND1.Text = "sobre PEM") And (cbAND2.Text = "sobre PEM") Then
            If (nd1 <> 0) And (nd2 <> 0) Then
                lbNDE.Text = tbNuevoDescuento1.Text & " + " & tbNuevoDescuento2.Text
            Else
                If nd1 <> 0 Then
                    lbNDE.Text = tbNuevoDescuento1.Text
                Else
                    If nd2 <> 0 Then
                        lbNDE.Text = tbNuevoDescuento2.Text
                    Else
                        lbNDE.Text = ""
                    End If
                End If
            End If
        Else
            If cbAND1.Text = "sobre PEM" Then
                If nd1 <> 0 Then
                    lbNDE.Text = tbNuevoDescuento1.Text
                Else
                    lbNDE.Text = ""
                End If
            Else
                If cbAND2.Text = "sobre PEM" Then
                    If nd2 <> 0 Then
                        lbNDE.Text = tbNuevoDescuento2.Text
                    Else
                        lbNDE.Text = ""
                    End If
                Else
                    lbNDE.Text = ""
                End If
            End If
        End If

        ' The PEC labels repeat the PEM logic with "sobre PEC". A combo holding any other text
        ' feeds neither label, so each entry appears in at most one of lbNPE and lbNPC.
        If (cbANP1.Text = "sobre PEC") And (cbANP2.Text = "sobre PEC") Then
            If (np1 <> 0) And (np2 <> 0) Then
                lbNPC.Text = tbNuevoPorcentaje1.Text & " + " & tbNuevoPorcentaje2.Text
            Else
                If np1 <> 0 Then
                    lbNPC.Text = tbNuevoPorcentaje1.Text
                Else
                    If np2 <> 0 Then
                        lbNPC.Text = tbNuevoPorcentaje2.Text
                    Else
                        lbNPC.Text = ""
                    End If
                End If
            End If
        Else
            If cbANP1.Text = "sobre PEC" Then
                If np1 <> 0 Then
                    lbNPC.Text = tbNuevoPorcentaje1.Text
                Else
                    lbNPC.Text = ""
                End If
            Else
                If cbANP2.Text = "sobre PEC" Then
                    If np2 <> 0 Then
                        lbNPC.Text = tbNuevoPorcentaje2.Text
                    Else
                        lbNPC.Text = ""
                    End If
                Else
                    lbNPC.Text = ""
                End If
            End If
        End If
        If (cbAND1.Text = "sobre PEC") And (cbAND2.Text = "sobre PEC") Then
            If (nd1 <> 0) And (nd2 <> 0) Then
                lbNDC.Text = tbNuevoDescuento1.Text & " + " & tbNuevoDescuento2.Text
            Else
                If nd1 <> 0 Then
                    lbNDC.Text = tbNuevoDescuento1.Text
                Else
                    If nd2 <> 0 Then
                        lbNDC.Text = tbNuevoDescuento2.Text
                    Else
                        lbNDC.Text = ""
                    End If
                End If
            End If
        Else
            If cbAND1.Text = "sobre PEC" Then
                If nd1 <> 0 Then
                    lbNDC.Text = tbNuevoDescuento1.Text
                Else
                    lbNDC.Text = ""
                End If
            Else
                If cbAND2.Text = "sobre PEC" Then
                    If nd2 <> 0 Then
                        lbNDC.Text = tbNuevoDescuento2.Text
                    Else
                        lbNDC.Text = ""
                    End If
                Else
                    lbNDC.Text = ""
                End If
            End If
        End If

    End Sub

    Private Sub btResumenPP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btResumenPP.Click
        ' Options are saved first, then this form is disabled before frmReportRY is shown, so
        ' input goes only to the new form.
        GuardarOpciones()
        Me.Enabled = False
        frmReportRY.Show()
    End Sub

    Private Sub btVolver_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btVolver.Click
        GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub

    Private Sub cbANP1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbANP1.SelectedValueChanged
        ' Labels are rebuilt before ActualizarImportes runs, and all four combo handlers keep this
        ' order.
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

    Private Sub cbANP2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbANP2.SelectedValueChanged
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

    Private Sub cbAND1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAND1.SelectedValueChanged
        ColocarTextosNuevos()
        ActualizarImportes()

    End Sub

    Private Sub cbAND2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAND2.SelectedValueChanged
        ColocarTextosNuevos()
        ActualizarImportes()

    End Sub

    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        ' Opening the logo setup also enables and ticks cbLogotipo, turning the logo option on.
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

    Private Sub btElegirImagen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btElegirImagen.Click
        'Se busca una imagen que vaya en la cabecera del informe
        With frmMain.ofdAbrir
            ' The open dialog is shared through frmMain, so its settings are reset here: clearing
            ' FileName drops any earlier choice, and FilterIndex 1 (one-based) selects the JPEG
            ' filter.
            .Title = "Añadir imagen al resumen del presupuesto"
            .FileName = ""
            .Filter = "Imágenes JPEG (*.jpg, *.jpeg)|*.jpg;*.jpeg|Imágenes BMP (*.bmp)|*.bmp|Todos los archivos (*.*)|*.*"
            .FilterIndex = 1
            .ShowReadOnly = False
            ' Cancel or an empty name leaves the current image untouched.
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            If .FileName = "" Then
                Exit Sub
            End If
            ' A missing file only shows an error and keeps the current image.
            If Not (ExisteArchivo(.FileName)) Then
                System.Windows.Forms.MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Else
                imagen = .FileName
                ' The old image is disposed only after the new one is assigned, so the PictureBox
                ' never holds a disposed image, and disposing it frees the file that
                ' Image.FromFile keeps open.
                Dim imagenAnterior As Image = pbImagenProyecto.Image
                pbImagenProyecto.Image = Image.FromFile(imagen)
                If imagenAnterior IsNot Nothing Then imagenAnterior.Dispose()
                pbImagenProyecto.Tag = .FileName
                pbImagenProyecto.Visible = True
            End If
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        frmReportRMoc.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The note forms disable this form on load and copy their text back into it on close.
        frmReportRMns.Show()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        frmReportRMni.Show()
    End Sub

End Class
