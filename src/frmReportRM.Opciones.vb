' Partial class of the report options form. It does two things: it saves the chosen listing
' options, and it keeps a set of amount and percentage fields current as the user types.
' GuardarOpciones pushes the options to pmt.UpdateOtrosDatos and to the registry, and it reads
' form-level state that the handlers below maintain: gg, bi, ic, baja, hp, hdo, hdeo and ih as
' numbers, and np1, np2, nd1 and nd2 as strings. Every amount box follows the same pattern: Enter
' selects all, arrow keys move focus, KeyPress normalises the decimal separator, and TextChanged
' parses the text and calls ActualizarImportes. The values saved are therefore whatever those
' handlers last stored.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing

Partial Public Class frmReportRM
    Inherits System.Windows.Forms.Form

#Region "Guardar opciones del listado"

    ''' <summary>
    ''' Writes the chosen options to two stores: report data through pmt.UpdateOtrosDatos, and the
    ''' user's registry settings under NORNEDOR\Variables through SaveSetting. Some options go to
    ''' only one store. Subchapters, footer texts and the total in words go only to the registry;
    ''' headers, signatures and amounts go only to pmt. Registry keys often carry a "1" suffix that
    ''' the pmt names lack, for example con_logo and con_logo1.
    ''' </summary>
    Private Sub GuardarOpciones()

        Dim cab1 As String
        Dim cab2 As String
        Dim cabTitulo As String
        Dim Pie1 As String
        Dim Pie2 As String
        Dim Fecha As String
        Dim Nota As String
        Dim NotaSuperior As String
        Dim Pag As String
        Dim i As Integer
        Dim total_letra As String


        '1. Guardar el tipo del listado, el intervalo de capítulos
        '-------------------------------------------------------------
        If rbReal.Checked = True Then
            ' Any state other than rbReal checked gives "TIPO", so tipo_listado only ever takes
            ' one of these two strings.
            tipo_listado = "REAL"
        Else
            tipo_listado = "TIPO"
        End If

        If rbTodos.Checked = True Then
            tipo_seleccion = "TODO"
            capitulo_inicial = 1
            capitulo_final = cbHasta.Items.Count
        ElseIf rbCapitulos.Checked = True Then
            tipo_seleccion = "INTERVALO"
            capitulo_inicial = cbDesde.SelectedIndex + 1
            capitulo_final = cbHasta.SelectedIndex + 1
        Else
            tipo_seleccion = "SELECCION"
            capitulo_inicial = 1
            capitulo_final = cbHasta.Items.Count
        End If

        ' Percentages are among the few options written to both stores: "con_porcentajes" in pmt
        ' and "con_porcentajes1" in the registry.
        If cbPorcentajes.Checked = True Then
            pmt.UpdateOtrosDatos("con_porcentajes", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes1", "SI")
        Else
            pmt.UpdateOtrosDatos("con_porcentajes", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes1", "NO")
        End If

        If cbSubcap.Checked = True Then
            SaveSetting("NORNEDOR", "Variables", "con_subcapitulos1", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_subcapitulos1", "NO")
        End If

        ' Elementos de la cabecera
        ' -------------------------
        cab1 = cbCab1.Text.Replace("'", ".")
        ' Apostrophes become periods in cab1 (previous line), cab2 and the title, as they do later
        ' in the footers, date, notes and contract title. The factura texts and the label texts
        ' further down are passed without this replacement.
        cab2 = cbCab2.Text.Replace("'", ".")
        cabTitulo = cbCab3.Text.Replace("'", ".")

        ' GuardarCabeceras is called after the replacement, so it receives the cleaned header
        ' texts rather than the raw combo text.
        Call GuardarCabeceras(cab1, cab2)

        pmt.UpdateOtrosDatos("cab1", cab1)
        pmt.UpdateOtrosDatos("cab2", cab2)

        ' Only the title gets a placeholder: an empty title is stored as "#Null#". An empty cab1
        ' or cab2 is passed to pmt as an empty string.
        If cabTitulo = "" Then cabTitulo = "#Null#"
        pmt.UpdateOtrosDatos("NombreCabecera", cabTitulo)

        Pie1 = cbPieIzquierdo.Text.Replace("'", ".")
        Pie2 = cbPieDerecho.Text.Replace("'", ".")

        ' An empty footer does not overwrite the registry, so clearing the box keeps the
        ' previously saved PieDePag1 value. The same holds for PieDePag3 below.
        If Pie1 <> "" Then
            SaveSetting("NORNEDOR", "Variables", "PieDePag1", Pie1)
        End If

        If Pie2 <> "" Then
            SaveSetting("NORNEDOR", "Variables", "PieDePag3", Pie2)
        End If

        'Pie en la aprobación
        ' ---------------------

        If Pie1.Contains(",") Then
            ' The footer splits at its first comma into two signature lines. The top part keeps
            ' the comma and the bottom part loses its leading spaces. "A, B, C" gives top "A," and
            ' bottom "B, C". "A," gives top "A," and an empty bottom.
            pieIzqTop = Pie1.Substring(0, Pie1.IndexOf(",") + 1)
            pieIzqBot = VB.LTrim(Pie1.Substring(Pie1.IndexOf(",") + 1))
        Else
            pieIzqTop = Pie1
            pieIzqBot = ""
        End If

        If Pie2.Contains(",") Then
            ' Same split as the left footer. Pie2 has already had its apostrophes replaced, so the
            ' two parts are cleaned too.
            pieDerTop = Pie2.Substring(0, Pie2.IndexOf(",") + 1)
            pieDerBot = VB.LTrim(Pie2.Substring(Pie2.IndexOf(",") + 1))
        Else
            pieDerTop = Pie2
            pieDerBot = ""
        End If

        ' All four signature parts are sent even when empty. pieIzqTop and the others are not
        ' locals, so they keep these values for the rest of the form after saving.
        pmt.UpdateOtrosDatos("firmaITop", pieIzqTop)
        pmt.UpdateOtrosDatos("firmaIBottom", pieIzqBot)
        pmt.UpdateOtrosDatos("firmaDTop", pieDerTop)
        pmt.UpdateOtrosDatos("firmaDBottom", pieDerBot)

        Fecha = tbFecha.Text.Replace("'", ".")
        ' The date text is stored as typed, with apostrophes replaced, and is not checked as a
        ' date. It goes to both the registry and pmt.
        SaveSetting("NORNEDOR", "Variables", "UltFecha", Fecha)
        pmt.UpdateOtrosDatos("fecha", Fecha)

        ' Número de página de inicio del listado
        Pag = tbPag.Text
        ' Empty or non-numeric text, or a number beyond the Integer range, falls back to page 1.
        ' pagina_listado gets the value rounded by CInt, half to even, so 2.5 becomes 2, while
        ' "pagina" stores the text as typed.
        If Not esValidaPagina(Pag) Then
            Pag = "1"
        End If
        ' Only element 1 of pagina_listado is set here.
        pagina_listado(1) = CInt(Pag)
        pmt.UpdateOtrosDatos("pagina", Pag)

        'Logotipo
        If cbLogotipo.Checked = True Then
            pmt.UpdateOtrosDatos("con_logo", "SI")
            SaveSetting("NORNEDOR", "Variables", "con_logo1", "SI")
        Else
            pmt.UpdateOtrosDatos("con_logo", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_logo1", "NO")
        End If


        ' GG, BI y IVA
        ' ------------
        pmt.UpdateOtrosDatos("textoGG", lblGG.Text)
        pmt.UpdateOtrosDatos("textoBI", lblBI.Text)
        pmt.UpdateOtrosDatos("textoBaja", lblBaja.Text)
        pmt.UpdateOtrosDatos("textoIVA", lblIVA.Text)

        ' These values come from the TextChanged handlers below, which leave 0 when a box holds
        ' non-numeric text. CStr formats them with the current culture, so the decimal separator
        ' in the stored text follows the system settings.
        pmt.UpdateOtrosDatos("GG", CStr(gg))
        pmt.UpdateOtrosDatos("BI", CStr(bi))
        pmt.UpdateOtrosDatos("IVA", CStr(ic))
        pmt.UpdateOtrosDatos("BAJA", CStr(baja))
        pmt.UpdateOtrosDatos("HP", CStr(hp))
        pmt.UpdateOtrosDatos("HDO", CStr(hdo))
        pmt.UpdateOtrosDatos("HDEO", CStr(hdeo))
        pmt.UpdateOtrosDatos("IVAH", CStr(ih))
        ' np1, np2, nd1 and nd2 are already strings, "0" when their box is not numeric, and are
        ' passed without conversion.
        pmt.UpdateOtrosDatos("NP1", np1)
        pmt.UpdateOtrosDatos("NP2", np2)
        pmt.UpdateOtrosDatos("ND1", nd1)
        pmt.UpdateOtrosDatos("ND2", nd2)


        'Factura regularización
        '-------------------------
        'Guardar los títulos de los porcentajes y descuentos y los ámbitos
        pmt.UpdateOtrosDatos("factura.nuevo_porcentaje1", tbNuevoPorcentaje1.Text.Substring(0, Math.Min(100, tbNuevoPorcentaje1.Text.Length)))
        ' Each factura title is cut to at most 100 characters; Math.Min keeps Substring in range
        ' for shorter or empty text. The scope combos are passed in full even when their handler
        ' has disabled them.
        pmt.UpdateOtrosDatos("factura.ambito_porcentaje1", cbANP1.Text)
        pmt.UpdateOtrosDatos("factura.nuevo_porcentaje2", tbNuevoPorcentaje2.Text.Substring(0, Math.Min(100, tbNuevoPorcentaje2.Text.Length)))
        pmt.UpdateOtrosDatos("factura.ambito_porcentaje2", cbANP2.Text)
        pmt.UpdateOtrosDatos("factura.nuevo_descuento1", tbNuevoDescuento1.Text.Substring(0, Math.Min(100, tbNuevoDescuento1.Text.Length)))
        pmt.UpdateOtrosDatos("factura.ambito_descuento1", cbAND1.Text)
        pmt.UpdateOtrosDatos("factura.nuevo_descuento2", tbNuevoDescuento2.Text.Substring(0, Math.Min(100, tbNuevoDescuento2.Text.Length)))
        pmt.UpdateOtrosDatos("factura.ambito_descuento2", cbAND2.Text)


        '2. Guardar las notas superior e inferior
        ' --------------------------------------------
        If cbNotaSuperior.Checked = True Then
            ' Only a checked note has its text written. When unchecked, only the flag changes to
            ' "NO" and any previously saved NotaSuperior text stays in the registry.
            NotaSuperior = tbNotaSuperior.Text.Replace("'", ".")
            pmt.UpdateOtrosDatos("nota_superior1", NotaSuperior)
            SaveSetting("NORNEDOR", "Variables", "NotaSuperior", NotaSuperior)
            SaveSetting("NORNEDOR", "Variables", "con_nota_sup1", "SI")
            pmt.UpdateOtrosDatos("con_nota_sup1", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_nota_sup1", "NO")
            pmt.UpdateOtrosDatos("con_nota_sup1", "NO")
        End If

        If cbNotaInferior.Checked = True Then
            ' Same rule as the upper note: when unchecked, the saved "Nota" text is left untouched
            ' and only the flag is updated.
            Nota = tbNotaInferior.Text.Replace("'", ".")
            pmt.UpdateOtrosDatos("nota_inferior1", Nota)
            SaveSetting("NORNEDOR", "Variables", "Nota", Nota)
            SaveSetting("NORNEDOR", "Variables", "con_nota_inf1", "SI")
            pmt.UpdateOtrosDatos("con_nota_inf1", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_nota_inf1", "NO")
            pmt.UpdateOtrosDatos("con_nota_inf1", "NO")
        End If

        ' Título a colocar acompañando al nombre de la contrata
        ' ------------------------------------------------------
        pmt.UpdateOtrosDatos("titulo_contrata", cbTituloContrata.Text.Replace("'", ".").ToUpper)

        ' Importe total en letra
        ' ----------------------
        If cbImporteLetra.Checked = True Then
            ' The total in words is built from importeTotal by modTools.Alfanumerico with the unit
            ' words passed as arguments. It is written to the registry only. When the box is
            ' unchecked, the previously saved total_en_letra remains.
            total_letra = modTools.Alfanumerico(importeTotal, "euros", "euro")
            SaveSetting("NORNEDOR", "Variables", "total_en_letra", total_letra)
            SaveSetting("NORNEDOR", "Variables", "con_total_letra1", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_total_letra1", "NO")
        End If

        ' Imagen ilustrativa del presupuesto
        ' ----------------------------------

        If cbImagenProyecto.Checked = True Then
            pmt.UpdateOtrosDatos("con_imagen", "SI")
            ' When the box is checked, pbImagenProyecto must hold an image and a non-null Tag, or
            ' these calls throw before any image setting is saved. The scale is always stored as
            ' "100". The file copied is the one named by the imagen field, sent to a fixed temp
            ' path.
            SaveSetting("NORNEDOR", "Variables", "imgHeight", pbImagenProyecto.Image.Height.ToString)
            SaveSetting("NORNEDOR", "Variables", "imgWidth", pbImagenProyecto.Image.Width.ToString)
            SaveSetting("NORNEDOR", "Variables", "imgName", pbImagenProyecto.Tag.ToString)
            SaveSetting("NORNEDOR", "Variables", "imgEscala", "100")
            SaveSetting("NORNEDOR", "Variables", "con_imagen1", "SI")
            CopiarArchivo(imagen, "C:\DALRODEX\NORNEDOR\Temp\imagen.jpg")
        Else
            pmt.UpdateOtrosDatos("con_imagen", "NO")
            SaveSetting("NORNEDOR", "Variables", "con_imagen1", "NO")
        End If


   End Sub

#End Region

    ''' <summary>
    ''' The note box and its button are shown or hidden together, following the checkbox.
    ''' </summary>
    Private Sub cbNotaSuperior_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbNotaSuperior.CheckedChanged
        tbNotaSuperior.Visible = cbNotaSuperior.Checked
        Button2.Visible = cbNotaSuperior.Checked
    End Sub

    ''' <summary>
    ''' Same toggle as the upper note, for the lower note box and its button.
    ''' </summary>
    Private Sub cbNotaInferior_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbNotaInferior.CheckedChanged
        tbNotaInferior.Visible = cbNotaInferior.Checked
        Button3.Visible = cbNotaInferior.Checked
    End Sub


    ''' <summary>
    ''' Selecting all on entry lets the first keystroke replace the whole amount.
    ''' </summary>
    Private Sub tbGG_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGG.Enter
        tbGG.SelectAll()
    End Sub

    Private Sub tbGG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbGG.KeyDown
        ' tbGG handles only Down and no Up, which makes it the first box in the arrow-key chain.
        ' SendKeys moves focus as a Tab would.
        If e.KeyCode = System.Windows.Forms.Keys.Down Then SendKeys.Send("{Tab}")
    End Sub

    Private Sub tbGG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbGG.KeyPress
        ' Both "." and "," are accepted and turned into the first character of simbolo_decimal. A
        ' second separator is swallowed. For example, with simbolo_decimal "," and text "12",
        ' typing "." gives "12,"; typing "." again does nothing. The check looks at the whole
        ' text, including any selected part.
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbGG.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub
    Private Sub tbGG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGG.TextChanged
        ' The handler runs on every change, including partial input. Empty text or a lone
        ' separator fails IsNumeric and sets gg to 0. ActualizarImportes then recomputes from all
        ' the shared amounts.
        If IsNumeric(tbGG.Text) = False Then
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
        ' Down and Up send Tab and Shift+Tab, so the arrows move through the amount boxes in tab
        ' order.
        If e.KeyCode = System.Windows.Forms.Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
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
        ' Same parse as tbGG: non-numeric text leaves bi at 0 before the recalculation.
        If IsNumeric(tbBI.Text) = False Then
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
        If e.KeyCode = System.Windows.Forms.Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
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
        ' ic is the value GuardarOpciones stores under "IVA".
        If IsNumeric(tbIC.Text) = False Then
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
        If e.KeyCode = System.Windows.Forms.Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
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
        ' Same parse rule: baja falls to 0 whenever the text is not numeric.
        If IsNumeric(tbBaja.Text) = False Then
            baja = 0
        Else
            baja = TDec(tbBaja.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbHP_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHP.Enter
        tbHP.SelectAll()
    End Sub

    Private Sub tbHP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbHP.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbHP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbHP.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbHP.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbHP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHP.TextChanged
        If IsNumeric(tbHP.Text) = False Then
            hp = 0
            ' Only a non-numeric hp can clear tbIH, and only when hdo and hdeo are also 0; typing
            ' "0" sets hp through TDec and leaves tbIH alone. Clearing tbIH raises its own
            ' TextChanged, which zeroes ih and calls ActualizarImportes before this handler calls
            ' it again.
            If hp = 0 And hdo = 0 And hdeo = 0 Then tbIH.Text = ""
        Else
            hp = TDec(tbHP.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbHDO_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDO.Enter
        tbHDO.SelectAll()
    End Sub

    Private Sub tbHDO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbHDO.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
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
        If IsNumeric(tbHDO.Text) = False Then
            hdo = 0
            ' Same rule as tbHP: tbIH is cleared only from the non-numeric branch and only when
            ' all three amounts are 0.
            If hp = 0 And hdo = 0 And hdeo = 0 Then tbIH.Text = ""
        Else
            hdo = TDec(tbHDO.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbHDEO_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHDEO.Enter
        tbHDEO.SelectAll()
    End Sub

    Private Sub tbHDEO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbHDEO.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Down Then SendKeys.Send("{Tab}")
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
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
        If IsNumeric(tbHDEO.Text) = False Then
            hdeo = 0
            ' Same rule as tbHP, applied from the third of the three amounts that govern tbIH.
            If hp = 0 And hdo = 0 And hdeo = 0 Then tbIH.Text = ""
        Else
            hdeo = TDec(tbHDEO.Text)
        End If
        ActualizarImportes()
    End Sub

    Private Sub tbIH_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbIH.Enter
        tbIH.SelectAll()
    End Sub

    Private Sub tbIH_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbIH.KeyDown
        ' tbIH handles only Up, which makes it the last box in the arrow-key chain.
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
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
        ' While hp, hdo and hdeo are all 0, any text typed here is erased at once, so ih stays 0.
        ' An amount in tbIH only holds once at least one of the three is non-zero.
        If hp = 0 And hdo = 0 And hdeo = 0 Then tbIH.Text = ""
        If IsNumeric(tbIH.Text) = False Then
            ih = 0
        Else
            ih = TDec(tbIH.Text)
        End If
        ActualizarImportes()
    End Sub

    ' Factura de Regularización
    '--------------------------

    Private Sub tbNP1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP1.Enter
        tbNP1.SelectAll()
    End Sub

    Private Sub tbNP1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNP1.KeyDown
        ' Only Up moves focus here; Down keeps its default behaviour.
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbNP1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbNP1.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbNP1.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbNP1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP1.TextChanged
        ' Non-numeric text stores the string "0" and disables the scope combo, so a scope can only
        ' be chosen while there is a numeric value. A numeric value passes through TDec and CStr,
        ' so np1 follows CStr's formatting rather than the typed text.
        If IsNumeric(tbNP1.Text) = False Then
            np1 = "0"
            cbANP1.Enabled = False
        Else
            np1 = CStr(TDec(tbNP1.Text))
            cbANP1.Enabled = True
        End If
        ' ColocarTextosNuevos runs before ActualizarImportes, so the new texts are placed before
        ' the amounts are recalculated.
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

    Private Sub tbNP2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP2.Enter
        tbNP2.SelectAll()
    End Sub

    Private Sub tbNP2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNP2.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbNP2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbNP2.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbNP2.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbNP2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNP2.TextChanged
        ' Same rule as tbNP1: np2 becomes "0" and cbANP2 is disabled until the text is numeric.
        If IsNumeric(tbNP2.Text) = False Then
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
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbND1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbND1.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbND1.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbND1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbND1.TextChanged
        ' Same rule for the first discount: nd1 becomes "0" and cbAND1 is disabled while the text
        ' is not numeric.
        If IsNumeric(tbND1.Text) = False Then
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
        If e.KeyCode = System.Windows.Forms.Keys.Up Then SendKeys.Send("+{Tab}")
    End Sub

    Private Sub tbND2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbND2.KeyPress
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If tbND2.Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        End If
    End Sub

    Private Sub tbND2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbND2.TextChanged
        ' Same rule for the second discount, followed by the same text-then-amount update order.
        If IsNumeric(tbND2.Text) = False Then
            nd2 = "0"
            cbAND2.Enabled = False
        Else
            nd2 = CStr(TDec(tbND2.Text))
            cbAND2.Enabled = True
        End If
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

End Class
