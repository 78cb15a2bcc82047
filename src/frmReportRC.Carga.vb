' Sets up and shows the print options form for the certification summary listing. On load it
' refreshes the data set and stops early if the budget has no chapters. Otherwise it disables the
' surrounding environment and fills each option from the global settings (GetSetting) and the
' budget's stored extra data (pmt.GetOtrosDatos). It then clears isOpening, runs
' ActualizarImportes and shows the form. FormClosed re-enables the environment however the form
' closes. Continue marks the current certification as finished, saves the options, closes the form
' and then builds the listing.
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb

Partial Public Class frmReportRC
    Inherits System.Windows.Forms.Form

    Private Sub frmReportRC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden while its controls are filled, and the Show at the end of the
            ' Try reveals it only if loading finishes without an exception.
            Visible = False
            UpdateDataSetPMT()
            ' Listing number 3 is the index used for pagina_listado below, and the settings keys
            ' ending in "3" (con_logo3, nota_superior3, and so on) hold this listing's own
            ' preferences.
            numero_listado = 3


            ' With no chapters there is nothing to print, so the form warns and leaves before any
            ' option is loaded.
            If pmt.numeroCapitulos() = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If

            ' This is paired with ActivarEntorno in FormClosed, which also runs when the Catch
            ' block closes the form.
            DesactivarEntorno()
            CargarCapitulos()
            ' When "imgLogoAll" is "SI", one logo path from the global settings serves every
            ' budget, and otherwise the budget's own imagenLogo is used. Either way, the checkbox
            ' is enabled only when that path is non-empty.
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                'logotipo comun a todos los presupuestos
                cbLogotipo.Enabled = (GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> "")
            Else
                cbLogotipo.Enabled = (pmt.GetOtrosDatos("imagenLogo", "") <> "")
            End If
            ' The saved con_logo3 preference, which defaults to "SI", applies only when a logo
            ' exists; otherwise the box is forced off.
            If cbLogotipo.Enabled Then
                cbLogotipo.Checked = (GetSetting("NORNEDOR", "Variables", "con_logo3", "SI") = "SI")
            Else
                cbLogotipo.Checked = False
            End If
            cbPorcentajes.Checked = (GetSetting("NORNEDOR", "Variables", "con_porcentajes3", "SI") = "SI")
            cbImporteLetra.Checked = (GetSetting("NORNEDOR", "Variables", "con_total_letra3", "NO") = "SI")
            ' Showing the previous certification needs at least two certifications, so for
            ' num_cert 0 or 1 the option is disabled and unchecked.
            If num_cert > 1 Then
                cbUltimaCert.Enabled = True
                cbUltimaCert.Checked = (GetSetting("NORNEDOR", "Variables", "mostrar_ultima_cert", "NO") = "SI")
            Else
                cbUltimaCert.Enabled = False
                cbUltimaCert.Checked = False
            End If

            ' A stored empty title gives the global default title when num_cert is 0, or "Nº n"
            ' otherwise. A stored "_" always gives "Nº n", and any other text is used as it is.
            ' For example, num_cert 4 with "_" gives "Nº 4".
            Dim titCert As String = pmt.GetOtrosDatos("tituloCert", "")
            If titCert = "" Then
                If num_cert = 0 Then
                    tbTituloCertificacion.Text = GetSetting("NORNEDOR", "Variables", "tituloCert", "")
                Else
                    tbTituloCertificacion.Text = "Nº " & num_cert
                End If
            ElseIf titCert = "_" Then
                tbTituloCertificacion.Text = "Nº " & num_cert
            Else
                tbTituloCertificacion.Text = titCert
            End If

            CargarCabeceras()

            ' Each footer list begins with the user's saved footer text, which may be empty,
            ' followed by the fixed signer captions.
            cbPieIzquierdo.Items.Add(GetSetting("NORNEDOR", "Variables", "PieDePag1", ""))
            cbPieCentral.Items.Add(GetSetting("NORNEDOR", "Variables", "PieDePag2", ""))
            cbPieDerecho.Items.Add(GetSetting("NORNEDOR", "Variables", "PieDePag3", ""))

            cbPieIzquierdo.Items.Add("LA PROPIEDAD,")
            cbPieIzquierdo.Items.Add("EL AYUNTAMIENTO,")
            cbPieIzquierdo.Items.Add("EL PROMOTOR,")
            cbPieIzquierdo.Items.Add("LA EMPRESA CONSTRUCTORA,")
            cbPieIzquierdo.Items.Add("EL DIRECTOR DE EJECUCIÓN DE LA OBRA,")
            cbPieIzquierdo.Items.Add("EL DIRECTOR DE LA OBRA,")

            cbPieCentral.Items.Add("EL CONTRATISTA,")
            cbPieCentral.Items.Add("EL CONSTRUCTOR,")
            cbPieCentral.Items.Add("EL ARQUITECTO,")
            cbPieCentral.Items.Add("EL INGENIERO,")
            cbPieCentral.Items.Add("EL ARQUITECTO TECNICO,")
            cbPieCentral.Items.Add("EL INGENIERO TECNICO,")
            cbPieCentral.Items.Add("LA EMPRESA CONSTRUCTORA,")
            cbPieCentral.Items.Add("EL DIRECTOR DE EJECUCIÓN DE LA OBRA,")
            cbPieCentral.Items.Add("EL DIRECTOR DE LA OBRA,")

            cbPieDerecho.Items.Add("EL ARQUITECTO,")
            cbPieDerecho.Items.Add("EL INGENIERO,")
            cbPieDerecho.Items.Add("EL ARQUITECTO TECNICO,")
            cbPieDerecho.Items.Add("EL INGENIERO TECNICO,")
            cbPieDerecho.Items.Add("EL CONTRATISTA,")
            cbPieDerecho.Items.Add("LA EMPRESA CONSTRUCTORA,")
            cbPieDerecho.Items.Add("LA DIRECCIÓN FACULTATIVA,")
            cbPieDerecho.Items.Add("EL DIRECTOR DE EJECUCIÓN DE LA OBRA,")
            cbPieDerecho.Items.Add("EL DIRECTOR DE LA OBRA,")

            ' These six strings hold the top and bottom signature lines stored in the budget, and
            ' the boxes below are built from them.
            pieIzqTop = pmt.GetOtrosDatos("firmaITop", "")
            pieIzqBot = pmt.GetOtrosDatos("firmaIBottom", "")
            pieCenTop = pmt.GetOtrosDatos("firmaCTop", "")
            pieCenBot = pmt.GetOtrosDatos("firmaCBottom", "")
            pieDerTop = pmt.GetOtrosDatos("firmaDTop", "")
            pieDerBot = pmt.GetOtrosDatos("firmaDBottom", "")
            ' Top and bottom lines are joined with a space. "EL ARQUITECTO," with an empty bottom
            ' gives "EL ARQUITECTO,", and two empty lines give an empty box.
            cbPieIzquierdo.Text = (pieIzqTop & " " & pieIzqBot.TrimStart()).TrimEnd()
            cbPieCentral.Text = (pieCenTop & " " & pieCenBot.TrimStart()).TrimEnd()
            cbPieDerecho.Text = (pieDerTop & " " & pieDerBot.TrimStart()).TrimEnd()

            ' A date stored in the budget wins. The default is today's day, proper-cased month
            ' name and year joined by " de ".
            tbFecha.Text = pmt.GetOtrosDatos("fecha", Now.Day & " de " & StrConv(MonthName(Now.Month), VbStrConv.ProperCase) & " de " & Now.Year)

            ' Page numbering resumes at the saved starting page for this listing, and a value of
            ' zero or less falls back to page 1.
            If pagina_listado(numero_listado) > 0 Then
                tbPag.Text = pagina_listado(numero_listado)
            Else
                tbPag.Text = "1"
            End If

            lblGG.Text = pmt.GetOtrosDatos("textoGG", "Gastos generales")
            lblBI.Text = pmt.GetOtrosDatos("textoBI", "Beneficio industrial")
            lblBaja.Text = pmt.GetOtrosDatos("textoBaja", "Baja por adjudicación")
            lblIVA.Text = pmt.GetOtrosDatos("textoIVA", "IVA de contrata")

            ' When a label's text has been changed from its default, its paired lblvp label is
            ' blanked.
            If lblGG.Text <> "Gastos generales" Then
                lblvpGG.Text = ""
            End If
            If lblBI.Text <> "Beneficio industrial" Then
                lblvpBI.Text = ""
            End If
            If lblIVA.Text <> "IVA de contrata" Then
                lblvpIVA.Text = ""
            End If

            'cargar datos de las variables adicionales
            tbDeducion.Text = pmt.GetOtrosDatos("DED", "")
            ' A stored "0" is shown as an empty box, so an unset value and a zero look the same;
            ' the same rule repeats for each field below.
            If tbDeducion.Text = "0" Then tbDeducion.Text = ""
            tbGG.Text = pmt.GetOtrosDatos("GG", "")
            If tbGG.Text = "0" Then tbGG.Text = ""
            tbBI.Text = pmt.GetOtrosDatos("BI", "")
            If tbBI.Text = "0" Then tbBI.Text = ""
            tbIC.Text = pmt.GetOtrosDatos("IVA", "")
            If tbIC.Text = "0" Then tbIC.Text = ""
            tbBaja.Text = pmt.GetOtrosDatos("BAJA", "")
            If tbBaja.Text = "0" Then tbBaja.Text = ""
            tbRetencion.Text = pmt.GetOtrosDatos("RET", "")
            If tbRetencion.Text = "0" Then tbRetencion.Text = ""
            tbHDO.Text = pmt.GetOtrosDatos("HDO", "")
            If tbHDO.Text = "0" Then tbHDO.Text = ""
            tbHDEO.Text = pmt.GetOtrosDatos("HDEO", "")
            If tbHDEO.Text = "0" Then tbHDEO.Text = ""
            tbIH.Text = pmt.GetOtrosDatos("IVAH", "")
            If tbIH.Text = "0" Then tbIH.Text = ""

            ' Each scope combo offers the same two choices, "sobre PEM" and "sobre PEC".
            cbANP1.Items.Add("sobre PEM")
            cbANP1.Items.Add("sobre PEC")

            cbANP2.Items.Add("sobre PEM")
            cbANP2.Items.Add("sobre PEC")

            cbAND1.Items.Add("sobre PEM")
            cbAND1.Items.Add("sobre PEC")

            cbAND2.Items.Add("sobre PEM")
            cbAND2.Items.Add("sobre PEC")

            'Descuentos y Porcentajes
            lbNPE.Text = ""
            tbNP1.Text = pmt.GetOtrosDatos("NP1", "")
            If tbNP1.Text = "0" Then tbNP1.Text = ""
            ' When np1 converts through TDec to a non-zero value, the stored new percentage and
            ' its scope are loaded, with "sobre PEM" as the default scope. Otherwise the scope is
            ' reset to "sobre PEM" and its combo is disabled; the three blocks below follow the
            ' same pattern.
            If TDec(np1) <> 0 Then
                tbNuevoPorcentaje1.Text = pmt.GetOtrosDatos("factura.nuevo_porcentaje1", "")
                tbNuevoPorcentaje1.ForeColor = Color.Black
                cbANP1.Text = pmt.GetOtrosDatos("factura.ambito_porcentaje1", "sobre PEM")
            Else
                cbANP1.Text = "sobre PEM"
                cbANP1.Enabled = False
            End If

            lbNPC.Text = ""
            tbNP2.Text = pmt.GetOtrosDatos("NP2", "")
            If tbNP2.Text = "0" Then tbNP2.Text = ""
            If TDec(np2) <> 0 Then
                tbNuevoPorcentaje2.Text = pmt.GetOtrosDatos("factura.nuevo_porcentaje2", "")
                tbNuevoPorcentaje2.ForeColor = Color.Black
                cbANP2.Text = pmt.GetOtrosDatos("factura.ambito_porcentaje2", "sobre PEM")
            Else
                cbANP2.Text = "sobre PEM"
                cbANP2.Enabled = False
            End If

            lbNDE.Text = ""
            tbND1.Text = pmt.GetOtrosDatos("ND1", "")
            If tbND1.Text = "0" Then tbND1.Text = ""
            If TDec(nd1) <> 0 Then
                tbNuevoDescuento1.Text = pmt.GetOtrosDatos("factura.nuevo_descuento1", "")
                tbNuevoDescuento1.ForeColor = Color.Black
                cbAND1.Text = pmt.GetOtrosDatos("factura.ambito_descuento1", "sobre PEM")
            Else
                cbAND1.Text = "sobre PEM"
                cbAND1.Enabled = False
            End If

            lbNDC.Text = ""
            tbND2.Text = pmt.GetOtrosDatos("ND2", "")
            If tbND2.Text = "0" Then tbND2.Text = ""
            If TDec(nd2) <> 0 Then
                tbNuevoDescuento2.Text = pmt.GetOtrosDatos("factura.nuevo_descuento2", "")
                tbNuevoDescuento2.ForeColor = Color.Black
                cbAND2.Text = pmt.GetOtrosDatos("factura.ambito_descuento2", "sobre PEM")
            Else
                cbAND2.Text = "sobre PEM"
                cbAND2.Enabled = False
            End If

            ' Per-budget notes fall back to the global note settings, and both note checkboxes
            ' default to unchecked.
            tbNotaSuperior.Text = pmt.GetOtrosDatos("nota_superior3", GetSetting("NORNEDOR", "Variables", "notaSuperior", ""))
            cbNotaSuperior.Checked = (pmt.GetOtrosDatos("con_nota_sup3", "NO") = "SI")
            tbNotaInferior.Text = pmt.GetOtrosDatos("nota_inferior3", GetSetting("NORNEDOR", "Variables", "nota", ""))
            cbNotaInferior.Checked = (pmt.GetOtrosDatos("con_nota_inf3", "NO") = "SI")

            ' isOpening is cleared only after every control has been filled, just before
            ' ActualizarImportes runs and the form is shown.
            isOpening = False
            ActualizarImportes()

            Show()
        Catch ex As Exception
            ' A failure during load closes the form, which triggers FormClosed and restores the
            ' environment, and logs the message instead of raising it.
            Close()
            AddLog("frmReportRC.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportRC_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ActivarEntorno()
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        ' Show opens frmMargins without blocking, so this form stays usable.
        frmMargins.Show()
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        'guardar para saber si hay que calcular la relacion valorada de nuevo
        pmt.UpdateOtrosDatos("finalizado_cert_" & num_cert, "SI")
        ' The options are saved and the form closed, which restores the environment, before the
        ' listing is built.
        GuardarOpciones()
        Close()
        CargarListado_ResumenCertificaciones()
    End Sub

End Class
