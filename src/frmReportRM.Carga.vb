' Fills the options dialog for the budget summary sheet from two sources: per-budget values read
' through pmt.GetOtrosDatos and user-wide values read with GetSetting under
' "NORNEDOR"/"Variables". Load hides the form, refreshes the data set and exits early on an empty
' budget. Otherwise it calls DesactivarEntorno, picks a REAL or TIPO listing, loads chapters and
' headers, and fills every control. It then clears isOpening, runs ActualizarImportes and shows
' the form. FormClosed calls ActivarEntorno, and Continue saves the options, closes the dialog and
' builds the combined listing or the summary-plus-measurements listing, depending on
' listado_conjunto.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared

Partial Public Class frmReportRM
    Inherits System.Windows.Forms.Form

#Region "Código generado por el Diseñador de Windows Forms "
#End Region

    Private Sub frmReportRM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Kept hidden while the controls are filled; it is shown explicitly at the end only
            ' when no step throws.
            Me.Visible = False
            UpdateDataSetPMT()
            ' Selects this listing's slot in pagina_listado, which is used further down to prefill
            ' the starting page.
            numero_listado = 1
            If listado_conjunto = True Then
                Me.Text = "Opciones de la HOJA RESUMEN DEL PRESUPUESTO (listado conjunto resumen + mediciones)"
            Else
                Me.Text = "Opciones de la HOJA RESUMEN DEL PRESUPUESTO"
            End If


            ' With no chapters the message is shown, the close is deferred and Exit Sub skips
            ' DesactivarEntorno and every later step.
            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If

            '-----------------------------------------------------------------------------
            DesactivarEntorno()
            '-----------------------------------------------------------------------------
            If pmt.totalReal <> 0 Or pmt.totalTipo = 0 Then
                ' REAL is chosen when the real total is nonzero, or when both totals are zero;
                ' TIPO only when the real total is zero and the type total is not. Example:
                ' totalReal 0 and totalTipo 1500 gives TIPO; both 0 gives REAL.
                tipo_listado = "REAL"
                rbReal.Checked = True
            Else
                tipo_listado = "TIPO"
                rbTipo.Checked = True
            End If
            '-----------------------------------------------------------------------------
            CargarCapitulos()
            '-----------------------------------------------------------------------------
            ' Inicializamos los controles del formulario
            ' VALORES POR DEFECTO
            If GetSetting("NORNEDOR", "Variables", "con_subcapitulos1", "SI") = "SI" Then
                ' The stored setting defaults to "SI", so subchapters are included until the user
                ' saves another value.
                Me.cbSubcap.Checked = True
            Else
                Me.cbSubcap.Checked = False
            End If
            '-----------------------------------------------------------------------------
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                ' With imgLogoAll = "SI" the logo path comes from the user-wide imagenLogo
                ' setting; otherwise it comes from the budget's own "imagenLogo". In both cases
                ' the checkbox is enabled only when that source is non-empty.
                If GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> "" Then
                    Me.cbLogotipo.Enabled = True
                Else
                    Me.cbLogotipo.Enabled = False
                End If
            Else
                If pmt.GetOtrosDatos("imagenLogo", "") <> "" Then
                    Me.cbLogotipo.Enabled = True
                Else
                    Me.cbLogotipo.Enabled = False
                End If
            End If
            If Me.cbLogotipo.Enabled = True Then
                ' The saved con_logo1 preference applies only when a logo is available; a disabled
                ' box is always left unchecked.
                Me.cbLogotipo.Checked = (GetSetting("NORNEDOR", "Variables", "con_logo1", "SI") = "SI")
            Else
                Me.cbLogotipo.Checked = False
            End If
            ' With nothing stored, percentages default to on and the amount in words defaults to
            ' off.
            Me.cbPorcentajes.Checked = (GetSetting("NORNEDOR", "Variables", "con_porcentajes1", "SI") = "SI")
            Me.cbImporteLetra.Checked = (GetSetting("NORNEDOR", "Variables", "con_total_letra1", "NO") = "SI")


            ' If the stored image file cannot be loaded, the project image option is left
            ' unchecked and the form stays open.
            If pmt.GetOtrosDatos("con_imagen", "NO") = "SI" Then

                Me.cbImagenProyecto.Checked = True
                ' The image path is read from the user-wide imgName setting, although the on/off
                ' flag comes from the budget.
                imagen = GetSetting("NORNEDOR", "Variables", "imgName", "")
                Try
                    Me.pbImagenProyecto.Image = Image.FromFile(Me.imagen)
                    ' Tag keeps the path of the loaded image, and the picture box becomes visible
                    ' only after the load succeeds.
                    Me.pbImagenProyecto.Tag = Me.imagen
                    Me.pbImagenProyecto.Visible = True
                Catch
                    Me.cbImagenProyecto.Checked = False
                End Try

            Else
                Me.cbImagenProyecto.Checked = False
            End If

            CargarCabeceras()
            '-----------------------------------------------------------------------------
            Me.cbPieIzquierdo.Items.Add(GetSetting("NORNEDOR", "Variables", "PieDePag1", ""))
            ' The first entry in each signature list is the user's saved caption (PieDePag1 left,
            ' PieDePag3 right), added even when it is empty, followed by fixed role captions.
            Me.cbPieDerecho.Items.Add(GetSetting("NORNEDOR", "Variables", "PieDePag3", ""))

            Me.cbPieIzquierdo.Items.Add("LA PROPIEDAD,")
            Me.cbPieIzquierdo.Items.Add("EL AYUNTAMIENTO,")
            Me.cbPieIzquierdo.Items.Add("EL PROMOTOR,")
            Me.cbPieIzquierdo.Items.Add("LA EMPRESA CONSTRUCTORA,")
            Me.cbPieIzquierdo.Items.Add("EL DIRECTOR DE EJECUCIÓN DE LA OBRA,")
            Me.cbPieIzquierdo.Items.Add("EL DIRECTOR DE LA OBRA,")

            Me.cbPieDerecho.Items.Add("EL ARQUITECTO,")
            Me.cbPieDerecho.Items.Add("EL INGENIERO,")
            Me.cbPieDerecho.Items.Add("EL ARQUITECTO TECNICO,")
            Me.cbPieDerecho.Items.Add("EL INGENIERO TECNICO,")
            Me.cbPieDerecho.Items.Add("EL CONTRATISTA,")
            Me.cbPieDerecho.Items.Add("LA EMPRESA CONSTRUCTORA,")
            Me.cbPieDerecho.Items.Add("LA DIRECCIÓN FACULTATIVA,")
            Me.cbPieDerecho.Items.Add("EL DIRECTOR DE EJECUCIÓN DE LA OBRA,")
            Me.cbPieDerecho.Items.Add("EL DIRECTOR DE LA OBRA,")

            ' Each signature caption is stored in the budget as separate top and bottom parts.
            Me.pieIzqTop = pmt.GetOtrosDatos("firmaITop", "")

            Me.pieIzqBot = pmt.GetOtrosDatos("firmaIBottom", "")
            Me.pieDerTop = pmt.GetOtrosDatos("firmaDTop", "")
            Me.pieDerBot = pmt.GetOtrosDatos("firmaDBottom", "")

            ' Top and bottom caption parts are joined with a space. When both are empty, the box
            ' is empty.
            Me.cbPieIzquierdo.Text = (Me.pieIzqTop & " " & Me.pieIzqBot.TrimStart()).TrimEnd()
            ' Only the bottom part is trimmed at the start. Example: top "EL ARQUITECTO," with an
            ' empty bottom gives "EL ARQUITECTO, ", which TrimEnd reduces to "EL ARQUITECTO,"; an
            ' empty top with bottom "B" gives " B", and that leading space is kept.
            Me.cbPieDerecho.Text = (Me.pieDerTop & " " & Me.pieDerBot.TrimStart()).TrimEnd()

            '-----------------------------------------------------------------------------
            Me.tbFecha.Text = pmt.GetOtrosDatos("fecha", Now.Day & " de " & StrConv(MonthName(Now.Month), VbStrConv.ProperCase) & " de " & Now.Year)
            ' The date falls back to the current day, month name in proper case and year, joined
            ' with "de". The page box shows the stored start page for this listing when positive,
            ' otherwise "1".
            If pagina_listado(numero_listado) > 0 Then Me.tbPag.Text = pagina_listado(numero_listado) Else Me.tbPag.Text = "1"
            '---------------------------------------------------------------------------------------
            Me.lblGG.Text = pmt.GetOtrosDatos("textoGG", "Gastos generales")
            Me.lblBI.Text = pmt.GetOtrosDatos("textoBI", "Beneficio industrial")
            Me.lblBaja.Text = pmt.GetOtrosDatos("textoBaja", "Baja por adjudicación")
            Me.lblIVA.Text = pmt.GetOtrosDatos("textoIVA", "IVA de contrata")
            ' A caption customised in the budget clears its lblvp label. Baja has no such label
            ' here.
            If Me.lblGG.Text <> "Gastos generales" Then Me.lblvpGG.Text = ""
            If Me.lblBI.Text <> "Beneficio industrial" Then Me.lblvpBI.Text = ""
            If Me.lblIVA.Text <> "IVA de contrata" Then Me.lblvpIVA.Text = ""

            ' For each amount field a stored "0" is shown blank, so zero and an absent value look
            ' the same.
            Me.tbGG.Text = pmt.GetOtrosDatos("GG", "")
            If Me.tbGG.Text = "0" Then Me.tbGG.Text = ""

            Me.tbBI.Text = pmt.GetOtrosDatos("BI", "")
            If Me.tbBI.Text = "0" Then Me.tbBI.Text = ""

            Me.tbIC.Text = pmt.GetOtrosDatos("IVA", "")
            If Me.tbIC.Text = "0" Then Me.tbIC.Text = ""

            Me.tbBaja.Text = pmt.GetOtrosDatos("BAJA", "")
            If Me.tbBaja.Text = "0" Then Me.tbBaja.Text = ""

            Me.tbHP.Text = pmt.GetOtrosDatos("HP", "")
            If Me.tbHP.Text = "0" Then Me.tbHP.Text = ""

            Me.tbHDO.Text = pmt.GetOtrosDatos("HDO", "")
            If Me.tbHDO.Text = "0" Then Me.tbHDO.Text = ""

            Me.tbHDEO.Text = pmt.GetOtrosDatos("HDEO", "")
            If Me.tbHDEO.Text = "0" Then Me.tbHDEO.Text = ""

            Me.tbIH.Text = pmt.GetOtrosDatos("IVAH", "")
            If Me.tbIH.Text = "0" Then Me.tbIH.Text = ""
            '---------------------------------------------------------------------------------------
            Me.cbANP1.Items.Add("sobre PEM")
            ' The same two scope choices are added to all four scope combos.
            Me.cbANP1.Items.Add("sobre PEC")

            Me.cbANP2.Items.Add("sobre PEM")
            Me.cbANP2.Items.Add("sobre PEC")

            Me.cbAND1.Items.Add("sobre PEM")
            Me.cbAND1.Items.Add("sobre PEC")

            Me.cbAND2.Items.Add("sobre PEM")
            Me.cbAND2.Items.Add("sobre PEC")
            '---------------------------------------------------------------------------------------
            Me.lbNPE.Text = ""
            Me.tbNP1.Text = pmt.GetOtrosDatos("NP1", "")

            If Me.tbNP1.Text = "0" Then Me.tbNP1.Text = ""

            ' When TDec(np1) is nonzero, the stored new percentage and its scope are loaded and
            ' the combo stays enabled. Otherwise the scope is fixed to "sobre PEM" and the combo
            ' is disabled.
            If TDec(np1) <> 0 Then
                Me.tbNuevoPorcentaje1.Text = pmt.GetOtrosDatos("factura.nuevo_porcentaje1", "")
                Me.tbNuevoPorcentaje1.ForeColor = Color.Black
                Me.cbANP1.Text = pmt.GetOtrosDatos("factura.ambito_porcentaje1", "sobre PEM")
            Else
                Me.cbANP1.Text = "sobre PEM"
                Me.cbANP1.Enabled = False

            End If

            Me.lbNPC.Text = ""
            Me.tbNP2.Text = pmt.GetOtrosDatos("NP2", "")

            If Me.tbNP2.Text = "0" Then Me.tbNP2.Text = ""

            ' Same rule as the first percentage, driven by np2 and the second percentage keys.
            If TDec(np2) <> 0 Then
                Me.tbNuevoPorcentaje2.Text = pmt.GetOtrosDatos("factura.nuevo_porcentaje2", "")
                Me.tbNuevoPorcentaje2.ForeColor = Color.Black
                Me.cbANP2.Text = pmt.GetOtrosDatos("factura.ambito_porcentaje2", "sobre PEM")
            Else
                Me.cbANP2.Text = "sobre PEM"
                Me.cbANP2.Enabled = False
            End If

            Me.lbNDE.Text = ""
            Me.tbND1.Text = pmt.GetOtrosDatos("ND1", "")

            If Me.tbND1.Text = "0" Then Me.tbND1.Text = ""

            ' Same rule for the first discount, driven by nd1.
            If TDec(nd1) <> 0 Then
                Me.tbNuevoDescuento1.Text = pmt.GetOtrosDatos("factura.nuevo_descuento1", "")
                Me.tbNuevoDescuento1.ForeColor = Color.Black
                Me.cbAND1.Text = pmt.GetOtrosDatos("factura.ambito_descuento1", "sobre PEM")
            Else
                Me.cbAND1.Text = "sobre PEM"
                Me.cbAND1.Enabled = False
            End If

            Me.lbNDC.Text = ""
            Me.tbND2.Text = pmt.GetOtrosDatos("ND2", "")

            If Me.tbND2.Text = "0" Then Me.tbND2.Text = ""

            ' Same rule for the second discount, driven by nd2.
            If TDec(nd2) <> 0 Then
                Me.tbNuevoDescuento2.Text = pmt.GetOtrosDatos("factura.nuevo_descuento2", "")
                Me.tbNuevoDescuento2.ForeColor = Color.Black
                Me.cbAND2.Text = pmt.GetOtrosDatos("factura.ambito_descuento2", "sobre PEM")
            Else
                Me.cbAND2.Text = "sobre PEM"
                Me.cbAND2.Enabled = False
            End If
            '---------------------------------------------------------------------------------------
            Me.tbNotaSuperior.Text = pmt.GetOtrosDatos("nota_superior1", GetSetting("NORNEDOR", "Variables", "notaSuperior", ""))
            ' The note text falls back to the user-wide notaSuperior setting when the budget has
            ' none; Button2 visibility follows the checkbox as loaded.
            Me.cbNotaSuperior.Checked = (pmt.GetOtrosDatos("con_nota_sup1", "NO") = "SI")
            Me.Button2.Visible = Me.cbNotaSuperior.Checked

            ' The lower note falls back to the user-wide "nota" setting, and Button3 follows its
            ' checkbox.
            Me.tbNotaInferior.Text = pmt.GetOtrosDatos("nota_inferior1", GetSetting("NORNEDOR", "Variables", "nota", ""))
            Me.cbNotaInferior.Checked = (pmt.GetOtrosDatos("con_nota_inf1", "NO") = "SI")
            Me.Button3.Visible = Me.cbNotaInferior.Checked
            '---------------------------------------------------------------------------------------
            Me.cbTituloContrata.Items.Add("Presupuesto base de licitación")
            Me.cbTituloContrata.Items.Add("Total presupuesto contrata")
            ' The title defaults to "Total presupuesto contrata"; a stored value is shown as-is
            ' even when it is not one of the two list items.
            Me.cbTituloContrata.Text = pmt.GetOtrosDatos("titulo_contrata", "Total presupuesto contrata")
            '---------------------------------------------------------------------------------------
            Me.isOpening = False
            ActualizarImportes()
            Me.Show()
        Catch ex As Exception
            ' Any error closes the dialog through the deferred close and only writes the message
            ' to the log, without a message box.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportRM.Load: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every close, including the one triggered by btContinuar before the listing is built.
    ''' </summary>
    Private Sub frmReportRM_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ActivarEntorno()
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        ' The margins dialog is shown modeless, so this form stays usable behind it.
        frmMargins.Show()
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click

        SetToolTip("ImprimirLogos")
        ' Options are saved while the controls still hold the user's values, before Close disposes
        ' of the form.
        GuardarOpciones()
        Me.Close()
        ' Same flag that chose the window title in Load: the combined listing or the
        ' summary-plus-measurements listing.
        If listado_conjunto = True Then
            CrearListadoConjunto1()
        Else
            CargarListado_ResumenMediciones()
        End If

    End Sub
End Class
