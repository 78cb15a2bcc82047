''' <summary>
''' Sets the options for the detail listing of a single budget line, which
''' modReports.CargarListado_DetallesPartida builds from the row selected in frmGrid1. Load refuses
''' to open unless frmGrid1 is open and its current row is 2 or higher. Besides the usual options,
''' headers, footer and logo, it loads signature combos and an image path kept in user settings.
''' GuardarOpciones writes all of these back and must run before Close, because the listing reads
''' the saved values. FormClosed re-enables the environment that Load disabled.
''' </summary>
Public Class frmReportIP

    Private Sub frmReportIP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Hidden until the checks pass, as in the other listing dialogs.
            Me.Visible = False
            modKernel.UpdateDataSetPMT()
            ' The shared listing number is set even when the grid check below rejects the request.
            numero_listado = 12

            ' The listing is built from the grid row selected in frmGrid1.
            If Not isOpen("frmGrid1") OrElse frmGrid1.FlexGrid.Row < 2 Then
                ' OrElse reads FlexGrid.Row only when frmGrid1 is open, and Row values of 0 or 1
                ' are treated as no line selected.
                MessageBox.Show("Seleccione primero una partida del presupuesto.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            ' The environment is disabled only after the grid check; FormClosed undoes it on every
            ' close path.
            modTools.DesactivarEntorno()
            frmReports.CargarOpcion(cbTituloCapitulo, "con_titulo_capitulo")
            frmReports.CargarOpcion(cbOrden, "con_orden")
            frmReports.CargarOpcion(cbCodigo, "con_codigo")
            frmReports.CargarOpcion(cbTextoCorto, "con_textocorto")
            frmReports.CargarOpcion(cbTextoLargo, "con_textolargo")
            frmReports.CargarOpcion(cbLineasD, "con_lineasD")
            frmReports.CargarOpcion(cbLineasM, "con_lineasM")
            frmReports.CargarOpcion(cbLineasC, "con_lineasC")
            frmReports.CargarOpcion(cbPrecios, "con_precios")
            frmReports.CargarOpcion(cbIndicesCap, "con_indicesCap")
            frmReports.CargarOpcion(cbImagen, "con_imagen")
            ' The image path is a per-user setting under Variables, not a budget value, so it
            ' carries over between budgets.
            tbImagen.Text = GetSetting("NORNEDOR", "Variables", "imgRuta", "")
            frmReports.CargarCabeceras(cbCab1, cbCab2, cbCab3)
            frmReports.CargarPie(tbFecha, tbPag)
            ' Among the dialogs here, only this one loads and saves the three footer signature
            ' combos.
            frmReports.CargarFirmas(cbPieIzquierdo, cbPieCentral, cbPieDerecho)
            frmReports.CargarLogo(cbLogotipo)
            Me.Show()
        Catch ex As Exception
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportIP.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportIP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    Private Sub GuardarOpciones()
        frmReports.GuardarOpcion(cbTituloCapitulo, "con_titulo_capitulo")
        frmReports.GuardarOpcion(cbOrden, "con_orden")
        frmReports.GuardarOpcion(cbCodigo, "con_codigo")
        frmReports.GuardarOpcion(cbTextoCorto, "con_textocorto")
        frmReports.GuardarOpcion(cbTextoLargo, "con_textolargo")
        frmReports.GuardarOpcion(cbLineasD, "con_lineasD")
        frmReports.GuardarOpcion(cbLineasM, "con_lineasM")
        frmReports.GuardarOpcion(cbLineasC, "con_lineasC")
        frmReports.GuardarOpcion(cbPrecios, "con_precios")
        frmReports.GuardarOpcion(cbIndicesCap, "con_indicesCap")
        frmReports.GuardarOpcion(cbImagen, "con_imagen")
        ' The path is saved as typed, even when the image option is unchecked.
        SaveSetting("NORNEDOR", "Variables", "imgRuta", tbImagen.Text)
        frmReports.GuardarCabeceras(cbCab1, cbCab2, cbCab3)
        frmReports.GuardarPie(tbFecha, tbPag)
        frmReports.GuardarFirmas(cbPieIzquierdo, cbPieCentral, cbPieDerecho)
        frmReports.GuardarLogo(cbLogotipo)
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' The listing reads the options back from pmt and the globals.
        GuardarOpciones()
        Me.Close()
        ' Because the dialog is already closed, FormClosed re-enables the environment before the
        ' listing is built.
        modReports.CargarListado_DetallesPartida()
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        GuardarOpciones()
        ' Volver also saves, so the options and the image path survive going back to frmReports.
        Me.Close()
        frmReports.Show()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Cancel leaves the stored options and the image path unchanged.
        Me.Close()
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        frmLogo.Show()
        ' Because frmLogo.Show does not wait, the logo option is switched on at the moment the
        ' logo form opens.
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

    Private Sub btImagen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImagen.Click
        ' frmMain's open dialog is shared, so the title, filter and file name are reset here to
        ' clear what another caller left.
        With frmMain.ofdAbrir
            .Title = "Seleccione la imagen"
            .Filter = "Imágenes (*.jpg;*.png;*.bmp;*.gif)|*.jpg;*.png;*.bmp;*.gif"
            .FileName = ""
            ' Cancelling, or coming back with an empty name, keeps the earlier path and leaves the
            ' image option unchanged.
            If .ShowDialog = DialogResult.OK AndAlso .FileName <> "" Then
                tbImagen.Text = .FileName
                ' Choosing a file switches the image option on, so the picture is printed without
                ' another click.
                cbImagen.Checked = True
            End If
        End With
    End Sub
End Class
