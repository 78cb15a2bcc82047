''' <summary>
''' Collects the options for the contradictory-price listing (numero_listado 14) of the concept on
''' the grid row selected in frmGrid1. Load flushes the budget data set and requires frmGrid1 open
''' with a row of 2 or more. It then calls modTools.DesactivarEntorno, restores the check options,
''' headers, footer, signatures and logo through frmReports, and restores the text fields from the
''' NORNEDOR settings. Continuar and Volver both save everything first; Continuar then closes and
''' builds the listing, while Volver reopens frmReports. However the form closes, FormClosed calls
''' modTools.ActivarEntorno. id_pc carries the concept id to the incidents editor.
''' </summary>
Public Class frmReportAP

    Private Sub frmReportAP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Hidden until the checks pass, as in the other listing dialogs.
            Me.Visible = False
            ' The pending budget changes are flushed before anything is read for the listing.
            modKernel.UpdateDataSetPMT()
            ' numero_listado is a shared global, set before the checks.
            numero_listado = 14

            ' The listing is built from the grid row selected in frmGrid1.
            If Not isOpen("frmGrid1") OrElse frmGrid1.FlexGrid.Row < 2 Then
                MessageBox.Show("Seleccione primero una partida del presupuesto.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            ' Called only after the row check passes; the matching ActivarEntorno runs in
            ' FormClosed.
            modTools.DesactivarEntorno()
            frmReports.CargarOpcion(cbOrden, "con_orden")
            frmReports.CargarOpcion(cbCodigo, "con_codigo")
            frmReports.CargarOpcion(cbTextoCorto, "con_textocorto")
            frmReports.CargarOpcion(cbTextoLargo, "con_textolargo")
            frmReports.CargarOpcion(cbLineasD, "con_lineasD")
            frmReports.CargarOpcion(cbLineasM, "con_lineasM")
            frmReports.CargarOpcion(cbIncidencias, "con_incidencias")
            frmReports.CargarOpcion(cbPrecios, "con_precios")
            frmReports.CargarOpcion(cbIndicesCap, "con_indicesCap")
            ' The contradictory price is the concept of the selected row.
            id_pc = CLng(frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "hijo"))
            tbCodigoPC.Text = pmt.Concepto(id_pc).GetDataCodigo
            ' The act number defaults to "1". The other text fields default to empty.
            tbNumeroActa.Text = GetSetting("NORNEDOR", "Variables", "numeroActa", "1")
            tbPrecioEnLetra.Text = GetSetting("NORNEDOR", "Variables", "precio_en_letra", "")
            tbMemoria.Text = GetSetting("NORNEDOR", "Variables", "memoriaExplicativa", "")
            tbNotaInferior.Text = GetSetting("NORNEDOR", "Variables", "notaInferior", "")
            frmReports.CargarCabeceras(cbCab1, cbCab2, cbCab3)
            frmReports.CargarPie(tbFecha, tbPag)
            frmReports.CargarFirmas(cbPieIzquierdo, cbPieCentral, cbPieDerecho)
            frmReports.CargarLogo(cbLogotipo)
            Me.Show()
        Catch ex As Exception
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportAP.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportAP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    Private Sub GuardarOpciones()
        frmReports.GuardarOpcion(cbOrden, "con_orden")
        frmReports.GuardarOpcion(cbCodigo, "con_codigo")
        frmReports.GuardarOpcion(cbTextoCorto, "con_textocorto")
        frmReports.GuardarOpcion(cbTextoLargo, "con_textolargo")
        frmReports.GuardarOpcion(cbLineasD, "con_lineasD")
        frmReports.GuardarOpcion(cbLineasM, "con_lineasM")
        frmReports.GuardarOpcion(cbIncidencias, "con_incidencias")
        frmReports.GuardarOpcion(cbPrecios, "con_precios")
        frmReports.GuardarOpcion(cbIndicesCap, "con_indicesCap")
        SaveSetting("NORNEDOR", "Variables", "numeroActa", tbNumeroActa.Text)
        ' The code in tbCodigoPC is stored as codigo_pc. On load, that box is refilled from the
        ' grid row, not from this setting.
        SaveSetting("NORNEDOR", "Variables", "codigo_pc", tbCodigoPC.Text)
        SaveSetting("NORNEDOR", "Variables", "precio_en_letra", tbPrecioEnLetra.Text)
        SaveSetting("NORNEDOR", "Variables", "memoriaExplicativa", tbMemoria.Text)
        SaveSetting("NORNEDOR", "Variables", "notaInferior", tbNotaInferior.Text)
        frmReports.GuardarCabeceras(cbCab1, cbCab2, cbCab3)
        frmReports.GuardarPie(tbFecha, tbPag)
        frmReports.GuardarFirmas(cbPieIzquierdo, cbPieCentral, cbPieDerecho)
        frmReports.GuardarLogo(cbLogotipo)
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' The listing reads the options back from pmt and the globals.
        GuardarOpciones()
        ' Closing first runs FormClosed and ActivarEntorno before the listing is built.
        Me.Close()
        modReports.CargarListado_PrecioContradictorio()
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        GuardarOpciones()
        Me.Close()
        ' The options are saved before returning, so frmReports and the next visit see them.
        frmReports.Show()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        frmLogo.Show()
        ' Opening the logo configuration also enables and ticks the logo option.
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

    ''' <summary>
    ''' Concept id of the contradictory price (IncidenciasPC.id_concepto).
    ''' </summary>
    Private id_pc As Long

    ''' <summary>
    ''' frmIncidencias edits the incidents of this price; it disables this dialog while open.
    ''' </summary>
    Private Sub btIncidencias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btIncidencias.Click
        ' id_pc must be set before LeerIncidencias, which reads the incidents of that concept.
        frmIncidencias.id_pc = id_pc
        frmIncidencias.LeerIncidencias()
    End Sub
End Class
