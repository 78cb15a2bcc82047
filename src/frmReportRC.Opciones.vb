' Collects the report options from this form and saves them, and keeps the form's numeric amounts
' in step with their text boxes. GuardarOpciones writes each option through pmt.UpdateOtrosDatos,
' through SaveSetting, or through both. It takes the amounts from form-level fields (ded, gg, bi,
' ic, baja, ret, hdo, hdeo, ih, np1, np2, nd1, nd2), not from the boxes, so it relies on the
' TextChanged handlers having already copied each box into its field. The handlers for each amount
' box select the text on entry, move focus with the arrow keys, normalise the decimal key, and
' call ActualizarImportes after every change.
Imports System.Data.OleDb
Imports ADODB
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class frmReportRC
    Inherits System.Windows.Forms.Form

#Region "Opciones"



    ''' <summary>
    ''' Saves the screen's options to two places: pmt.UpdateOtrosDatos and the VB SaveSetting store
    ''' under "NORNEDOR\Variables". Several values go only to one of them. Free text has every
    ''' apostrophe turned into a dot before storing.
    ''' </summary>
    Private Sub GuardarOpciones()
        Dim cab1 As String, cab2 As String, cab3 As String
        Dim fecha As String, nota As String, notaSup As String, notaInf As String
        Dim pie1 As String, pie2 As String, pie3 As String
        Dim tituloCert As String, imp_alf As String
        ' The title comes from the certification box or the liquidation box, depending on the
        ' radio button. Apostrophes are replaced before the comparison below.
        If rbCertificacion.Checked Then
            tituloCert = tbTituloCertificacion.Text.Replace("'", ".")
        Else
            tituloCert = tbTituloLiquidacion.Text.Replace("'", ".")
        End If
        ' A title equal to the default "Nº " & num_cert is stored as the marker "_" instead of the
        ' text. For example, with num_cert 7 and the box still reading "Nº 7", pmt gets "_".
        If tituloCert <> "Nº " & num_cert Then
            pmt.UpdateOtrosDatos("tituloCert", tituloCert)
        Else
            pmt.UpdateOtrosDatos("tituloCert", "_")
        End If
        If rbTodos.Checked Then
            tipo_seleccion = "TODO"
            capitulo_inicial = 1
            capitulo_final = cbHasta.Items.Count
        ElseIf rbCapitulos.Checked Then
            tipo_seleccion = "INTERVALO"
            ' SelectedIndex is zero-based, so adding 1 gives the chapter number. With Desde at
            ' index 2 and Hasta at index 4, the range is 3 to 5. A combo with no selection gives
            ' 0. Nothing here checks that the start is not past the end.
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        Else
            tipo_seleccion = "SELECCION"
            capitulo_inicial = 1
            capitulo_final = cbHasta.Items.Count
        End If

        ' The same flag is written under two different keys: "con_porcentajes" for pmt and
        ' "con_porcentajes3" for the settings store.
        If cbPorcentajes.Checked Then
            pmt.UpdateOtrosDatos("con_porcentajes", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes3", "SI")
        Else
            pmt.UpdateOtrosDatos("con_porcentajes", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes3", "NO")
        End If
        ' importe_ejecucion_certificado is written only when the box is checked. Unchecking it
        ' leaves the last saved amount in the settings store.
        If cbUltimaCert.Checked Then
            SaveSetting("NORNEDOR", "Variables", "mostrar_ultima_cert", "SI")
            SaveSetting("NORNEDOR", "Variables", "importe_ejecucion_certificado", importeEjecucion.ToString)
        Else
            SaveSetting("NORNEDOR", "Variables", "mostrar_ultima_cert", "NO")
        End If

        cab1 = cbCab1.Text.Replace("'", ".")
        cab2 = cbCab2.Text.Replace("'", ".")
        cab3 = cbCab3.Text.Replace("'", ".")
        ' Only the first two headers go to GuardarCabeceras. The third is saved under
        ' "NombreCabecera", with "#Null#" written in place of empty text.
        GuardarCabeceras(cab1, cab2)
        pmt.UpdateOtrosDatos("cab1", cab1)
        pmt.UpdateOtrosDatos("cab2", cab2)
        If cab3 = "" Then cab3 = "#Null#"
        pmt.UpdateOtrosDatos("NombreCabecera", cab3)
        pie1 = cbPieIzquierdo.Text.Replace("'", ".")
        pie2 = cbPieCentral.Text.Replace("'", ".")
        pie3 = cbPieDerecho.Text.Replace("'", ".")
        ' An empty footer is not written to the settings store, so the previous text stays there.
        ' pmt still receives empty top and bottom parts for it below.
        If pie1 <> "" Then SaveSetting("NORNEDOR", "Variables", "PieDePag1", pie1)
        If pie2 <> "" Then SaveSetting("NORNEDOR", "Variables", "PieDePag2", pie2)
        If pie3 <> "" Then SaveSetting("NORNEDOR", "Variables", "PieDePag3", pie3)
        ' Each footer is split at its first comma only. The top part keeps the comma, and the
        ' bottom part loses its leading spaces. For example, "Director, Jefe de obra" gives a top
        ' of "Director," and a bottom of "Jefe de obra". Any later commas stay in the bottom part.
        If pie1.Contains(",") Then
            pieIzqTop = pie1.Substring(0, pie1.IndexOf(",") + 1)
            pieIzqBot = LTrim(pie1.Substring(pie1.IndexOf(",") + 1))
        Else
            pieIzqTop = pie1
            pieIzqBot = ""
        End If
        If pie2.Contains(",") Then
            pieCenTop = pie2.Substring(0, pie2.IndexOf(",") + 1)
            pieCenBot = LTrim(pie2.Substring(pie2.IndexOf(",") + 1))
        Else
            pieCenTop = pie2
            pieCenBot = ""
        End If
        If pie3.Contains(",") Then
            pieDerTop = pie3.Substring(0, pie3.IndexOf(",") + 1)
            pieDerBot = LTrim(pie3.Substring(pie3.IndexOf(",") + 1))
        Else
            pieDerTop = pie3
            pieDerBot = ""
        End If

        ' pmt gets the six split parts under the firma keys, while the settings store keeps only
        ' the unsplit footer texts.
        pmt.UpdateOtrosDatos("firmaITop", pieIzqTop)
        pmt.UpdateOtrosDatos("firmaIBottom", pieIzqBot)
        pmt.UpdateOtrosDatos("firmaCTop", pieCenTop)
        pmt.UpdateOtrosDatos("firmaCBottom", pieCenBot)
        pmt.UpdateOtrosDatos("firmaDTop", pieDerTop)
        pmt.UpdateOtrosDatos("firmaDBottom", pieDerBot)

        ' The date is stored as typed, after replacing apostrophes. Its format is not checked.
        fecha = tbFecha.Text.Replace("'", ".")
        SaveSetting("NORNEDOR", "Variables", "UltFecha", fecha)
        pmt.UpdateOtrosDatos("fecha", fecha)
        ' The page text is not put through the apostrophe replacement used for the other free
        ' text.
        nota = tbPag.Text
        ' Non-numeric page text, or a value outside the Integer range, falls back to "1". CInt
        ' rounds a decimal entry half to even.
        If Not esValidaPagina(nota) Then nota = "1"
        pagina_listado(numero_listado) = CInt(nota)
        ' pmt receives the page text itself, not the CInt result. A decimal entry is therefore
        ' stored as typed in pmt, but rounded in pagina_listado.
        pmt.UpdateOtrosDatos("pagina", nota)

        If cbLogotipo.Checked Then
            pmt.UpdateOtrosDatos("con_logo", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_logo3", "SI")
        Else
            pmt.UpdateOtrosDatos("con_logo", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_logo3", "NO")
        End If

        ' CStr formats these decimals with the current culture, so the stored decimal separator
        ' follows the machine's locale. np1 to nd2 are already strings and are passed unchanged.
        pmt.UpdateOtrosDatos("DED", CStr(ded))
        pmt.UpdateOtrosDatos("GG", CStr(gg))
        pmt.UpdateOtrosDatos("BI", CStr(bi))
        pmt.UpdateOtrosDatos("IVA", CStr(ic))
        pmt.UpdateOtrosDatos("BAJA", CStr(baja))
        pmt.UpdateOtrosDatos("RET", CStr(ret))
        pmt.UpdateOtrosDatos("HDO", CStr(hdo))
        pmt.UpdateOtrosDatos("HDEO", CStr(hdeo))
        pmt.UpdateOtrosDatos("IVAH", CStr(ih))
        pmt.UpdateOtrosDatos("NP1", np1)
        pmt.UpdateOtrosDatos("NP2", np2)
        pmt.UpdateOtrosDatos("ND1", nd1)
        pmt.UpdateOtrosDatos("ND2", nd2)

        ' Each new-percentage and new-discount text is cut to at most 100 characters. Empty text
        ' gives Math.Min(100, 0) = 0 and stores an empty string. The scope combos are stored
        ' without truncation.
        pmt.UpdateOtrosDatos("factura.nuevo_porcentaje1", tbNuevoPorcentaje1.Text.Substring(0, Math.Min(100, tbNuevoPorcentaje1.Text.Length)))
        pmt.UpdateOtrosDatos("factura.ambito_porcentaje1", cbANP1.Text)
        pmt.UpdateOtrosDatos("factura.nuevo_porcentaje2", tbNuevoPorcentaje2.Text.Substring(0, Math.Min(100, tbNuevoPorcentaje2.Text.Length)))
        pmt.UpdateOtrosDatos("factura.ambito_porcentaje2", cbANP2.Text)
        pmt.UpdateOtrosDatos("factura.nuevo_descuento1", tbNuevoDescuento1.Text.Substring(0, Math.Min(100, tbNuevoDescuento1.Text.Length)))
        pmt.UpdateOtrosDatos("factura.ambito_descuento1", cbAND1.Text)
        pmt.UpdateOtrosDatos("factura.nuevo_descuento2", tbNuevoDescuento2.Text.Substring(0, Math.Min(100, tbNuevoDescuento2.Text.Length)))
        pmt.UpdateOtrosDatos("factura.ambito_descuento2", cbAND2.Text)

        ' The note text is written only while the box is checked. When it is unchecked, only the
        ' flag changes to "NO", and the earlier nota_superior3 and NotaSuperior values stay as
        ' they were.
        If cbNotaSuperior.Checked Then
            notaSup = tbNotaSuperior.Text.Replace("'", ".")
            pmt.UpdateOtrosDatos("nota_superior3", notaSup)
            SaveSetting("NORNEDOR", "Variables", "NotaSuperior", notaSup)
            SaveSetting("NORNEDOR", "Variables", "con_nota_sup3", "SI")
            pmt.UpdateOtrosDatos("con_nota_sup3", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_nota_sup3", "NO")
            pmt.UpdateOtrosDatos("con_nota_sup3", "NO")
        End If

        ' The lower note uses the setting key "Nota", not a name that mirrors "NotaSuperior". Keep
        ' it that way, or previously saved notes will no longer be found under the key.
        If cbNotaInferior.Checked Then
            notaInf = tbNotaInferior.Text.Replace("'", ".")
            pmt.UpdateOtrosDatos("nota_inferior3", notaInf)
            SaveSetting("NORNEDOR", "Variables", "Nota", notaInf)
            SaveSetting("NORNEDOR", "Variables", "con_nota_inf3", "SI")
            pmt.UpdateOtrosDatos("con_nota_inf3", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_nota_inf3", "NO")
            pmt.UpdateOtrosDatos("con_nota_inf3", "NO")
        End If

        ' The total in words is built from importeTotal at the moment of saving. It goes only to
        ' the settings store and is not sent to pmt.
        If cbImporteLetra.Checked Then
            imp_alf = Alfanumerico(importeTotal, "euros", "euro")
            SaveSetting("NORNEDOR", "Variables", "total_en_letra", imp_alf)
            SaveSetting("NORNEDOR", "Variables", "con_total_letra3", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_total_letra3", "NO")
        End If

    End Sub

#End Region

#Region "Manejo de teclas y eventos"

    ''' <summary>
    ''' Unchecking only hides the note box and keeps its text. Checking the box again shows the same
    ''' text.
    ''' </summary>
    Private Sub cbNotaSuperior_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNotaSuperior.CheckedChanged
        tbNotaSuperior.Visible = cbNotaSuperior.Checked
    End Sub

    Private Sub cbNotaInferior_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNotaInferior.CheckedChanged
        tbNotaInferior.Visible = cbNotaInferior.Checked
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry means the first key typed replaces the whole value.
    ''' </summary>
    Private Sub tbDeducion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDeducion.Enter
        tbDeducion.SelectAll()
    End Sub

    ''' <summary>
    ''' This box moves focus only with Down, which SendKeys turns into a Tab keystroke. Up is not
    ''' handled here.
    ''' </summary>
    Private Sub tbDeducion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDeducion.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
    End Sub

    ''' <summary>
    ''' A "." is swallowed and a "," keystroke is sent in its place, so this box always uses a
    ''' comma, whatever simbolo_decimal is. The sent comma arrives as a new KeyPress, which this
    ''' handler lets through. Unlike the other boxes, a second separator is not blocked.
    ''' </summary>
    Private Sub tbDeducion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDeducion.KeyPress
        If CStr(e.KeyChar) = "." Then
            e.Handled = True
            SendKeys.Send(",")
        End If
    End Sub

    ''' <summary>
    ''' Only empty text or a lone comma counts as zero here. Any other text, numeric or not, goes
    ''' straight to TDec, whereas the later boxes test IsNumeric first.
    ''' </summary>
    Private Sub tbDeducion_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDeducion.TextChanged
        If tbDeducion.Text = "," Or tbDeducion.Text = "" Then
            ded = 0
        Else
            ded = TDec(tbDeducion.Text)
        End If
        ' Totals are recalculated on every text change, which means every keystroke, not only when
        ' the box loses focus.
        ActualizarImportes()
    End Sub

    Private Sub tbGG_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGG.Enter
        tbGG.SelectAll()
    End Sub

    Private Sub tbGG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbGG.KeyDown
        ' Down and Up become Tab and Shift+Tab, so the arrows walk through the amount boxes in tab
        ' order.
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbGG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbGG.KeyPress
        ' Either "." or "," is rewritten to simbolo_decimal. The key is dropped if the box already
        ' contains that symbol. For example, typing "12", then ".", then "," gives "12" plus one
        ' separator. Pasted text does not pass through this check.
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbGG.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbGG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGG.TextChanged
        ' Text that is not numeric, including partial input such as "-" or an empty box, sets the
        ' amount to 0 instead of raising an error.
        If Not IsNumeric(tbGG.Text) Then
            gg = 0
        Else
            gg = TDec(tbGG.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbBI_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBI.Enter
        tbBI.SelectAll()
    End Sub

    Private Sub tbBI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBI.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    ''' <summary>
    ''' Same decimal-key rule as tbGG.
    ''' </summary>
    Private Sub tbBI_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbBI.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbBI.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same IsNumeric fallback to 0 as tbGG.
    ''' </summary>
    Private Sub tbBI_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBI.TextChanged
        If Not IsNumeric(tbBI.Text) Then
            bi = 0
        Else
            bi = TDec(tbBI.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbIC_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIC.Enter
        tbIC.SelectAll()
    End Sub

    Private Sub tbIC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbIC.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbIC_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbIC.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbIC.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The IVA box fills ic, which GuardarOpciones saves under "IVA".
    ''' </summary>
    Private Sub tbIC_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIC.TextChanged
        If Not IsNumeric(tbIC.Text) Then
            ic = 0
        Else
            ic = TDec(tbIC.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbBaja_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBaja.Enter
        tbBaja.SelectAll()
    End Sub

    Private Sub tbBaja_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBaja.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbBaja_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbBaja.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbBaja.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same parsing and recalculation as the other amount boxes.
    ''' </summary>
    Private Sub tbBaja_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBaja.TextChanged
        If Not IsNumeric(tbBaja.Text) Then
            baja = 0
        Else
            baja = TDec(tbBaja.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbRetencion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRetencion.Enter
        tbRetencion.SelectAll()
    End Sub

    Private Sub tbRetencion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbRetencion.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbRetencion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRetencion.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbRetencion.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The retention box fills ret, saved under "RET".
    ''' </summary>
    Private Sub tbRetencion_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRetencion.TextChanged
        If Not IsNumeric(tbRetencion.Text) Then
            ret = 0
        Else
            ret = TDec(tbRetencion.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbHDO_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDO.Enter
        tbHDO.SelectAll()
    End Sub

    Private Sub tbHDO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbHDO.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbHDO_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbHDO.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbHDO.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' When hdo becomes zero and hdeo is already zero, tbIH is cleared. That raises
    ''' tbIH_TextChanged, which recalculates once, and this handler then recalculates again.
    ''' </summary>
    Private Sub tbHDO_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDO.TextChanged
        If Not IsNumeric(tbHDO.Text) Then
            hdo = 0
            If hdo = 0 And hdeo = 0 Then
                tbIH.Text = ""
            End If
        Else
            hdo = TDec(tbHDO.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbHDEO_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDEO.Enter
        tbHDEO.SelectAll()
    End Sub

    Private Sub tbHDEO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbHDEO.KeyDown
        If e.KeyCode = Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbHDEO_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbHDEO.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbHDEO.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like tbDeducion, only empty text or a lone comma counts as zero. Other text goes to TDec
    ''' without an IsNumeric check.
    ''' </summary>
    Private Sub tbHDEO_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDEO.TextChanged
        If tbHDEO.Text = "," Or tbHDEO.Text = "" Then
            hdeo = 0
            ' hdeo was just set to zero, so this test depends only on hdo. tbIH is emptied when
            ' both hour amounts are zero.
            If hdo = 0 And hdeo = 0 Then
                tbIH.Text = ""
            End If
        Else
            hdeo = TDec(tbHDEO.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbIH_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIH.Enter
        tbIH.SelectAll()
    End Sub

    Private Sub tbIH_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbIH.KeyDown
        ' This box moves focus only with Up. Down is not handled here.
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbIH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbIH.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbIH.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbIH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIH.TextChanged
        ' While both hdo and hdeo are zero, tbIH is forced empty, so anything typed into it is
        ' undone at once. Setting the text inside this handler raises the event once more. On that
        ' pass the text is already "", so setting it again causes no further change event, and ih
        ' ends at 0.
        If hdo = 0 And hdeo = 0 Then
            tbIH.Text = ""
        End If
        If Not IsNumeric(tbIH.Text) Then
            ih = 0
        Else
            ih = TDec(tbIH.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbNP1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP1.Enter
        tbNP1.SelectAll()
    End Sub

    Private Sub tbNP1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNP1.KeyDown
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbNP1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbNP1.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbNP1.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The new percentage is kept as a string. Non-numeric text stores "0" and disables the scope
    ''' combo, so a scope can only be chosen while a number is present.
    ''' </summary>
    Private Sub tbNP1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP1.TextChanged
        If Not IsNumeric(tbNP1.Text) Then
            np1 = "0"
            cbANP1.Enabled = False
        Else
            np1 = CStr(TDec(tbNP1.Text))
            cbANP1.Enabled = True
        End If
        ' The new texts are placed before the totals are recalculated.
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

    Private Sub tbNP2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP2.Enter
        tbNP2.SelectAll()
    End Sub

    Private Sub tbNP2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNP2.KeyDown
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbNP2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbNP2.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbNP2.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same logic as tbNP1, for the second new percentage and its scope combo cbANP2.
    ''' </summary>
    Private Sub tbNP2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP2.TextChanged
        If Not IsNumeric(tbNP2.Text) Then
            np2 = "0"
            cbANP2.Enabled = False
        Else
            np2 = CStr(TDec(tbNP2.Text))
            cbANP2.Enabled = True
        End If
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

    Private Sub tbND1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbND1.Enter
        tbND1.SelectAll()
    End Sub

    Private Sub tbND1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbND1.KeyDown
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbND1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbND1.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbND1.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same logic as tbNP1, for the first new discount and its scope combo cbAND1.
    ''' </summary>
    Private Sub tbND1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbND1.TextChanged
        If Not IsNumeric(tbND1.Text) Then
            nd1 = "0"
            cbAND1.Enabled = False
        Else
            nd1 = CStr(TDec(tbND1.Text))
            cbAND1.Enabled = True
        End If
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

    Private Sub tbND2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbND2.Enter
        tbND2.SelectAll()
    End Sub

    Private Sub tbND2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbND2.KeyDown
        If e.KeyCode = Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    ''' <summary>
    ''' Same decimal-key rule as the other amount boxes, applied to the second new discount.
    ''' </summary>
    Private Sub tbND2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbND2.KeyPress
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If tbND2.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

#End Region

End Class
