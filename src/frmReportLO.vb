''' <summary>
''' Collects the options for the observations listing run by modReports.CargarListado_Observaciones.
''' It follows the usual order: Load checks that the budget has chapters, disables the environment,
''' restores the range, the document type and the option boxes, and shows the form. It adds boxes
''' for observations, attachments, chapter indexes and listing all items. GuardarOpciones writes
''' every control back under the same keys, and it has to run before Close, because the listing
''' reads only the saved values. FormClosed re-enables the environment.
''' </summary>
Public Class frmReportLO

    Private Sub frmReportLO_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Hidden until the checks pass, as in the other listing dialogs.
            Me.Visible = False
            modKernel.UpdateDataSetPMT()
            ' numero_listado is a shared value and is set before the check, so it changes even
            ' when the dialog then closes.
            numero_listado = 11

            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The queued close still raises FormClosed, which calls ActivarEntorno although
                ' DesactivarEntorno was skipped.
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            ' Disabled only once the budget check passes; every close path, including errors,
            ' re-enables it through FormClosed.
            modTools.DesactivarEntorno()
            frmReports.CargarCapitulos(cbDesde, cbHasta, rbCapitulos, rbSeleccion)
            ' Only "TIPO" checks rbTipo, and on save any other state becomes "REAL".
            rbTipo.Checked = (tipo_listado = "TIPO")
            frmReports.CargarOpcion(cbObservaciones, "con_observaciones")
            frmReports.CargarOpcion(cbAdjuntos, "con_adjuntos")
            frmReports.CargarOpcion(cbTextoLargo, "con_textolargo")
            frmReports.CargarOpcion(cbPrecios, "con_precios")
            frmReports.CargarOpcion(cbLineas, "con_lineas")
            frmReports.CargarOpcion(cbIndicesCap, "con_indicesCap")
            ' The all-items option uses the key todas_partidas, without the con_ prefix of the
            ' other options, and is saved under that same key.
            frmReports.CargarOpcion(cbTodasPartidas, "todas_partidas")
            frmReports.CargarCabeceras(cbCab1, cbCab2, cbCab3)
            frmReports.CargarPie(tbFecha, tbPag)
            frmReports.CargarLogo(cbLogotipo)
            Me.Show()
        Catch ex As Exception
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            ' The error only goes to the log, and the form closes without showing a message.
            AddLog("frmReportLO.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportLO_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    Private Sub GuardarOpciones()
        frmReports.GuardarAlcance(rbTodos, rbCapitulos, cbDesde, cbHasta)
        ' tipo_listado is shared, so choosing the type here also changes what the other listing
        ' dialogs show next time.
        tipo_listado = If(rbTipo.Checked, "TIPO", "REAL")
        frmReports.GuardarOpcion(cbObservaciones, "con_observaciones")
        frmReports.GuardarOpcion(cbAdjuntos, "con_adjuntos")
        frmReports.GuardarOpcion(cbTextoLargo, "con_textolargo")
        frmReports.GuardarOpcion(cbPrecios, "con_precios")
        frmReports.GuardarOpcion(cbLineas, "con_lineas")
        frmReports.GuardarOpcion(cbIndicesCap, "con_indicesCap")
        frmReports.GuardarOpcion(cbTodasPartidas, "todas_partidas")
        frmReports.GuardarCabeceras(cbCab1, cbCab2, cbCab3)
        frmReports.GuardarPie(tbFecha, tbPag)
        frmReports.GuardarLogo(cbLogotipo)
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' The listing reads the options back from pmt and the globals.
        GuardarOpciones()
        Me.Close()
        ' Closing first means FormClosed re-enables the environment before
        ' CargarListado_Observaciones runs.
        modReports.CargarListado_Observaciones()
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        GuardarOpciones()
        ' Volver also saves, so frmReports and a reopened dialog keep these choices.
        Me.Close()
        frmReports.Show()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Cancel keeps the previously stored options.
        Me.Close()
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        frmLogo.Show()
        ' Because frmLogo.Show returns at once, the logo option is switched on before anything is
        ' configured there.
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

    Private Sub rbCapitulos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCapitulos.CheckedChanged
        ' The range combos can be edited only while rbCapitulos is checked.
        cbDesde.Enabled = rbCapitulos.Checked
        cbHasta.Enabled = rbCapitulos.Checked
    End Sub
End Class
