''' <summary>
''' Lets the user set up the comparative summary report ("PROYECTO MODIFICADO" or "LIQUIDACIÓN DE
''' OBRA") and starts it. Load fills the controls from the budget's stored values in
''' pmt.GetOtrosDatos, falling back to application settings from GetSetting. The user then picks a
''' chapter range, headers, signature footers, date, first page, logo, contract prices and notes.
''' GuardarOpciones writes these back to the budget and settings, and sets the shared globals
''' tipo_seleccion, capitulo_inicial, capitulo_final and pagina_listado before the listing is
''' loaded. The price fields mirror their text boxes: each TextChanged handler reparses its box into
''' the matching Decimal field, and GuardarOpciones saves that field rather than the box text.
''' </summary>
Public Class frmReportRP
    ''' <summary>
    ''' Parsed values of the price boxes (tbGG, tbBI, tbIC, tbBaja, tbHDO, tbHDEO, tbIH, tbNP1,
    ''' tbND1). Each is set by its box's TextChanged handler and is 0 whenever the text is empty or
    ''' not numeric.
    ''' </summary>
    Private gg As Decimal = 0.0
    Private bi As Decimal = 0.0
    Private ic As Decimal = 0.0
    Private baja As Decimal = 0.0
    Private hdo As Decimal = 0.0
    Private hdeo As Decimal = 0.0
    Private ih As Decimal = 0.0
    Private np1 As Decimal = 0.0
    Private nd1 As Decimal = 0.0
    ''' <summary>
    ''' Each signature footer is kept as a top and a bottom line. Load reads them from the budget,
    ''' and GuardarOpciones recomputes them from the combo text before storing them again.
    ''' </summary>
    Private pieIzqTop As String
    Private pieIzqBot As String
    Private pieCenTop As String
    Private pieCenBot As String
    Private pieDerTop As String
    Private pieDerBot As String

    ''' <summary>
    ''' Builds the form while it is hidden, closes it at once when the budget has no chapters, and
    ''' shows it only after every control has been filled.
    ''' </summary>
    Private Sub frmReportRP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' The form stays invisible while the controls are filled and their change handlers
            ' run, and becomes visible at Me.Show near the end.
            Me.Visible = False

            'Actualizo el set de datos
            UpdateDataSetPMT()

            ' Selects which entry of the shared pagina_listado array this report uses for its
            ' starting page, both when reading it here and when writing it in GuardarOpciones.
            numero_listado = 5

            'Mostramos la ventana en el centro del MDI

            If pmt.numeroCapitulos = 0 Then
                ' This exit happens before DesactivarEntorno, so the chapter and option loading
                ' below never runs on an empty budget.
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If

            'Desactivamos
            DesactivarEntorno()

            'Mostramos los capítulos disponibles
            CargarCapitulos()

            'Si el logotipo para todos los presupuestos es el predefinido
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                ' With the global-logo setting at "SI", the checkbox is enabled only if a global
                ' logo image is set. Otherwise the budget must have its own imagenLogo value.
                cbLogotipo.Enabled = (GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> "")
            Else
                cbLogotipo.Enabled = (pmt.GetOtrosDatos("imagenLogo", "")) <> ""
            End If
            ' The last checked state is read from the con_logo5 setting and defaults to "SI". A
            ' disabled checkbox is always unchecked, so no logo is requested when none exists.
            If cbLogotipo.Enabled Then
                cbLogotipo.Checked = (GetSetting("NORNEDOR", "Variables", "con_logo5", "SI") = "SI")
            Else
                cbLogotipo.Checked = False
            End If


            'Tipos de resumen
            cbTipoResumen.Items.Add("PROYECTO MODIFICADO")
            cbTipoResumen.Items.Add("LIQUIDACIÓN DE OBRA")
            ' The summary type always starts on "LIQUIDACIÓN DE OBRA". The tituloRes value that
            ' GuardarOpciones stores is not read back here.
            cbTipoResumen.Text = "LIQUIDACIÓN DE OBRA"

            'Cabeceras
            CargarCabeceras()

            'Pies de firma
            cbPieIzquierdo.Items.Add(GetSetting("NORNEDOR", "Variables", "PieDePag1", "")) ' Lista pie1
            ' The first entry of each footer list is the last text saved for that position.
            ' GuardarOpciones writes it only when the footer is not empty. If nothing was saved,
            ' this entry is an empty string.
            cbPieCentral.Items.Add(GetSetting("NORNEDOR", "Variables", "PieDePag2", ""))   ' Lista pie2
            cbPieDerecho.Items.Add(GetSetting("NORNEDOR", "Variables", "PieDePag3", ""))   ' Lista pie3

            cbPieIzquierdo.Items.Add("LA PROPIEDAD,")
            cbPieIzquierdo.Items.Add("EL AYUNTAMIENTO,")
            cbPieIzquierdo.Items.Add("EL PROMOTOR,")
            cbPieIzquierdo.Items.Add("LA EMPRESA CONSTRUCTORA,")
            cbPieIzquierdo.Items.Add("EL DIRECTOR DE EJECUCIÓN DE LA OBRA")
            cbPieIzquierdo.Items.Add("EL DIRECTOR DE LA OBRA")

            cbPieCentral.Items.Add("EL CONTRATISTA,")
            cbPieCentral.Items.Add("EL CONSTRUCTOR,")
            cbPieCentral.Items.Add("EL ARQUITECTO,")
            cbPieCentral.Items.Add("EL INGENIERO,")
            cbPieCentral.Items.Add("EL ARQUITECTO TECNICO,")
            cbPieCentral.Items.Add("EL INGENIERO TECNICO,")
            cbPieCentral.Items.Add("LA EMPRESA CONSTRUCTORA,")
            cbPieCentral.Items.Add("EL DIRECTOR DE EJECUCIÓN DE LA OBRA")
            cbPieCentral.Items.Add("EL DIRECTOR DE LA OBRA")

            cbPieDerecho.Items.Add("EL ARQUITECTO,")
            cbPieDerecho.Items.Add("EL INGENIERO,")
            cbPieDerecho.Items.Add("EL ARQUITECTO TECNICO,")
            cbPieDerecho.Items.Add("EL INGENIERO TECNICO,")
            cbPieDerecho.Items.Add("EL CONTRATISTA,")
            cbPieDerecho.Items.Add("LA EMPRESA CONSTRUCTORA,")
            cbPieDerecho.Items.Add("LA DIRECCIÓN FACULTATIVA,")
            cbPieDerecho.Items.Add("EL DIRECTOR DE EJECUCIÓN DE LA OBRA")
            cbPieDerecho.Items.Add("EL DIRECTOR DE LA OBRA")

            'pie de firma
            pieIzqTop = pmt.GetOtrosDatos("firmaITop", "")
            pieIzqBot = pmt.GetOtrosDatos("firmaIBottom", "")
            pieCenTop = pmt.GetOtrosDatos("firmaCTop", "")
            pieCenBot = pmt.GetOtrosDatos("firmaCBottom", "")
            pieDerTop = pmt.GetOtrosDatos("firmaDTop", "")
            pieDerBot = pmt.GetOtrosDatos("firmaDBottom", "")
            ' Rejoins the two stored lines into the text GuardarOpciones splits. For example, top
            ' "EL ARQUITECTO," with bottom "Fdo." gives "EL ARQUITECTO, Fdo.". With an empty
            ' bottom the trailing space is trimmed, giving "EL ARQUITECTO,".
            cbPieIzquierdo.Text = (pieIzqTop & " " & pieIzqBot.TrimStart()).TrimEnd()
            cbPieCentral.Text = (pieCenTop & " " & pieCenBot.TrimStart()).TrimEnd()
            cbPieDerecho.Text = (pieDerTop & " " & pieDerBot.TrimStart()).TrimEnd()



            'Fecha
            tbFecha.Text = pmt.GetOtrosDatos("fecha", Now.Day & " de " & StrConv(MonthName(Now.Month), VbStrConv.ProperCase) & " de " & Now.Year)

            'Número de página del inicio del listado
            If pagina_listado(numero_listado) > 0 Then
                ' A page remembered earlier for this listing is reused. Zero or less falls back to
                ' page 1.
                tbPag.Text = pagina_listado(numero_listado)
            Else
                tbPag.Text = "1"
            End If


            ' Precios de opciones de contrata

            tbGG.Text = pmt.GetOtrosDatos("GG", "")
            ' GuardarOpciones stores an empty price box as "0" (CStr of a zero Decimal), so "0" is
            ' shown as blank here to complete the round trip.
            If tbGG.Text = "0" Then tbGG.Text = ""
            tbBI.Text = pmt.GetOtrosDatos("BI", "")
            If tbBI.Text = "0" Then tbBI.Text = ""
            tbIC.Text = pmt.GetOtrosDatos("IVA", "")
            If tbIC.Text = "0" Then tbIC.Text = ""
            tbBaja.Text = pmt.GetOtrosDatos("BAJA", "")
            If tbBaja.Text = "0" Then tbBaja.Text = ""

            tbHDO.Text = pmt.GetOtrosDatos("HDO", "")
            If tbHDO.Text = "0" Then tbHDO.Text = ""
            tbHDEO.Text = pmt.GetOtrosDatos("HDEO", "")
            If tbHDEO.Text = "0" Then tbHDEO.Text = ""
            ' IH is loaded after HDO and HDEO so that its TextChanged handler sees both values. If
            ' both are 0, the handler blanks the IH value just loaded.
            tbIH.Text = pmt.GetOtrosDatos("IVAH", "")
            If tbIH.Text = "0" Then tbIH.Text = ""

            tbNP1.Text = pmt.GetOtrosDatos("NP1", "")
            If tbNP1.Text = "0" Then tbNP1.Text = ""

            ' Assigning tbNP1.Text above has already run tbNP1_TextChanged, so np1 holds the
            ' parsed value here. The stored new percentage is loaded only when NP1 is non-zero.
            If TDec(np1) <> 0 Then
                tbNuevoPorcentaje1.Text = pmt.GetOtrosDatos("factura.nuevo_porcentaje1", "")
                tbNuevoPorcentaje1.ForeColor = Color.Black
            End If

            tbND1.Text = pmt.GetOtrosDatos("ND1", "")
            If tbND1.Text = "0" Then tbND1.Text = ""
            ' Same rule as NP1: the stored new discount text is restored only when ND1 parses to a
            ' non-zero value.
            If TDec(nd1) <> 0 Then
                tbNuevoDescuento1.Text = pmt.GetOtrosDatos("factura.nuevo_descuento1", "")
                tbNuevoDescuento1.ForeColor = Color.Black
            End If

            'anotaciones
            tbNotaSuperior.Text = pmt.GetOtrosDatos("nota_superior5", GetSetting("NORNEDOR", "Variables", "notaSuperior", ""))
            ' Note texts come from the budget and fall back to the global settings, but the on/off
            ' flags come only from the budget and default to "NO".
            cbNotaSuperior.Checked = (pmt.GetOtrosDatos("con_nota_sup5", "NO")) = "SI"
            tbNotaInferior.Text = pmt.GetOtrosDatos("nota_inferior5", GetSetting("NORNEDOR", "Variables", "nota", ""))
            cbNotaInferior.Checked = (pmt.GetOtrosDatos("con_nota_inf5", "NO")) = "SI"

            Me.Show()

        Catch ex As Exception
            ' Any failure while building closes the form and records only the exception message in
            ' the log.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportRP.Load: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Pairs with DesactivarEntorno in Load, and runs however the form is closed.
    ''' </summary>
    Private Sub frmReportRP_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Activamos
        ActivarEntorno()
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    ''' <summary>
    ''' Options are saved before the form closes, so the chapter range and page globals are already
    ''' set when CargarListado_ResumenComparativo runs.
    ''' </summary>
    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        GuardarOpciones()
        Me.Close()
        CargarListado_ResumenComparativo()
    End Sub

    ''' <summary>
    ''' Copies every choice on the form into the budget's stored data, some application settings and
    ''' the shared listing globals. Single quotes in free text are replaced by "." before storing.
    ''' </summary>
    Private Sub GuardarOpciones()
        Dim Cabecera1 As String
        Dim Cabecera2 As String
        Dim Cabecera3 As String
        Dim Fecha As String
        Dim NotaInf As String
        Dim NotaSup As String
        Dim Pagina As String
        Dim pieIzq As String
        Dim pieCen As String
        Dim pieDer As String

        Dim stTitulo As String = cbTipoResumen.Text.Replace("'", ".")
        pmt.UpdateOtrosDatos("tituloRes", stTitulo)

        If rbTodos.Checked Then
            tipo_seleccion = "TODO"
            capitulo_inicial = 1
            capitulo_final = cbHasta.Items.Count
        ElseIf rbCapitulos.Checked Then
            tipo_seleccion = "INTERVALO"
            ' For example, selecting the third chapter in cbDesde (index 2) and the fifth in
            ' cbHasta (index 4) gives chapters 3 to 5.
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        Else
            tipo_seleccion = "SELECCION"
            capitulo_inicial = 1
            capitulo_final = cbHasta.Items.Count
        End If

        ' The first two headers also go through GuardarCabeceras, and the third is stored only in
        ' the budget.
        Cabecera1 = cbCab1.Text.Replace("'", ".")
        Cabecera2 = cbCab2.Text.Replace("'", ".")
        Cabecera3 = cbCab3.Text.Replace("'", ".")

        ' guardar cabeceras
        GuardarCabeceras(Cabecera1, Cabecera2)
        pmt.UpdateOtrosDatos("cab1", Cabecera1)
        pmt.UpdateOtrosDatos("cab2", Cabecera2)
        ' An empty third header is stored as the marker "#Null#" rather than as an empty string.
        If Cabecera3 = "" Then Cabecera3 = "#Null#"
        pmt.UpdateOtrosDatos("NombreCabecera", Cabecera3)

        ' Empty footers do not overwrite the remembered settings, so the last non-empty value
        ' stays first in the lists next time.
        pieIzq = cbPieIzquierdo.Text.Replace("'", ".")
        pieCen = cbPieCentral.Text.Replace("'", ".")
        pieDer = cbPieDerecho.Text.Replace("'", ".")

        ' guardar pies de firma
        If pieIzq <> "" Then SaveSetting("NORNEDOR", "Variables", "PieDePag1", pieIzq)
        If pieCen <> "" Then SaveSetting("NORNEDOR", "Variables", "PieDePag2", pieCen)
        If pieDer <> "" Then SaveSetting("NORNEDOR", "Variables", "PieDePag3", pieDer)

        'Pie de firma izquierdo (1 linea)
        If pieIzq.Contains(",") Then
            ' The text is split at the first comma, and the comma stays on the top line. For
            ' example, "EL ARQUITECTO, Fdo." gives top "EL ARQUITECTO," and bottom "Fdo.".
            ' Without a comma, everything goes on the top line.
            pieIzqTop = pieIzq.Substring(0, pieIzq.IndexOf(",") + 1)
            pieIzqBot = LTrim(pieIzq.Substring(pieIzq.IndexOf(",") + 1))
        Else
            pieIzqTop = pieIzq
            pieIzqBot = ""
        End If


        'Pie de firma centrado midle
        If pieCen.Contains(",") Then
            ' The centre footer is split at its first comma by the same rule as the left footer.
            pieCenTop = pieCen.Substring(0, pieCen.IndexOf(",") + 1)
            pieCenBot = LTrim(pieCen.Substring(pieCen.IndexOf(",") + 1))
        Else
            pieCenTop = pieCen
            pieCenBot = ""
        End If


        'Pie de firma en la parte derecha
        If pieDer.Contains(",") Then
            ' The right footer is split the same way. A comma at the very end leaves an empty
            ' bottom line.
            pieDerTop = pieDer.Substring(0, pieDer.IndexOf(",") + 1)
            pieDerBot = LTrim(pieDer.Substring(pieDer.IndexOf(",") + 1))
        Else
            pieDerTop = pieDer
            pieDerBot = ""
        End If

        ' These six values are what Load reads back and rejoins into the footer combos.
        pmt.UpdateOtrosDatos("firmaITop", pieIzqTop)
        pmt.UpdateOtrosDatos("firmaIBottom", pieIzqBot)
        pmt.UpdateOtrosDatos("firmaCTop", pieCenTop)
        pmt.UpdateOtrosDatos("firmaCBottom", pieCenBot)
        pmt.UpdateOtrosDatos("firmaDTop", pieDerTop)
        pmt.UpdateOtrosDatos("firmaDBottom", pieDerBot)

        'Fecha
        Fecha = tbFecha.Text.Replace("'", ".")
        ' The date is kept both as the last-used date setting and in the budget. Load reads only
        ' the budget value.
        SaveSetting("NORNEDOR", "Variables", "UltFecha", Fecha)
        pmt.UpdateOtrosDatos("fecha", Fecha)

        'Página de inicio
        Pagina = tbPag.Text
        ' An invalid page entry is replaced by "1" before CInt, so the conversion gets text that
        ' esValidaPagina accepts.
        If Not esValidaPagina(Pagina) Then Pagina = "1"
        pagina_listado(numero_listado) = CInt(Pagina)
        pmt.UpdateOtrosDatos("pagina", Pagina)

        ' Informar de si hay o no logo para el presupuesto.
        If cbLogotipo.Checked Then
            ' The budget flag is con_logo, while the setting con_logo5 is the one Load uses to
            ' restore the checkbox.
            pmt.UpdateOtrosDatos("con_logo", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_logo5", "SI")
        Else
            pmt.UpdateOtrosDatos("con_logo", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_logo5", "NO")
        End If


        ' Guardamos los precios de las opciones de contrata
        pmt.UpdateOtrosDatos("GG", CStr(gg))
        ' The parsed Decimal fields are saved, not the box text, so anything non-numeric is stored
        ' as 0.
        pmt.UpdateOtrosDatos("BI", CStr(bi))
        pmt.UpdateOtrosDatos("IVA", CStr(ic))
        pmt.UpdateOtrosDatos("BAJA", CStr(baja))
        pmt.UpdateOtrosDatos("HDO", CStr(hdo))
        pmt.UpdateOtrosDatos("HDEO", CStr(hdeo))
        pmt.UpdateOtrosDatos("IVAH", CStr(ih))

        pmt.UpdateOtrosDatos("NP1", CStr(np1))
        pmt.UpdateOtrosDatos("ND1", CStr(nd1))

        ' These two boxes are stored as raw text without parsing. Load restores them only when NP1
        ' or ND1 is non-zero.
        pmt.UpdateOtrosDatos("factura.nuevo_porcentaje1", tbNuevoPorcentaje1.Text)
        pmt.UpdateOtrosDatos("factura.nuevo_descuento1", tbNuevoDescuento1.Text)


        'nota superior
        If cbNotaSuperior.Checked Then
            ' When a note is checked, its text is stored in both the budget and the settings. When
            ' unchecked, only the "NO" flag is written and any earlier stored text is left as it
            ' was.
            NotaSup = tbNotaSuperior.Text.Replace("'", ".")
            pmt.UpdateOtrosDatos("nota_superior5", NotaSup)
            SaveSetting("NORNEDOR", "Variables", "NotaSuperior", NotaSup)
            SaveSetting("NORNEDOR", "Variables", "con_nota_sup5", "SI")
            pmt.UpdateOtrosDatos("con_nota_sup5", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_nota_sup5", "NO")
            pmt.UpdateOtrosDatos("con_nota_sup5", "NO")
        End If

        'nota inferior
        If cbNotaInferior.Checked Then
            NotaInf = tbNotaInferior.Text.Replace("'", ".")
            pmt.UpdateOtrosDatos("nota_inferior5", NotaInf)
            SaveSetting("NORNEDOR", "Variables", "Nota", NotaInf)
            SaveSetting("NORNEDOR", "Variables", "con_nota_inf5", "SI")
            pmt.UpdateOtrosDatos("con_nota_inf5", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_nota_inf5", "NO")
            pmt.UpdateOtrosDatos("con_nota_inf5", "NO")
        End If
    End Sub


    ''' <summary>
    ''' Hides the note text box while its note is switched off. The text is kept, so re-checking
    ''' shows it again.
    ''' </summary>
    Private Sub cbNotaSuperior_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbNotaSuperior.CheckedChanged
        'visibilidad activa-inactiva del textbox
        tbNotaSuperior.Visible = cbNotaSuperior.Checked
    End Sub

    Private Sub cbNotaInferior_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbNotaInferior.CheckedChanged
        'visibilidad activa-inactiva del textbox
        tbNotaInferior.Visible = cbNotaInferior.Checked
    End Sub


    ''' <summary>
    ''' Selecting the whole content on entry lets a typed value replace the old one.
    ''' </summary>
    Private Sub tbGG_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGG.Enter
        tbGG.SelectAll()
    End Sub

    Private Sub tbGG_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbGG.KeyDown
        ' The Down arrow moves to the next control through a simulated Tab key. Unlike most other
        ' price boxes, this one does not map Up to Shift+Tab.
        If e.KeyCode = Keys.Down Then
            SendKeys.Send("{Tab}")
        End If
    End Sub

    Private Sub tbGG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbGG.KeyPress
        ' Both "." and "," are turned into simbolo_decimal, so either key types the separator. For
        ' example, typing "," in "12" gives "12" plus simbolo_decimal, and a second separator key
        ' in "12,5" is swallowed.
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbGG.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbGG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGG.TextChanged
        ' Non-numeric text, including an empty box, counts as 0 rather than keeping the previous
        ' value.
        If Not IsNumeric(tbGG.Text) Then
            gg = 0.0
        Else
            gg = TDec(tbGG.Text)
        End If
    End Sub

    Private Sub tbBI_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBI.Enter
        tbBI.SelectAll()
    End Sub

    Private Sub tbBI_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBI.KeyDown
        ' Down and Up move forward and backward through controls as Tab and Shift+Tab. The same
        ' mapping is repeated in the IC, Baja, HDO and HDEO handlers.
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbBI_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbBI.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbBI.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbBI_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBI.TextChanged
        If Not IsNumeric(tbBI.Text) Then
            bi = 0.0
        Else
            bi = TDec(tbBI.Text)
        End If
    End Sub

    Private Sub tbIC_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIC.Enter
        tbIC.SelectAll()
    End Sub

    Private Sub tbIC_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbIC.KeyDown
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

    Private Sub tbIC_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIC.TextChanged
        If Not IsNumeric(tbIC.Text) Then
            ic = 0.0
        Else
            ic = TDec(tbIC.Text)
        End If
    End Sub

    Private Sub tbBaja_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBaja.Enter
        tbBaja.SelectAll()
    End Sub

    Private Sub tbBaja_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBaja.KeyDown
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

    Private Sub tbBaja_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBaja.TextChanged
        If Not IsNumeric(tbBaja.Text) Then
            baja = 0.0
        Else
            baja = TDec(tbBaja.Text)
        End If
    End Sub

    Private Sub tbHDO_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDO.Enter
        tbHDO.SelectAll()
    End Sub

    Private Sub tbHDO_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbHDO.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbHDO_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbHDO.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbHDO.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbHDO_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDO.TextChanged
        If Not IsNumeric(tbHDO.Text) Then
            hdo = 0.0
            ' Clearing HDO while HDEO is also 0 blanks IH, because tbIH_TextChanged accepts a
            ' value only when one of the two is non-zero.
            If hdo = 0 And hdeo = 0 Then tbIH.Text = ""
        Else
            hdo = TDec(tbHDO.Text)
        End If

    End Sub

    Private Sub tbHDEO_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDEO.Enter
        tbHDEO.SelectAll()
    End Sub

    Private Sub tbHDEO_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbHDEO.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbHDEO_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbHDEO.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbHDEO.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbHDEO_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDEO.TextChanged
        If Not IsNumeric(tbHDEO.Text) Then
            hdeo = 0.0
            ' This is the counterpart of the HDO rule: when both are 0, IH is cleared.
            If hdo = 0 And hdeo = 0 Then tbIH.Text = ""
        Else
            hdeo = TDec(tbHDEO.Text)
        End If
    End Sub

    Private Sub tbIH_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIH.Enter
        tbIH.SelectAll()
    End Sub

    Private Sub tbIH_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbIH.KeyDown
        ' IH only maps Up to Shift+Tab; Down is not handled here.
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbIH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbIH.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbIH.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbIH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIH.TextChanged
        ' IH cannot hold a value unless HDO or HDEO is non-zero. Setting Text to "" re-raises this
        ' handler once, and that run finds the box empty and sets ih to 0.
        If hdo = 0 And hdeo = 0 Then tbIH.Text = ""
        If Not IsNumeric(tbIH.Text) Then
            ih = 0.0
        Else
            ih = TDec(tbIH.Text)
        End If
    End Sub

    ''' <summary>
    ''' NP1 and ND1 have no key handlers, so they accept whatever text is typed, and non-numeric
    ''' text parses to 0.
    ''' </summary>
    Private Sub tbNP1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP1.TextChanged
        If Not IsNumeric(tbNP1.Text) Then
            np1 = 0.0
        Else
            np1 = TDec(tbNP1.Text)
        End If
    End Sub

    Private Sub tbND1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbND1.TextChanged
        If Not IsNumeric(tbND1.Text) Then
            nd1 = 0.0
        Else
            nd1 = TDec(tbND1.Text)
        End If
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills both chapter combos with the codes of the children of concept 0, in their stored
    ''' order, then chooses which selection modes are available.
    ''' </summary>
    Private Sub CargarCapitulos()
        Dim p As clsConcepto
        Dim p2 As clsConcepto
        Dim d As clsDescomposicion
        Dim id As Long
        Dim ct As Integer
        Dim codigo_capitulo As String
        Dim capitulo As Long

        d = pmt.Concepto(0).Descomposicion

        'Añadimos el número de capítulos
        For ct = 0 To d.numeroHijos - 1
            ' Each row of the root decomposition's data view gives the concept id of one chapter
            ' in its "hijo" column.
            id = d.data_view.Item(ct).Item("hijo")
            p = pmt.Concepto(id)
            codigo_capitulo = p.GetDataCodigo
            cbDesde.Items.Add(codigo_capitulo)
            cbHasta.Items.Add(codigo_capitulo)
        Next

        ' The defaults cover the full range with both combos locked, matching the "all chapters"
        ' mode.
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1

        cbDesde.Enabled = False
        cbHasta.Enabled = False

        ' With a single chapter an interval adds nothing, so that option is disabled.
        If cbDesde.Items.Count = 1 Then rbCapitulos.Enabled = False

        ' The selection mode needs rows selected in frmGrid1. It is checked at the root path "/",
        ' or when the last node of ruta_grid1 is a concept with subchapters. In every other case
        ' it is disabled.
        If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then
            rbSeleccion.Enabled = False
        Else
            If ruta_grid1 = "/" Then
                rbSeleccion.Checked = True
            Else
                capitulo = GetLastNode(ruta_grid1)
                p2 = pmt.Concepto(capitulo)
                If p2.contieneSubcapitulos Then
                    rbSeleccion.Checked = True
                Else
                    rbSeleccion.Enabled = False
                End If
            End If
        End If
    End Sub

    Private Sub rbTodos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTodos.Click
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1

        cbDesde.Enabled = False
        cbHasta.Enabled = False
    End Sub

    ''' <summary>
    ''' Starts the interval at the full range and unlocks both combos for editing.
    ''' </summary>
    Private Sub rbCapitulos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCapitulos.Click
        cbDesde.SelectedIndex = 0
        cbHasta.SelectedIndex = cbHasta.Items.Count - 1

        cbDesde.Enabled = True
        cbHasta.Enabled = True
    End Sub

    ''' <summary>
    ''' The combo texts are cleared and locked. "SELECCION" still takes its range from
    ''' cbHasta.Items.Count, which clearing the text does not change.
    ''' </summary>
    Private Sub rbSeleccion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSeleccion.Click
        cbDesde.Text = ""
        cbHasta.Text = ""

        cbDesde.Enabled = False
        cbHasta.Enabled = False
    End Sub


    ''' <summary>
    ''' Offers up to four remembered texts for each of the first two headers, skipping empty
    ''' settings. The budget's own values are then put in the combo text.
    ''' </summary>
    Private Sub CargarCabeceras()
        Dim tmp As String
        tmp = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
        If tmp <> "" Then cbCab1.Items.Add(tmp)
        tmp = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
        If tmp <> "" Then cbCab1.Items.Add(tmp)
        tmp = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
        If tmp <> "" Then cbCab1.Items.Add(tmp)
        tmp = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
        If tmp <> "" Then cbCab1.Items.Add(tmp)
        tmp = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
        If tmp <> "" Then cbCab2.Items.Add(tmp)
        tmp = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
        If tmp <> "" Then cbCab2.Items.Add(tmp)
        tmp = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
        If tmp <> "" Then cbCab2.Items.Add(tmp)
        tmp = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
        If tmp <> "" Then cbCab2.Items.Add(tmp)

        ' The budget's stored header wins over the list entries, and an empty stored value leaves
        ' the combo blank.
        cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
        cbCab2.Text = pmt.GetOtrosDatos("cab2", "")

        ' The budget title is always offered for the third header and is used when no
        ' NombreCabecera is stored.
        cbCab3.Items.Add(pmt.titulo)
        If pmt.GetOtrosDatos("NombreCabecera", "") <> "" Then
            cbCab3.Text = pmt.GetOtrosDatos("NombreCabecera", "")
        Else
            cbCab3.Text = pmt.titulo
        End If

    End Sub

    ''' <summary>
    ''' Saves the options before going back to frmReports, so returning keeps the user's edits.
    ''' </summary>
    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub

    ''' <summary>
    ''' Show does not wait for frmLogo to close, so the logo checkbox is enabled and checked at
    ''' once, whether or not a logo is then set.
    ''' </summary>
    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

End Class
