' Computes and displays the amounts for a certification or settlement report and prepares its
' headers. CargarCapitulos fills the chapter combos and the arrays importe_capitulos and
' importe_uc_capitulos from pmt. It also precomputes the base amount for each of the three scopes:
' all chapters, a Desde–Hasta range, or the rows selected in frmGrid1. The radio buttons, range
' combos and cbUltimaCert only choose which of the six precomputed figures ActualizarImportes
' starts from, and it then cascades them through the percentage fields into the text boxes.
' Handlers exit while isOpening is set, so loading options does not trigger recalculation.
Option Explicit On

Imports ADODB

Partial Public Class frmReportRC
    Inherits System.Windows.Forms.Form

  ' Opciones

  ' Indica si se está inicializando las opciones (menos líos en algunos campos)

  Private Sub tbND2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbND2.TextChanged
    ' A non-numeric or empty entry sets nd2 to zero and disables cbAND2, so it adds nothing to
    ' either the PEM or the PEC group; the labels and all totals are then refreshed.
    If Not IsNumeric(tbND2.Text) Then
      nd2 = 0
      cbAND2.Enabled = False
    Else
      nd2 = TDec(tbND2.Text)
      cbAND2.Enabled = True
    End If
    ColocarTextosNuevos()
    ActualizarImportes()
  End Sub

  ''' <summary>
  ''' Together with rbLiquidacion_CheckedChanged, this keeps exactly one of the two title boxes
  ''' enabled; this handler reacts to Click, the other to CheckedChanged.
  ''' </summary>
  Private Sub rbCertificacion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCertificacion.Click
    If rbCertificacion.Checked Then
      tbTituloCertificacion.Enabled = True
      tbTituloLiquidacion.Enabled = False
    Else
      tbTituloCertificacion.Enabled = False
      tbTituloLiquidacion.Enabled = True
    End If
  End Sub

  Private Sub rbLiquidacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbLiquidacion.CheckedChanged
    If rbLiquidacion.Checked Then
      tbTituloCertificacion.Enabled = False
      tbTituloLiquidacion.Enabled = True
    Else
      tbTituloCertificacion.Enabled = True
      tbTituloLiquidacion.Enabled = False
    End If
  End Sub

  ' Importes de ejecución totales certificados o sin ultima certificación
  ' Importes de ejecución de los capítulos entre desde y hasta incluídos (también si sólo hay uno) certificados o sin última certificación
  ' Importes de ejecución marcados en el Grid1 certificados o sin última certificación

  Public Sub ActualizarImportes()
    If isOpening Then		' Para que no actualice importes mientras está cargando las opciones
      Exit Sub
    End If
    ' Picks the base from six fields set by CargarCapitulos and the range handlers. The scope
    ' comes from rbTodos, rbCapitulos or otherwise the grid selection; the UC variant is used when
    ' cbUltimaCert is checked.
    If cbUltimaCert.Checked Then
      If rbTodos.Checked Then
        importeEjecucion = importeEjecucionTotalUC
      ElseIf rbCapitulos.Checked Then
        importeEjecucion = importeEjecucionCapitulosUC
      Else
        importeEjecucion = importeEjecucionSeleccionUC
      End If
    Else
      If rbTodos.Checked Then
        importeEjecucion = importeEjecucionTotal
      ElseIf rbCapitulos.Checked Then
        importeEjecucion = importeEjecucionCapitulos
      Else
        importeEjecucion = importeEjecucionSeleccion
      End If
    End If
    ' With decDC = 2 the format is "0.00", so 1234.5 is shown as 1234.50.
    Dim formato = "0." & StrDup(decDC, "0")
    tbImporteEjecucion.Text = Format(importeEjecucion, formato)
    ' When cbUltimaCert is checked, the deduction ded is ignored and the difference equals the
    ' execution amount.
    If cbUltimaCert.Checked Then
      tbImporteDeducion.Text = Format("0", formato)
      importeDiferenciaDeducion = importeEjecucion - RoundDec(0, decDC)
    Else
      tbImporteDeducion.Text = Format(ded, formato)
      importeDiferenciaDeducion = importeEjecucion - RoundDec(ded, decDC)
    End If
    tbImporteDiferencia.Text = Format(importeDiferenciaDeducion, formato)
    ' GG and BI are percentages of the difference after deduction. With difference 1000, gg 13, bi
    ' 6 and decDC 2, GG is 130.00, BI is 60.00 and importeSuma is 1190.00.
    importeGG = RoundDec(gg * importeDiferenciaDeducion / 100, decDC)
    tbImporteGG.Text = Format(importeGG, formato)
    importeBI = RoundDec(bi * importeDiferenciaDeducion / 100, decDC)
    tbImporteBI.Text = Format(importeBI, formato)
    importeSuma = importeDiferenciaDeducion + importeGG + importeBI
    ' The discount is applied with a negative sign on the sum. With baja 10 that gives -119.00 and
    ' importeDiferencia 1071.00; with ic 21, IC is 224.91 and importeContrata is 1295.91.
    importeBaja = RoundDec(-baja * importeSuma / 100, decDC)
    tbImporteBaja.Text = Format(importeBaja, formato)
    importeDiferencia = importeSuma + importeBaja
    importeIC = RoundDec(ic * importeDiferencia / 100, decDC)
    tbImporteIC.Text = Format(importeIC, formato)
    importeContrata = importeDiferencia + importeIC
    importeNPE = 0
    importeNDE = 0
    ' New percentages marked "sobre PEM" are taken on importeEjecucion, not on the deducted or
    ' discounted amounts. Zero values or other combo texts leave importeNP1 and importeNP2
    ' untouched.
    If np1 <> 0 Then
      If cbANP1.Text = "sobre PEM" Then
        importeNP1 = RoundDec(CDbl(np1) * importeEjecucion / 100, decDC)
        importeNPE = importeNPE + importeNP1
      End If
    End If
    If np2 <> 0 Then
      If cbANP2.Text = "sobre PEM" Then
        importeNP2 = RoundDec(CDbl(np2) * importeEjecucion / 100, decDC)
        importeNPE = importeNPE + importeNP2
      End If
    End If
    tbImporteNPE.Text = Format(importeNPE, formato)
    ' New discounts are not percentages. nd1 and nd2 are added as fixed amounts, only rounded to
    ' decDC decimals.
    If nd1 <> 0 Then
      If cbAND1.Text = "sobre PEM" Then
        importeND1 = RoundDec(CDec(nd1), decDC)
        importeNDE = importeNDE + importeND1
      End If
    End If
    If nd2 <> 0 Then
      If cbAND2.Text = "sobre PEM" Then
        importeND2 = RoundDec(CDec(nd2), decDC)
        importeNDE = importeNDE + importeND2
      End If
    End If
    tbImporteNDE.Text = Format(importeNDE, formato)
    ' The PEM extras are folded into importeContrata before the PEC extras are computed, so PEC
    ' percentages apply to an amount that already includes them.
    importeContrata = importeContrata + importeNPE + importeNDE
    tbImporteContrata.Text = Format(importeContrata, formato)
    ' The retention is negative, based on importeDiferencia, and only displayed; it is not added
    ' to importeContrata or importeTotal.
    importeRetencion = RoundDec(-ret * importeDiferencia / 100, decDC)
    tbImporteRetencion.Text = Format(importeRetencion, formato)
    ' Both fee percentages use the difference after deduction, and IH is a percentage of the sum
    ' of those two fees.
    importeHDO = RoundDec(hdo * importeDiferenciaDeducion / 100, decDC)
    tbImporteHDO.Text = Format(importeHDO, formato)
    importeHDEO = RoundDec(hdeo * importeDiferenciaDeducion / 100, decDC)
    tbImporteHDEO.Text = Format(importeHDEO, formato)
    importeIH = RoundDec(ih * (importeHDO + importeHDEO) / 100, decDC)
    tbImporteIH.Text = Format(importeIH, formato)
    importeHonorarios = importeHDO + importeHDEO + importeIH
    importeTotal = importeContrata + importeHonorarios
    importeNPC = 0
    importeNDC = 0
    ' PEC percentages use importeContrata, which includes the PEM extras but not the fees.
    If np1 <> 0 Then
      If cbANP1.Text = "sobre PEC" Then
        importeNP1 = RoundDec(CDbl(np1) * importeContrata / 100, decDC)
        importeNPC = importeNPC + importeNP1
      End If
    End If
    If np2 <> 0 Then
      If cbANP2.Text = "sobre PEC" Then
        importeNP2 = RoundDec(CDbl(np2) * importeContrata / 100, decDC)
        importeNPC = importeNPC + importeNP2
      End If
    End If
    tbImporteNPC.Text = Format(importeNPC, formato)
    If nd1 <> 0 Then
      If cbAND1.Text = "sobre PEC" Then
        importeND1 = RoundDec(CDec(nd1), decDC)
        importeNDC = importeNDC + importeND1
      End If
    End If
    If nd2 <> 0 Then
      If cbAND2.Text = "sobre PEC" Then
        importeND2 = RoundDec(CDec(nd2), decDC)
        importeNDC = importeNDC + importeND2
      End If
    End If
    tbImporteNDC.Text = Format(importeNDC, formato)
    importeTotal = importeTotal + importeNPC + importeNDC
    tbImporteTotal.Text = Format(importeTotal, formato)
  End Sub

  Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Builds one entry per child of the root decomposition of pmt.Concepto(0). The combo item at
  ''' position i matches element i of both amount arrays, and the range handlers rely on that
  ''' alignment.
  ''' </summary>
  Private Sub CargarCapitulos()
    Dim cod As String
    Dim Con, Con2 As clsConcepto
    Dim Des As clsDescomposicion = pmt.Concepto(0).Descomposicion()
    Dim Cnt As Integer                      ' Contador
    Dim cnt_idx As Long                     ' Contador y indice
    Dim ruta_idx As Long                    ' Indice
    Dim idx As Integer
    Dim Par As clsPartida
    Dim cap As Integer = Des.numeroHijos
    ReDim importe_capitulos(0 To cap - 1)
    ReDim importe_uc_capitulos(0 To cap - 1)
    For idx = 0 To cap - 1
      ' The "hijo" column gives the concept whose code appears in the combos, and the "idx" column
      ' gives the partida whose certified and UC amounts are stored.
      cnt_idx = CLng(Des.data_view(idx).Item("hijo"))
      Con = pmt.Concepto(cnt_idx)
      cod = Con.GetDataCodigo
      cbDesde.Items.Add(cod)
      cbHasta.Items.Add(cod)
      ruta_idx = CLng(Des.data_view(idx).Item("idx"))
      Par = pmt.Partida(ruta_idx)
      importe_capitulos(idx) = Par.GetDataDecimal("imp_cert")
      importe_uc_capitulos(idx) = Par.GetDataImporteUC()
    Next
    ' Defaults to the full range with the combos locked, so at load the chapter range equals all
    ' chapters.
    cbDesde.SelectedIndex = 0
    cbHasta.SelectedIndex = cbHasta.Items.Count - 1
    cbDesde.Enabled = False
    cbHasta.Enabled = False
    ' With a single chapter, a range adds nothing over the total, so the option is disabled.
    If cbDesde.Items.Count = 1 Then
      rbCapitulos.Enabled = False
    End If
    ' The selection scope is offered only when grid rows are selected. It is checked when the grid
    ' path is the root "/" or a concept that contains subchapters, and disabled otherwise.
    If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then
      rbSeleccion.Enabled = False
    Else
      ' Comprobar si se ha seleccionado un capítulo
      If ruta_grid1 = "/" Then
        rbSeleccion.Checked = True
      Else
        cnt_idx = GetLastNode(ruta_grid1)		' Índice del concepto raíz
        Con2 = pmt.Concepto(cnt_idx)				' Concepto raíz
        If Con2.contieneSubcapitulos Then
          rbSeleccion.Checked = True
        Else
          rbSeleccion.Enabled = False		' se queda inhabilitada
        End If
      End If
    End If
    importeEjecucionTotal = pmt.totalCertificado
    importeEjecucionTotalUC = pmt.totalCertificado - pmt.totalTipo		' No suma los elementos de unidades certificadas, para no duplicar importes
    Dim impCapCert As Decimal = 0		' Acumulador de importes certificados del los capítulos de Desde a Hasta incluídos
    Dim impCapTipo As Decimal = 0		' Acumulador de importes de unidades certificadas del los capítulos de Desde a Hasta incluídos
    ' The sum includes both ends. If Desde is after Hasta the loop does not run and the sum is 0.
    For idx = cbDesde.SelectedIndex To cbHasta.SelectedIndex
      impCapCert = impCapCert + importe_capitulos(idx)
    Next
    For idx = cbDesde.SelectedIndex To cbHasta.SelectedIndex
      impCapTipo = impCapTipo + importe_uc_capitulos(idx)
    Next
    importeEjecucionCapitulos = impCapCert
    importeEjecucionCapitulosUC = impCapTipo
    ' With the selection scope disabled, the selection amounts are not recomputed here.
    If rbSeleccion.Enabled = False Then
      Exit Sub
    End If
    ' En grid1 tenemos seleccionadas las partidas, no los capítulos
    ' Los importes de dichas partidas (no de los capítulos) se calculan y almacenan en los dos siguientes arrays
    impCapCert = 0
    impCapTipo = 0
    With frmGrid1.FlexGrid
      .Rows(.Rows.Count - 1).Selected = False   ' De la última quitamos la selección o influye en la primera
      ' Scans from row 2 to the second-to-last row. Only selected rows whose "idx" is positive
      ' contribute a partida's amounts.
      For Cnt = 2 To .Rows.Count - 2
        If .Rows(Cnt).Selected Then
          cnt_idx = .GetData(Cnt, "idx")
          If cnt_idx > 0 Then
            Par = pmt.Partida(cnt_idx)
            impCapCert = impCapCert + Par.GetDataDecimal("imp_cert")
            impCapTipo = impCapTipo + Par.GetDataImporteUC
          End If
        End If
      Next
    End With
    importeEjecucionSeleccion = impCapCert
    importeEjecucionSeleccionUC = impCapTipo
  End Sub

  Private Sub rbTodos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTodos.Click
    If isOpening Then
      Exit Sub
    End If
    ' Setting SelectedIndex can fire the range handlers, which recompute the chapter sums for the
    ' full range before ActualizarImportes runs.
    cbDesde.SelectedIndex = 0
    cbHasta.SelectedIndex = cbHasta.Items.Count - 1
    cbDesde.Enabled = False
    cbHasta.Enabled = False
    ActualizarImportes()
  End Sub

  Private Sub rbCapitulos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCapitulos.Click
    If isOpening Then
      Exit Sub
    End If
    ' Resets to the full range, so the chapter sum starts equal to the total until the user
    ' narrows it.
    cbDesde.SelectedIndex = 0
    cbHasta.SelectedIndex = cbHasta.Items.Count - 1
    cbDesde.Enabled = True
    cbHasta.Enabled = True
    ActualizarImportes()
  End Sub

  Private Sub rbSeleccion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSeleccion.Click
    If isOpening Then
      Exit Sub
    End If
    ' The range handlers exit whenever either index is negative, so clearing the combos does not
    ' overwrite the chapter sums.
    cbDesde.Text = ""
    cbHasta.Text = ""
    cbDesde.Enabled = False
    cbHasta.Enabled = False
    ActualizarImportes()
  End Sub

  Private Sub cbDesde_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDesde.SelectedIndexChanged
    ' Both index checks are needed because the handler can fire while the other combo has no
    ' selection. For example, Desde 3 and Hasta 1 yield 0.
    If isOpening OrElse cbDesde.SelectedIndex < 0 OrElse cbHasta.SelectedIndex < 0 Then
      Exit Sub
    End If
    Dim impCapCert As Decimal = 0
    Dim impCapTipo As Decimal = 0
    Dim idx As Integer
    For idx = cbDesde.SelectedIndex To cbHasta.SelectedIndex
      impCapCert = impCapCert + importe_capitulos(idx)
    Next
    For idx = cbDesde.SelectedIndex To cbHasta.SelectedIndex
      impCapTipo = impCapTipo + importe_uc_capitulos(idx)
    Next
    importeEjecucionCapitulos = impCapCert
    importeEjecucionCapitulosUC = impCapTipo
    ActualizarImportes()
  End Sub

  ''' <summary>
  ''' Mirrors cbDesde_SelectedIndexChanged. Both must keep the same summing logic so the result does
  ''' not depend on which end changed last.
  ''' </summary>
  Private Sub cbHasta_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbHasta.SelectedIndexChanged
    If isOpening OrElse cbDesde.SelectedIndex < 0 OrElse cbHasta.SelectedIndex < 0 Then
      Exit Sub
    End If
    Dim impCapCert As Decimal = 0
    Dim impCapTipo As Decimal = 0
    Dim idx As Integer
    For idx = cbDesde.SelectedIndex To cbHasta.SelectedIndex
      impCapCert = impCapCert + importe_capitulos(idx)
    Next
    For idx = cbDesde.SelectedIndex To cbHasta.SelectedIndex
      impCapTipo = impCapTipo + importe_uc_capitulos(idx)
    Next
    importeEjecucionCapitulos = impCapCert
    importeEjecucionCapitulosUC = impCapTipo
    ActualizarImportes()
  End Sub

  ''' <summary>
  ''' Toggling switches between the UC and non-UC base amounts and between applying and ignoring
  ''' ded.
  ''' </summary>
  Private Sub cbUltimaCert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUltimaCert.Click
    If isOpening Then
      Exit Sub
    End If
    ActualizarImportes()
  End Sub

  ''' <summary>
  ''' The options are saved before closing so that frmReportFC can be shown with them.
  ''' </summary>
  Private Sub btEmitirFactura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEmitirFactura.Click
    GuardarOpciones()
    Me.Close()
    frmReportFC.Show()
  End Sub

  ' Carga las opciones de las cabeceras
  Private Sub CargarCabeceras()
    ' Each header combo gets up to four stored choices from the NORNEDOR "Variables" settings, and
    ' empty values are skipped.
    Dim cadena As String
    cadena = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1", "")
    If cadena <> "" Then
      cbCab1.Items.Add(cadena)
    End If
    cadena = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1a", "")
    If cadena <> "" Then
      cbCab1.Items.Add(cadena)
    End If
    cadena = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1b", "")
    If cadena <> "" Then
      cbCab1.Items.Add(cadena)
    End If
    cadena = GetSetting("NORNEDOR", "Variables", "ImpCabOpc1c", "")
    If cadena <> "" Then
      cbCab1.Items.Add(cadena)
    End If
    cadena = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2", "")
    If cadena <> "" Then
      cbCab2.Items.Add(cadena)
    End If
    cadena = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2a", "")
    If cadena <> "" Then
      cbCab2.Items.Add(cadena)
    End If
    cadena = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2b", "")
    If cadena <> "" Then
      cbCab2.Items.Add(cadena)
    End If
    cadena = GetSetting("NORNEDOR", "Variables", "ImpCabOpc2c", "")
    If cadena <> "" Then
      cbCab2.Items.Add(cadena)
    End If
    ' The text comes from pmt's stored data after the items are added, so it may differ from every
    ' listed choice.
    cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
    cbCab2.Text = pmt.GetOtrosDatos("cab2", "")
    cbCab3.Items.Add(pmt.titulo)
    Dim nc As String
    nc = pmt.GetOtrosDatos("NombreCabecera", "")
    ' "#Null#" marks a header deliberately left blank, while an empty value means none was stored
    ' and the budget title is used.
    If nc <> "" Then
      If nc = "#Null#" Then
        cbCab3.Text = ""
      Else
        cbCab3.Text = nc
      End If
    Else
      cbCab3.Text = pmt.titulo
    End If
  End Sub

  ''' <summary>
  ''' Clears the "Nuevo porcentaje" placeholder on first focus and switches to black text. Any other
  ''' existing text is kept.
  ''' </summary>
  Private Sub tbNuevoPorcentaje1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoPorcentaje1.GotFocus
    tbNuevoPorcentaje1.ForeColor = Color.Black
    If tbNuevoPorcentaje1.Text = "Nuevo porcentaje" Then
      tbNuevoPorcentaje1.Text = ""
    End If
  End Sub

  Private Sub tbNuevoPorcentaje2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoPorcentaje2.GotFocus
    tbNuevoPorcentaje2.ForeColor = Color.Black
    If tbNuevoPorcentaje2.Text = "Nuevo porcentaje" Then
      tbNuevoPorcentaje2.Text = ""
    End If
  End Sub

  Private Sub tbNuevoDescuento1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoDescuento1.GotFocus
    tbNuevoDescuento1.ForeColor = Color.Black
    If tbNuevoDescuento1.Text = "Nuevo descuento" Then
      tbNuevoDescuento1.Text = ""
    End If
  End Sub

  Private Sub tbNuevoDescuento2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNuevoDescuento2.GotFocus
    tbNuevoDescuento2.ForeColor = Color.Black
    If tbNuevoDescuento2.Text = "Nuevo descuento" Then
      tbNuevoDescuento2.Text = ""
    End If
  End Sub

	''' <summary>
	''' Text changes here only refresh the labels through ColocarTextosNuevos; the amounts are not
	''' recalculated.
	''' </summary>
	Private Sub tbNuevoPorcentaje1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNuevoPorcentaje1.TextChanged
    ColocarTextosNuevos()
  End Sub

	Private Sub tbNuevoDescuento1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNuevoDescuento1.TextChanged
    ColocarTextosNuevos()
  End Sub

	Private Sub tbNuevoPorcentaje2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNuevoPorcentaje2.TextChanged
    ColocarTextosNuevos()
  End Sub

	Private Sub tbNuevoDescuento2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNuevoDescuento2.TextChanged
    ColocarTextosNuevos()
  End Sub

End Class
