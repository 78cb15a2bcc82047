''' <summary>
''' Collects the print options for the time-plan report (listing slot 9) and stores them both in the
''' budget's own data (pmt.GetOtrosDatos/UpdateOtrosDatos) and in the user settings store
''' (GetSetting/SaveSetting, keys ending in "9"). Load fills every control from those two sources
''' and stays hidden until it finishes. The percentage text boxes keep private Decimal fields
''' current on each edit, and GuardarOpciones writes fields and checkbox states back when Continue
''' is pressed, before the report listing is loaded. Certified monthly amounts are written to pmt as
''' soon as they are typed, not in GuardarOpciones. The isOpening flag keeps the month and duration
''' handlers idle until Load has finished, so filling the combos does not rebuild lists or overwrite
''' stored amounts.
''' </summary>
Public Class frmReportPT

    ''' <summary>
    ''' Stays True until the end of Load. While it is True, the cbMes, tbImporte, cbTamañoPlanning
    ''' and tbDuracionProyecto handlers return at once.
    ''' </summary>
    Private isOpening As Boolean = True
    ''' <summary>
    ''' These mirror tbGG, tbBI, tbIC, tbBaja and tbNP and are set by their TextChanged handlers,
    ''' with 0 for blank or non-numeric text. GuardarOpciones saves these values, not the raw text,
    ''' so a blank box is stored as "0".
    ''' </summary>
    Private gg, bi, ic, baja, np As Decimal
    ''' <summary>
    ''' Planning length in months, derived from the project start and end dates with a minimum of 1.
    ''' It is replaced whenever tbDuracionProyecto holds a valid positive integer.
    ''' </summary>
    Private duracion_meses As Integer

    Private Sub frmReportPT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Seleccion del MDI parent, donde se visualizara el Informe
        Try
            ' Keeps the form hidden while its controls are filled; Show() at the end of the Try
            ' reveals it.
            Visible = False
            UpdateDataSetPMT()

            ' Selects this report's slot in the shared pagina_listado array. The settings keys use
            ' the same "9" suffix.
            numero_listado = 9

            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If

            DesactivarEntorno()

            ' On first use every content option defaults to checked except certified amounts,
            ' which defaults to "NO". Only the exact text "SI" counts as checked.
            cbImportes.Checked = (GetSetting("NORNEDOR", "Variables", "con_importes9", "SI") = "SI")
            cbFechas.Checked = (GetSetting("NORNEDOR", "Variables", "con_fechas9", "SI") = "SI")
            cbHitos.Checked = (GetSetting("NORNEDOR", "Variables", "con_hitos9", "SI") = "SI")
            cbPorcentajes.Checked = (GetSetting("NORNEDOR", "Variables", "con_porcentajes9", "SI") = "SI")
            cbImportesCertificados.Checked = (GetSetting("NORNEDOR", "Variables", "con_certs9", "NO") = "SI")

            'Si se quiere reimprimir la última selección o todas las fichas de usuario para las imágenes del logo ...
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                cbLogotipo.Enabled = (GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> "")
            Else
                cbLogotipo.Enabled = (pmt.GetOtrosDatos("imagenLogo", "") <> "")
            End If
            ' The saved choice is restored only when a logo exists. Otherwise the box is forced
            ' off, so GuardarOpciones will store "NO".
            If cbLogotipo.Enabled Then
                cbLogotipo.Checked = (GetSetting("NORNEDOR", "Variables", "con_logo9", "SI") = "SI")
            Else
                cbLogotipo.Checked = False
            End If

            'Opciones de la Cabecera
            cbCab1.Items.Add(GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", ""))
            cbCab2.Items.Add(GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", ""))
            cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
            cbCab2.Text = pmt.GetOtrosDatos("cab2", "")

            cbCab3.Items.Add(pmt.titulo)
            Dim sCabecera As String = pmt.GetOtrosDatos("NombreCabecera", "")
            If sCabecera <> "" Then
                ' "#Null#" marks a title header that the user deliberately left blank
                ' (GuardarOpciones writes it for empty text). A missing value instead falls back
                ' to the budget title.
                If sCabecera = "#Null#" Then
                    cbCab3.Text = ""
                Else
                    cbCab3.Text = sCabecera
                End If
            Else
                cbCab3.Text = pmt.titulo
            End If

            'Opciones de Lugar y Fecha
            tbFecha.Text = pmt.GetOtrosDatos("fecha", (CStr(Date.Now.Day) & " de " & StrConv(MonthName(Date.Now.Month), VbStrConv.ProperCase) & " de " & CStr(Date.Now.Year)))
            ' Reuses the page number remembered for this listing during the session; 0 or less
            ' means none was set, so the page starts at 1.
            If pagina_listado(numero_listado) > 0 Then
                tbPag.Text = CStr(pagina_listado(numero_listado))
            Else
                tbPag.Text = "1"
            End If

            'Opciones de Contrata
            tbGG.Text = pmt.GetOtrosDatos("GG", "")
            ' A stored "0" is shown as an empty box. TextChanged still turns the empty text into
            ' 0, so saving it again stores "0".
            If tbGG.Text = "0" Then tbGG.Text = ""
            tbBI.Text = pmt.GetOtrosDatos("BI", "")
            If tbBI.Text = "0" Then tbBI.Text = ""
            tbIC.Text = pmt.GetOtrosDatos("IVA", "")
            If tbIC.Text = "0" Then tbIC.Text = ""
            tbBaja.Text = pmt.GetOtrosDatos("BAJA", "")
            If tbBaja.Text = "0" Then tbBaja.Text = ""
            ' "Nuevo porcentaje" acts as a grey placeholder, which GotFocus clears. Any other
            ' stored label is shown in black.
            tbNuevoPorcentaje.Text = pmt.GetOtrosDatos("textoNP", "Nuevo porcentaje")
            If tbNuevoPorcentaje.Text = "Nuevo porcentaje" Then
                tbNuevoPorcentaje.ForeColor = Color.DimGray
            Else
                tbNuevoPorcentaje.ForeColor = Color.Black
            End If
            tbNP.Text = pmt.GetOtrosDatos("NP", "")
            If tbNP.Text = "0" Then tbNP.Text = ""

            'Opciones del plan de tiempos
            Dim fecha1 As Date = pmt.GetOtrosDatos("fechaInicioObra", CStr(Date.MinValue))
            Dim fecha2 As Date = pmt.GetOtrosDatos("fechaFinObra", CStr(Date.MinValue))
            ' Days divided by 30, plus one, rounded by CInt to the nearest even integer on a tie.
            ' For example, 45 days gives 2.5, which becomes 2, while 75 days gives 3.5, which
            ' becomes 4. When both dates are missing the span is 0 days, giving 1.
            duracion_meses = CInt(fecha2.Subtract(fecha1).TotalDays / 30 + 1)
            ' An end date before the start date gives a zero or negative result, which is clamped
            ' to 1.
            If duracion_meses < 1 Then duracion_meses = 1
            tbDuracionProyecto.Text = CStr(duracion_meses)

            cbTamañoPlanning.Items.Add("6")
            cbTamañoPlanning.Items.Add("12")
            cbTamañoPlanning.Items.Add("18")
            cbTamañoPlanning.Items.Add("24")
            cbTamañoPlanning.Text = "24"

            ' The stored value is either "según_proyecto" or a month count; empty means 24. A
            ' non-numeric count makes CInt throw, which is caught below and closes the form.
            Dim s As String = pmt.GetOtrosDatos("duracionPredeterminada", "24")
            If s = "" Then s = "24"
            If s = "según_proyecto" Then
                rbTamañoProyecto.Checked = True
                cbTamañoPlanning.Enabled = False
                ' The month selector lists months 1 to N, where N is the project duration or the
                ' predetermined size.
                For i As Integer = 1 To duracion_meses
                    cbMes.Items.Add(i)
                Next
            Else
                rbTamañoPredeterminado.Checked = True
                cbTamañoPlanning.Text = s
                For i As Integer = 1 To CInt(s)
                    cbMes.Items.Add(i)
                Next
            End If

            gbImpCert.Visible = cbImportesCertificados.Checked
            ' Because isOpening is still True, this selection does not load month 1's certified
            ' amount into tbImporte.
            cbMes.SelectedIndex = 0

            Show()
            ' From here on, the month and duration handlers react to changes.
            isOpening = False

        Catch ex As Exception
            ' Any failure while loading closes the form and logs the message, prefixed with the
            ' method name.
            Close()
            AddLog("frmReportPT.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportPT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Runs on every way out (Cancel, Back, Continue, a Load error, or an empty budget) and
        ' re-enables what Load disabled through DesactivarEntorno.
        ActivarEntorno()
    End Sub

    Private Sub cbImportesCertificados_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbImportesCertificados.Click
        gbImpCert.Visible = cbImportesCertificados.Checked
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    Private Sub btAtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAtras.Click
        ' Returns to the planning form without saving any option from this form.
        Close()
        frmTimePlanning.Show()
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' Options are stored first so they are already in pmt and the settings when
        ' CargarListado_PlanTiempos runs. Close comes before it, so ActivarEntorno has already
        ' run.
        GuardarOpciones()
        Close()
        CargarListado_PlanTiempos()
    End Sub

    ''' <summary>
    ''' Most options are written twice: to the budget data under an unsuffixed key, and to the user
    ''' settings under a "9"-suffixed key that Load reads as the default for the next time.
    ''' </summary>
    Private Sub GuardarOpciones()
        'Opciones de Contenido
        If cbImportes.Checked Then
            pmt.UpdateOtrosDatos("con_importes", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_importes9", "SI")
        Else
            pmt.UpdateOtrosDatos("con_importes", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_importes9", "NO")
        End If
        If cbFechas.Checked Then
            pmt.UpdateOtrosDatos("con_fechas", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_fechas9", "SI")
        Else
            pmt.UpdateOtrosDatos("con_fechas", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_fechas9", "NO")
        End If
        If cbHitos.Checked Then
            pmt.UpdateOtrosDatos("con_hitos", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_hitos9", "SI")
        Else
            pmt.UpdateOtrosDatos("con_hitos", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_hitos9", "NO")
        End If
        If cbPorcentajes.Checked Then
            pmt.UpdateOtrosDatos("con_porcentajes", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes9", "SI")
        Else
            pmt.UpdateOtrosDatos("con_porcentajes", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes9", "NO")
        End If


        'Opciones de Cabecera
        Dim cab1 As String = cbCab1.Text.Replace("'", ".")
        Dim cab2 As String = cbCab2.Text.Replace("'", ".")
        Dim cab3 As String = cbCab3.Text.Replace("'", ".")
        ' GuardarCabeceras receives the already cleaned header texts.
        GuardarCabeceras(cab1, cab2)
        pmt.UpdateOtrosDatos("cab1", cab1)
        pmt.UpdateOtrosDatos("cab2", cab2)
        ' The sentinel keeps an intentionally blank title distinct from a missing one, which Load
        ' would replace with the budget title.
        If cab3 = "" Then cab3 = "#Null#"
        pmt.UpdateOtrosDatos("NombreCabecera", cab3)

        'Opciones de Fecha y Página
        Dim fch As String = tbFecha.Text.Replace("'", ".")
        SaveSetting("NORNEDOR", "Variables", "UltFecha", fch)
        pmt.UpdateOtrosDatos("fecha", fch)
        Dim pgn As String = tbPag.Text
        ' An invalid page becomes "1" for pmt and pagina_listado. The settings entry below
        ' receives the text box content as typed.
        If Not esValidaPagina(pgn) Then pgn = "1"
        pagina_listado(numero_listado) = CInt(pgn)
        pmt.UpdateOtrosDatos("pagina", pgn)
        SaveSetting("NORNEDOR", "Variables", "pagina9", tbPag.Text)

        'Logos
        If cbLogotipo.Checked Then
            pmt.UpdateOtrosDatos("con_logo", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_logo9", "SI")
            ' Copies the budget's logo alignment and scale into the settings, with defaults
            ' "Izqierda" and "100".
            SaveSetting("NORNEDOR", "Variables", "imgLogoAlign9", pmt.GetOtrosDatos("imgLogoAlign", "Izqierda"))
            SaveSetting("NORNEDOR", "Variables", "imgLogoEscala9", pmt.GetOtrosDatos("imgLogoEscala", "100"))
        Else
            pmt.UpdateOtrosDatos("con_logo", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_logo9", "NO")
        End If

        'Opciones de Contrata
        pmt.UpdateOtrosDatos("GG", CStr(gg))
        SaveSetting("NORNEDOR", "Variables", "porcentajeGG", CStr(gg))
        pmt.UpdateOtrosDatos("BI", CStr(bi))
        SaveSetting("NORNEDOR", "Variables", "porcentajeBI", CStr(bi))
        pmt.UpdateOtrosDatos("IVA", CStr(ic))
        SaveSetting("NORNEDOR", "Variables", "porcentajeIC", CStr(ic))
        pmt.UpdateOtrosDatos("BAJA", CStr(baja))
        SaveSetting("NORNEDOR", "Variables", "porcentajeBAJA", CStr(baja))
        pmt.UpdateOtrosDatos("NP", CStr(np))
        SaveSetting("NORNEDOR", "Variables", "porcentajeNP", CStr(np))
        pmt.UpdateOtrosDatos("textoNP", tbNuevoPorcentaje.Text)
        SaveSetting("NORNEDOR", "Variables", "textoNP", tbNuevoPorcentaje.Text)

        'Opciones del plan de tiempos
        If rbTamañoProyecto.Checked Then
            pmt.UpdateOtrosDatos("durPlanning", CStr(duracion_meses))
            pmt.UpdateOtrosDatos("duracionPredeterminada", "según_proyecto")
            SaveSetting("NORNEDOR", "Variables", "durPlanning", CStr(duracion_meses))
        Else
            pmt.UpdateOtrosDatos("durPlanning", cbTamañoPlanning.Text)
            pmt.UpdateOtrosDatos("duracionPredeterminada", cbTamañoPlanning.Text)
            SaveSetting("NORNEDOR", "Variables", "durPlanning", cbTamañoPlanning.Text)
        End If

        ' This global is taken from the checkbox on each save and is not written to pmt or the
        ' settings.
        usar_tiemposNORNEDOR = cbTiemposNORNEDOR.Checked

        If cbImportesCertificados.Checked Then
            pmt.UpdateOtrosDatos("con_certs", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_certs9", "SI")
        Else
            pmt.UpdateOtrosDatos("con_certs", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_certs9", "NO")
        End If
    End Sub

    Private Sub rbTamañoProyecto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTamañoProyecto.Click
        ' The two radio buttons decide which duration input is editable.
        tbDuracionProyecto.Enabled = True
        cbTamañoPlanning.Enabled = False
    End Sub

    Private Sub rbTamañoPredeterminado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTamañoPredeterminado.Click
        tbDuracionProyecto.Enabled = False
        cbTamañoPlanning.Enabled = True
    End Sub

    Private Sub tbNuevoPorcentaje_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoPorcentaje.GotFocus
        tbNuevoPorcentaje.ForeColor = Color.Black
        ' Clears the placeholder only if it is still untouched, so real text survives refocusing.
        If tbNuevoPorcentaje.Text = "Nuevo porcentaje" Then tbNuevoPorcentaje.Text = ""
    End Sub

    Private Sub tbGG_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGG.Enter
        ' Selecting all on entry means typing replaces the value instead of appending to it.
        tbGG.SelectAll()
    End Sub

    Private Sub tbGG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbGG.KeyDown
        ' Down arrow acts as Tab to reach the next field. Unlike the other percentage boxes, this
        ' one does not handle Up.
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
    End Sub

    Private Sub tbGG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbGG.KeyPress
        ' Both '.' and ',' are turned into simbolo_decimal, and a second separator is swallowed.
        ' For example, typing "12,5" when simbolo_decimal is "." gives "12.5", and a further ","
        ' is ignored. Pasted text is not filtered here.
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbGG.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbGG_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbGG.TextChanged
        ' Empty or non-numeric text, including a lone separator, counts as 0.
        If Not IsNumeric(tbGG.Text) Then
            gg = 0
        Else
            gg = TDec(tbGG.Text)
        End If
    End Sub

    Private Sub tbBI_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBI.Enter
        tbBI.SelectAll()
    End Sub

    Private Sub tbBI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBI.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    ''' <summary>
    ''' Same separator handling as tbGG.
    ''' </summary>
    Private Sub tbBI_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbBI.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbBI.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same conversion as tbGG, feeding bi.
    ''' </summary>
    Private Sub tbBI_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbBI.TextChanged
        If Not IsNumeric(tbBI.Text) Then
            bi = 0
        Else
            bi = TDec(tbBI.Text)
        End If
    End Sub

    Private Sub tbIC_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIC.Enter
        tbIC.SelectAll()
    End Sub

    Private Sub tbIC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbIC.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbIC_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbIC.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbIC.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbIC_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbIC.TextChanged
        If Not IsNumeric(tbIC.Text) Then
            ic = 0
        Else
            ic = TDec(tbIC.Text)
        End If
    End Sub

    Private Sub tbBaja_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBaja.Enter
        tbBaja.SelectAll()
    End Sub

    Private Sub tbBaja_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBaja.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbBaja_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbBaja.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbBaja.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbBaja_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbBaja.TextChanged
        If Not IsNumeric(tbBaja.Text) Then
            baja = 0
        Else
            baja = TDec(tbBaja.Text)
        End If
    End Sub

    Private Sub tbNP_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP.Enter
        tbNP.SelectAll()
    End Sub

    Private Sub tbNP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNP.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbNP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbNP.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbNP.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbNP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNP.TextChanged
        If Not IsNumeric(tbNP.Text) Then
            np = 0
        Else
            np = TDec(tbNP.Text)
        End If
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Closes without saving options. Certified amounts typed in tbImporte have already been
        ' written to pmt.
        Close()
    End Sub

    Private Sub cbMes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMes.SelectedIndexChanged
        If isOpening Then Exit Sub

        ' Certified amounts are kept as one keyed text in the budget data, one entry per "MES n".
        ' A stored "1234.5" is shown as "1234.50"; a missing entry leaves the box empty.
        Dim importesCertificados As String = pmt.GetOtrosDatos("importesCertificados", "")
        Dim importe As String = GetValueXML(importesCertificados, "MES " & cbMes.Text)
        If importe <> "" Then
            tbImporte.Text = Format(TDec(importe), "0.00")
        Else
            tbImporte.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Setting tbImporte.Text from the month selector also fires this handler. This re-stores the
    ''' shown value, so selecting a month with no amount stores 0 for it.
    ''' </summary>
    Private Sub tbImporte_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbImporte.TextChanged
        If isOpening Then Exit Sub

        Dim importe As Decimal
        ' Blank or non-numeric text is stored as 0, not removed.
        If Not IsNumeric(tbImporte.Text) Then
            importe = 0
        Else
            importe = TDec(tbImporte.Text)
        End If

        Dim importesCertificados As String = pmt.GetOtrosDatos("importesCertificados", "")
        ' The updated text is written back at once, so the amount persists even if the form is
        ' cancelled.
        SetValueXML(importesCertificados, "/MES " & cbMes.Text & "/", importe.ToString)
        pmt.UpdateOtrosDatos("importesCertificados", importesCertificados)
    End Sub

    Private Sub cbTamañoPlanning_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTamañoPlanning.SelectedIndexChanged
        If isOpening Then Exit Sub

        ' Rebuilds months 1 to N for the new size. Selecting index 0 then loads month 1's amount
        ' through the cbMes handler.
        cbMes.Items.Clear()
        For i As Integer = 1 To CInt(cbTamañoPlanning.Text)
            cbMes.Items.Add(i)
        Next
        cbMes.SelectedIndex = 0

        cbTamañoPlanning.Focus()
    End Sub

    Private Sub tbDuracionProyecto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDuracionProyecto.TextChanged
        If isOpening Then Exit Sub

        Dim meses As Integer
        ' Text that is not an integer, or is below 1 (such as "0" or "abc"), is ignored and the
        ' previous duration and month list are kept. "18" rebuilds months 1 to 18.
        If Not Integer.TryParse(tbDuracionProyecto.Text, meses) OrElse meses < 1 Then Exit Sub
        duracion_meses = meses

        cbMes.Items.Clear()
        For i As Integer = 1 To duracion_meses
            cbMes.Items.Add(i)
        Next
        cbMes.SelectedIndex = 0

        cbTamañoPlanning.Focus()
    End Sub

    ''' <summary>
    ''' Offers up to four saved options per header combo, skipping empty ones, then applies the same
    ''' title and "#Null#" rules as Load.
    ''' </summary>
    Private Sub CargarCabeceras()
        Dim sCabecera As String = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
        If sCabecera <> "" Then cbCab1.Items.Add(sCabecera)
        sCabecera = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
        If sCabecera <> "" Then cbCab1.Items.Add(sCabecera)
        sCabecera = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
        If sCabecera <> "" Then cbCab1.Items.Add(sCabecera)
        sCabecera = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
        If sCabecera <> "" Then cbCab1.Items.Add(sCabecera)
        sCabecera = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
        If sCabecera <> "" Then cbCab2.Items.Add(sCabecera)
        sCabecera = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
        If sCabecera <> "" Then cbCab2.Items.Add(sCabecera)
        sCabecera = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
        If sCabecera <> "" Then cbCab2.Items.Add(sCabecera)
        sCabecera = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
        If sCabecera <> "" Then cbCab2.Items.Add(sCabecera)

        cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
        cbCab2.Text = pmt.GetOtrosDatos("cab2", "")
        cbCab3.Items.Add(pmt.titulo)
        Dim nombreCabecera As String = pmt.GetOtrosDatos("NombreCabecera", "")
        If nombreCabecera <> "" Then
            If nombreCabecera = "#Null#" Then
                cbCab3.Text = ""
            Else
                cbCab3.Text = nombreCabecera
            End If
        Else
            cbCab3.Text = pmt.titulo
        End If
    End Sub

    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        ' The logo form opens non-modally, and the checkbox is enabled and checked straight away,
        ' before any logo has been chosen.
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub
End Class
