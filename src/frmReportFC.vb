''' <summary>
''' Prepares an invoice for modReports.CargarListado_Factura. CamposFactura pairs each text box with
''' its key, and both Load and GuardarOpciones walk that one list. Load reads each value from the
''' budget under "factura." plus the key, and GuardarOpciones writes it back the same way. The two
''' notes and the total-in-words flag live in user settings under "NORNEDOR" rather than in the
''' budget. Load also sets capitulo_inicial and capitulo_final to the full chapter range, because
''' this dialog has no range controls.
''' </summary>
Public Class frmReportFC

    Private Sub frmReportFC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Hidden until the checks pass, as in the other listing dialogs.
            Me.Visible = False
            modKernel.UpdateDataSetPMT()
            ' The shared listing number is assigned before the empty-budget check, so it changes
            ' even if the dialog closes.
            numero_listado = 16

            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            modTools.DesactivarEntorno()
            ' cbTotalEnLetra is loaded twice, first here and again from the Variables setting
            ' further down; the later assignment is the one the box ends up with.
            frmReports.CargarOpcion(cbTotalEnLetra, "con_total_letra16")
            ' The invoice data is kept in the budget under factura.*, the notes per user.
            For Each par As Object() In CamposFactura()
                ' Element 0 of each pair is the TextBox and element 1 is its key, and a key with
                ' nothing stored leaves the box empty.
                CType(par(0), TextBox).Text = pmt.GetOtrosDatos("factura." & CStr(par(1)), "")
            Next
            ' An empty invoice date is filled with today's date in the current culture's short
            ' format, and it is saved as text with the other fields.
            If tbFechaFactura.Text = "" Then tbFechaFactura.Text = Now.ToShortDateString
            cbTotalEnLetra.Checked = GetSetting("NORNEDOR", "Variables", "con_total_letra16", "NO") = "SI"
            tbNotaSuperior.Text = GetSetting("NORNEDOR", "Facturas", "notaSuperior", "")
            tbNotaInferior.Text = GetSetting("NORNEDOR", "Facturas", "notaInferior", "")
            ' The listing walks every chapter; the range only drives the progress bar.
            capitulo_inicial = 1
            ' With five chapters, for example, the range is 1 to 5.
            capitulo_final = pmt.numeroCapitulos
            frmReports.CargarLogo(cbLogotipo)
            Me.Show()
        Catch ex As Exception
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportFC.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportFC_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    Private Sub GuardarOpciones()
        frmReports.GuardarOpcion(cbTotalEnLetra, "con_total_letra16")
        For Each par As Object() In CamposFactura()
            ' Every box is written back, empty ones too, so clearing a field also clears its
            ' stored value.
            pmt.UpdateOtrosDatos("factura." & CStr(par(1)), CType(par(0), TextBox).Text)
        Next
        ' The flag is stored as "SI" or "NO", which matches the comparison Load makes when reading
        ' it back.
        SaveSetting("NORNEDOR", "Variables", "con_total_letra16", If(cbTotalEnLetra.Checked, "SI", "NO"))
        SaveSetting("NORNEDOR", "Facturas", "notaSuperior", tbNotaSuperior.Text)
        SaveSetting("NORNEDOR", "Facturas", "notaInferior", tbNotaInferior.Text)
        frmReports.GuardarLogo(cbLogotipo)
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' The listing reads the options back from pmt and the globals.
        GuardarOpciones()
        ' The budget fields are saved and the form is closed before the invoice listing is built
        ' from them.
        Me.Close()
        modReports.CargarListado_Factura()
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        GuardarOpciones()
        ' Volver saves the invoice data as well, so the fields are kept when the dialog is opened
        ' again.
        Me.Close()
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
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

    Private Function CamposFactura() As Object()()
        ' A new invoice field needs only a new pair here, and load and save both pick it up.
        Return New Object()() {New Object() {tbNumero, "numero"}, New Object() {tbFechaFactura, "fecha"}, _
            New Object() {tbReferencia, "referencia"}, New Object() {tbCliente, "cliente"}, _
            New Object() {tbDatosCliente, "datos_cliente"}, New Object() {tbDatosEmisor, "datos_emisor"}, _
            New Object() {tbAsunto, "asunto"}, New Object() {tbTipoObra, "tipo_obra"}, _
            New Object() {tbEmplazamiento, "emplazamiento"}, New Object() {tbFormaPago, "forma_pago"}, _
            New Object() {tbPiePagina, "pie_pagina"}}
    End Function
End Class
