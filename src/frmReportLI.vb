''' <summary>
''' Sets the options for modReports.CargarListado_Imagenes. It offers a chapter range and a number
''' of pictures per row, and has no header, footer, margin or logo controls. Load closes the dialog
''' when the budget has no chapters. Otherwise it disables the environment and restores the
''' controls. The per-row count is read from and saved to the budget under formato_imagenes, while
''' the other options go through the frmReports helpers. GuardarOpciones must run before Close, and
''' FormClosed re-enables the environment.
''' </summary>
Public Class frmReportLI

    Private Sub frmReportLI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Hidden until the checks pass, as in the other listing dialogs.
            Me.Visible = False
            modKernel.UpdateDataSetPMT()
            ' The shared listing number is assigned before the empty check, so it changes even
            ' when the dialog closes.
            numero_listado = 17

            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            modTools.DesactivarEntorno()
            frmReports.CargarCapitulos(cbDesde, cbHasta, rbCapitulos, rbSeleccion)
            ' The code option is the only call here that passes a third argument, "SI", to
            ' CargarOpcion; the others use the two-argument form.
            frmReports.CargarOpcion(cbCodigos, "con_codigos", "SI")
            frmReports.CargarOpcion(cbTextoCorto, "con_textocorto")
            frmReports.CargarOpcion(cbTextoLargo, "con_textolargo")
            frmReports.CargarOpcion(cbPrecios, "con_precios")
            frmReports.CargarOpcion(cbTituloImagen, "con_titulo_imagen")
            ' formato_imagenes is the number of pictures per row, 1 to 4.
            cbbFormato.Items.AddRange(New String() {"1", "2", "3", "4"})
            ' A stored value outside the list, for example "7", matches no item, so SelectedIndex
            ' stays at -1 and the next statement selects index 1, which is "2".
            cbbFormato.Text = pmt.GetOtrosDatos("formato_imagenes", "2")
            If cbbFormato.SelectedIndex < 0 Then cbbFormato.SelectedIndex = 1
            Me.Show()
        Catch ex As Exception
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportLI.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportLI_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    Private Sub GuardarOpciones()
        frmReports.GuardarAlcance(rbTodos, rbCapitulos, cbDesde, cbHasta)
        frmReports.GuardarOpcion(cbCodigos, "con_codigos")
        frmReports.GuardarOpcion(cbTextoCorto, "con_textocorto")
        frmReports.GuardarOpcion(cbTextoLargo, "con_textolargo")
        frmReports.GuardarOpcion(cbPrecios, "con_precios")
        frmReports.GuardarOpcion(cbTituloImagen, "con_titulo_imagen")
        ' The combo text is saved to the budget as it stands, so the value Load checks next time
        ' is one of the four listed.
        pmt.UpdateOtrosDatos("formato_imagenes", cbbFormato.Text)
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' The listing reads the options back from pmt and the globals.
        GuardarOpciones()
        Me.Close()
        ' The options are saved and the form closed before CargarListado_Imagenes reads them.
        modReports.CargarListado_Imagenes()
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Cancel closes without saving, including the per-row count.
        Me.Close()
    End Sub

    Private Sub rbCapitulos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCapitulos.CheckedChanged
        ' The range combos follow rbCapitulos, so they are disabled under any other scope.
        cbDesde.Enabled = rbCapitulos.Checked
        cbHasta.Enabled = rbCapitulos.Checked
    End Sub
End Class
