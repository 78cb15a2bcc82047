' Handles the grid's context-menu commands for the rows in FlexGrid: applying a certification
' percentage, inserting, summing the selection, deleting, cut/copy/paste, changing a concept's
' nature, switching the chapter and subchapter flags, and setting importance. Most handlers read
' the current or selected row's "idx" or "hijo" column, fetch the matching partida or concepto
' through pmt, and change it there. Handlers that change data call NuevoCambio before mutating
' anything. Each multi-row handler first deselects the last grid row and loops from row 2 to
' Rows.Count - 2, so rows 0, 1 and the last row never take part. Errors are logged with AddLog and
' reported to the user with a generic message box. Several items simply trigger the matching
' frmMain menu item through PerformClick.
Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

#Region "Variables y tipos privados"

#End Region

#Region "Procedimientos privados"

    ''' <summary>
    ''' Sets each target row's certified quantity to its real quantity times the entered percentage,
    ''' and records the change as certification lines so the lines add up to the new total. The
    ''' targets are the selected rows when more than one is selected. With exactly one selected row,
    ''' every row in the loop range is a target. Example: cant_real 200 and porcentaje "25" give
    ''' valor_cert = RoundDec(200 * 25 / 100, decDS) = 50.
    ''' </summary>
    Private Sub mnuOpcionesRejillaAplicarPorcentaje_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaAplicarPorcentaje.Click
        Try
            Dim i As Integer, j As Integer
            Dim partidaPadre As Long, partidaHijo As Long, idx_linea As Long
            Dim porcentaje As String
            Dim valor_cert As Decimal, valor_cant_cert As Decimal, valor_cant_real As Decimal
            Dim partida As clsPartida
            Dim modifOriginal As Integer
            Dim Lc As clsLineasCertificacion, Blin As clsLineaC

            ' The last row is deselected here so it neither inflates Selected.Count nor counts as
            ' a target.
            Me.FlexGrid.Rows(Me.FlexGrid.Rows.Count - 1).Selected = False
            ' The prompt text only reflects the mode. The same Selected.Count test is repeated
            ' inside the loop to pick the rows.
            If Me.FlexGrid.Rows.Selected.Count > 1 Then
                porcentaje = InputBox("Introduzca el porcentaje a aplicar a las partidas seleccionadas:")
            Else
                porcentaje = InputBox("Introduzca el porcentaje a aplicar a todo el capítulo:")
            End If
            ' Non-numeric text is rejected before TDec is called. This includes the empty text
            ' that InputBox returns when the user cancels.
            If Not IsNumeric(porcentaje) Then
                MessageBox.Show("Debe introducir un valor numérico")
                Exit Sub
            End If
            ' Zero is accepted and certifies nothing on rows with a real quantity. Values above
            ' 100 are also accepted and certify more than the real quantity.
            If TDec(porcentaje) < 0 Then
                MessageBox.Show("Debe introducir un valor numérico positivo")
                Exit Sub
            End If
            ' NuevoCambio runs before the certification warning, so it has already been called
            ' even if the user cancels at the next prompt.
            Call modUndo.NuevoCambio("frmGrid1")
            ' The warning appears only while num_cert > 0 and the session is not yet marked. Once
            ' the user accepts, sesion_certificada stays True and later calls skip the prompt.
            If num_cert > 0 And Not sesion_certificada Then
                If MessageBox.Show(pmt.textoAdvertenciaCertificar(), "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then Exit Sub
                sesion_certificada = True
            End If
            For i = 2 To Me.FlexGrid.Rows.Count - 2
                If Me.FlexGrid.Rows(i).Selected Or Me.FlexGrid.Rows.Selected.Count = 1 Then
                    partidaHijo = Me.FlexGrid.GetData(i, "idx")
                    ' Rows whose idx is 0 or negative hold no partida and are skipped.
                    If partidaHijo > 0 And partidaHijo <> partidaPadre Then
                        partida = pmt.Partida(partidaHijo)
                        ' With no real quantity there is nothing to scale. The certified quantity
                        ' is zeroed only on rows the user explicitly selected, so whole-chapter
                        ' mode leaves those rows as they were.
                        If partida.GetDataDecimal("cant_real") = 0 Then
                            If Me.FlexGrid.Rows(i).Selected Then partida.SetDataCantidad("cant_cert", 0)
                        Else
                            valor_cant_real = partida.GetDataDecimal("cant_real")
                            valor_cert = RoundDec(valor_cant_real * TDec(porcentaje) / 100, decDS)
                            valor_cant_cert = partida.GetDataDecimal("cant_cert")
                            ' Keeps the partida's current modification tag so the line that
                            ' preserves the old certified amount can carry it, while the new
                            ' difference line is tagged with num_cert.
                            modifOriginal = partida.GetDataInteger("modificado")
                            ' When the rounded target already equals cant_cert, no line is
                            ' created. cant_cert is still rewritten at the end of this branch.
                            If valor_cant_cert <> valor_cert Then
                                Lc = partida.LineasCertificacion()
                                If (Lc.numeroLineas = 0 And valor_cant_cert <> 0) Then
                                    idx_linea = pmt.CrearNuevaLineaC(partidaHijo, 1)
                                    Blin = pmt.LineaC(idx_linea)
                                    Blin.SetDataDecimal("longitud", valor_cant_cert)
                                    Blin.SetDataDecimal("parcial", valor_cant_cert)
                                    Blin.SetDataInteger("modificado", modifOriginal)
                                    idx_linea = pmt.CrearNuevaLineaC(partidaHijo, 2)
                                    Blin = pmt.LineaC(idx_linea)
                                    Blin.SetDataDecimal("longitud", valor_cert - valor_cant_cert)
                                    Blin.SetDataDecimal("parcial", valor_cert - valor_cant_cert)
                                    Blin.SetDataInteger("modificado", num_cert)
                                Else
                                    ' Otherwise a single line is appended after the existing ones,
                                    ' holding only the difference. The difference can be negative:
                                    ' lowering 50 to 40 appends -10. The same path covers a
                                    ' partida with no lines and a zero certified amount, where the
                                    ' difference equals the whole new value.
                                    idx_linea = pmt.CrearNuevaLineaC(partidaHijo, Lc.numeroLineas + 1)
                                    Blin = pmt.LineaC(idx_linea)
                                    Blin.SetDataDecimal("longitud", valor_cert - valor_cant_cert)
                                    Blin.SetDataDecimal("parcial", valor_cert - valor_cant_cert)
                                    Blin.SetDataInteger("modificado", num_cert)
                                End If
                            End If
                            ' Runs on every row that has a real quantity, whether or not lines
                            ' were added, so cant_cert always ends equal to the rounded target.
                            partida.SetDataCantidad("cant_cert", valor_cert)
                        End If
                    End If
                End If
            Next i
            ' The grid is refreshed once after all rows are processed. The decomposition,
            ' measurement and certification windows are refreshed only if they are open.
            Call ActualizarVista(Me.FlexGrid.Row, Me.FlexGrid.Col)
            If isOpen("frmGrid2") Then Call ActualizarDescomposicion()
            If isOpen("frmGridM") Then Call ActualizarLineasMedicion()
            If isOpen("frmGridC") Then Call ActualizarLineasCertificacion()
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuOpcionesRejillaAplicarPorcentaje_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Prepares the insertion point and calls InsertarRegistro. With several rows selected, the
    ''' current row is moved to the first selected row at or after row 2, so the insertion happens
    ''' at the top of the selection. Otherwise the current row is used as it is.
    ''' </summary>
    Private Sub mnuOpcionesRejillaInsertar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaInsertar.Click
        Try
            Dim node As Long, last_row As Integer
            ' A root path of "/" maps to node 0. Any other path is resolved through GetLastNode.
            If ruta_grid1 = "/" Then
                node = 0
            Else
                node = GetLastNode(ruta_grid1)
            End If
            If Me.FlexGrid.Rows.Selected.Count > 1 Then
                last_row = 2
                ' Scans down from row 2 to the first selected row. It assumes such a row exists,
                ' which holds because Selected.Count was just found to be above 1.
                Do Until Me.FlexGrid.Rows(last_row).Selected
                    last_row += 1
                Loop
                Me.FlexGrid.Row = last_row
            Else
                last_row = Me.FlexGrid.Row
            End If
            InsertarRegistro()
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuOpcionesRejillaInsertar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Adds up the type, real and certified quantities and amounts of the selected rows and shows
    ''' the totals in a single information box. Unlike AplicarPorcentaje, there is no whole-grid
    ''' mode: only rows actually selected are summed, even when just one row is selected.
    ''' </summary>
    Private Sub mnuOpcionesRejillaSuma_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaSuma.Click
        Try
            Dim partida As clsPartida
            Dim concepto As clsConcepto
            Dim i As Integer
            Dim formato As String
            Dim tmpHijo, idx As Long
            Dim tmpUnidades, Unidades As String
            Dim textoFinal As String
            Dim sumaCantTipo, sumaCantReal, sumaCantCert As Decimal
            Dim sumaImpTipo, sumaImpReal, sumaImpCert As Decimal
            sumaCantTipo = 0
            sumaCantReal = 0
            sumaCantCert = 0
            sumaImpTipo = 0
            sumaImpReal = 0
            sumaImpCert = 0
            ' The format uses thousands grouping and decDC decimal places. For example, decDC = 2
            ' turns 1234.5 into 1,234.50 under a culture that groups with commas.
            formato = "###,###,###,###,##0." & StrDup(decDC, "0")
            ' The last row is deselected so it is never summed. The loop bound also stops before
            ' it.
            Me.FlexGrid.Rows(Me.FlexGrid.Rows.Count - 1).Selected = False
            Unidades = ""
            For i = 2 To Me.FlexGrid.Rows.Count - 2
                If Me.FlexGrid.Rows(i).Selected Then
                    ' Rows whose idx is not positive hold no partida and add nothing to the
                    ' totals.
                    idx = Me.FlexGrid.GetData(i, "idx")
                    If idx > 0 Then
                        partida = pmt.Partida(idx)
                        tmpHijo = partida.GetDataLong("hijo")
                        concepto = pmt.Concepto(tmpHijo)
                        tmpUnidades = concepto.GetDataUnidades()
                        ' The first unit seen becomes the reference. Any later row with a
                        ' different unit switches Unidades to "<->" and keeps it there. Example:
                        ' m2, m2, m3 gives "<->", while m2, m2 keeps "m2".
                        If Unidades = "" Then
                            Unidades = tmpUnidades
                        ElseIf Unidades <> tmpUnidades Then
                            Unidades = "<->"
                        End If
                        sumaCantTipo += partida.GetDataDecimal("cant_tipo")
                        sumaCantReal += partida.GetDataDecimal("cant_real")
                        sumaCantCert += partida.GetDataDecimal("cant_cert")
                        sumaImpTipo += partida.GetDataDecimal("imp_tipo")
                        sumaImpReal += partida.GetDataDecimal("imp_real")
                        sumaImpCert += partida.GetDataDecimal("imp_cert")
                    End If
                End If
            Next i
            ' Mixed units make the quantity totals meaningless as a single measure, so they are
            ' shown without a unit. The euro amounts are shown the same way in both branches.
            If Unidades = "<->" Then
                textoFinal = "Los registros seleccionados suman un importe total de:" & vbCrLf & _
                    Format(sumaImpTipo, formato) & " € (Tipo)  |  " & Format(sumaImpReal, formato) & " € (Real)  |  " & _
                    Format(sumaImpCert, formato) & " € (Certificado)" & vbCrLf & vbCrLf & _
                    "y suman una cantidad total de:" & vbCrLf & _
                    Format(sumaCantTipo, formato) & " (Tipo)  |  " & Format(sumaCantReal, formato) & " (Real)  |  " & _
                    Format(sumaCantCert, formato) & " (Certificado)"
            Else
                textoFinal = "Los registros seleccionados suman un importe total de:" & vbCrLf & _
                    Format(sumaImpTipo, formato) & " € (Tipo)  |  " & Format(sumaImpReal, formato) & " € (Real)  |  " & _
                    Format(sumaImpCert, formato) & " € (Certificado)" & vbCrLf & vbCrLf & _
                    "y suman una cantidad total de:" & vbCrLf & _
                    Format(sumaCantTipo, formato) & " " & Unidades & " (Tipo)  |  " & Format(sumaCantReal, formato) & " " & Unidades & " (Real)  |  " & _
                    Format(sumaCantCert, formato) & " " & Unidades & " (Certificado)"
            End If
            MessageBox.Show(textoFinal, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuOpcionesRejillaSuma_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Public so it can be called from outside the form.
    ''' </summary>
    Public Sub mnuOpcionesRejillaEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaEliminar.Click
        ' Deletion goes through the same path as pressing the Delete key.
        FlexGrid_KeyDown(FlexGrid, New KeyEventArgs(Keys.Delete))
    End Sub
    ''' <summary>
    ''' Special paste is performed by the main form's Edit menu item, not by this form.
    ''' </summary>
    Private Sub mnuOpcionesRejillaSpecialPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaSpecialPaste.Click
        frmMain.mnuEditSpecialPaste.PerformClick()
    End Sub
    Private Sub mnuOpcionesRejillaCortar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaCortar.Click
        ' Cut, copy and paste delegate to this form's Cortar, Copiar and Pegar. Any exception is
        ' logged and reported the same way as in the other handlers.
        Try
            Call Cortar()
        Catch ex As Exception
            Call AddLog("frmMain.mnuOpcionesRejillaCortar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    Private Sub mnuOpcionesRejillaCopiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaCopiar.Click
        Try
            Call Copiar()
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuOpcionesRejillaCopiar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    Private Sub mnuOpcionesRejillaPegar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaPegar.Click
        Try
            Call Pegar()
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuOpcionesRejillaPegar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Moving rows and sending the selection are also delegated to frmMain menu items through
    ''' PerformClick.
    ''' </summary>
    Private Sub mnuOpcionesRejillaMover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaMover.Click
        frmMain.mnuEditMoveTo.PerformClick()
    End Sub
    Private Sub mnuOpcionesRejillaEnviar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaEnviar.Click
        frmMain.mnuBaseEnviarSeleccion.PerformClick()
    End Sub
    ''' <summary>
    ''' The four nature items differ only in the code they pass to CambiarNaturaleza, "0" to "3".
    ''' </summary>
    Private Sub mnuNaturaleza0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNaturaleza0.Click
        CambiarNaturaleza("0")
    End Sub
    Private Sub mnuNaturaleza1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNaturaleza1.Click
        CambiarNaturaleza("1")
    End Sub
    Private Sub mnuNaturaleza2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNaturaleza2.Click
        CambiarNaturaleza("2")
    End Sub
    Private Sub mnuNaturaleza3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNaturaleza3.Click
        CambiarNaturaleza("3")
    End Sub
    ''' <summary>
    ''' Sets the nature code on the concepts shown in the grid. With more than one selected row, it
    ''' updates the concept in the "hijo" column of each selected row whose idx is positive.
    ''' Otherwise it updates only the current row's concept, without checking idx. NuevoCambio is
    ''' called first, before any concept changes.
    ''' </summary>
    Private Sub CambiarNaturaleza(ByVal tipo As String)
        Try
            Dim i As Integer
            Dim idx_concepto, idx As Long
            Call modUndo.NuevoCambio("frmGrid1")
            ' The last row is deselected first so it does not count towards the multi-selection
            ' test or the loop.
            Me.FlexGrid.Rows(Me.FlexGrid.Rows.Count - 1).Selected = False
            If Me.FlexGrid.Rows.Selected.Count > 1 Then
                For i = 2 To Me.FlexGrid.Rows.Count - 2
                    If Me.FlexGrid.Rows(i).Selected Then
                        idx = Me.FlexGrid.GetData(i, "idx")
                        If idx > 0 Then
                            idx_concepto = Me.FlexGrid.GetData(i, "hijo")
                            pmt.Concepto(idx_concepto).SetNaturaleza(tipo)
                        End If
                    End If
                Next i
            Else
                idx_concepto = Me.FlexGrid.GetData(Me.FlexGrid.Row, "hijo")
                pmt.Concepto(idx_concepto).SetNaturaleza(tipo)
            End If
        Catch ex As Exception
            Call AddLog("frmGrid1.CambiarNaturaleza: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Marks the current row's concept as holding subchapters: it sets conSC to True and gives its
    ''' codigo, textocorto and resumen cells the CustomStyle5 style. A concept already marked is
    ''' left alone. If any child is not yet a chapter, the user must confirm before every child is
    ''' set to esCap = True. Declining leaves the parent unchanged.
    ''' </summary>
    Private Sub mnuOpcionesRejillaContieneSubcapitulos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaContieneSubcapitulos.Click
        Try
            Dim columna As Integer, i As Integer, rc_concepto As Integer, j, rc_hijo As Long
            Dim ConceptoPadre, ConceptoHijo As clsConcepto
            Dim D As clsDescomposicion
            Dim pregunta As Boolean

            rc_concepto = Me.FlexGrid.Row
            rc_hijo = Me.FlexGrid.GetData(rc_concepto, "hijo")
            ConceptoPadre = pmt.Concepto(rc_hijo)
            If ConceptoPadre.contieneSubcapitulos() = True Then
                'Ya tiene partidas convertidas en subcapítulos
                Exit Sub
            End If
            ' NuevoCambio comes after the early exit, so a concept that already has subchapters
            ' leaves no change recorded.
            D = ConceptoPadre.Descomposicion()
            Call NuevoCambio("frmGrid1")

            If D.numeroHijos() > 0 Then
                pregunta = False
                i = 0
                ' Stops at the first child that is not a chapter. One such child is enough to
                ' require confirmation.
                Do While Not pregunta And i < D.numeroHijos()
                    rc_hijo = D.data_view.Item(i).Item("hijo")
                    ConceptoHijo = pmt.Concepto(rc_hijo)
                    If ConceptoHijo.esCapitulo() = False Then
                        pregunta = True
                    End If
                    i += 1
                Loop
                If pregunta Then
                    If MessageBox.Show("El concepto actual contiene partidas." & vbCrLf & "¿Desea convertir las partidas en subcapítulos?", "NORNEDOR", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        'Convertir partidas en capítulos
                        For i = 0 To D.numeroHijos() - 1
                            ' Every child is converted once the user agrees, including children
                            ' that were already chapters.
                            rc_hijo = D.data_view.Item(i).Item("hijo")
                            ConceptoHijo = pmt.Concepto(rc_hijo)
                            ConceptoHijo.SetDataBoolean("esCap", True)
                        Next i
                        'Cambiar el concepto actual
                        ConceptoPadre.SetDataBoolean("conSC", True)
                        columna = Me.FlexGrid.Cols("codigo").Index
                        Me.FlexGrid.SetCellStyle(rc_concepto, columna, "CustomStyle5")
                        columna = Me.FlexGrid.Cols("textocorto").Index
                        Me.FlexGrid.SetCellStyle(rc_concepto, columna, "CustomStyle5")
                        columna = Me.FlexGrid.Cols("resumen").Index
                        Me.FlexGrid.SetCellStyle(rc_concepto, columna, "CustomStyle5")
                    Else
                        Exit Sub
                    End If
                Else
                    ' All children are already chapters, so only the parent flag and cell styles
                    ' change, without asking.
                    ConceptoPadre.SetDataBoolean("conSC", True)
                    columna = Me.FlexGrid.Cols("codigo").Index
                    Me.FlexGrid.SetCellStyle(rc_concepto, columna, "CustomStyle5")
                    columna = Me.FlexGrid.Cols("textocorto").Index
                    Me.FlexGrid.SetCellStyle(rc_concepto, columna, "CustomStyle5")
                    columna = Me.FlexGrid.Cols("resumen").Index
                    Me.FlexGrid.SetCellStyle(rc_concepto, columna, "CustomStyle5")
                End If
            Else
                ' A concept with no children is marked directly.
                ConceptoPadre.SetDataBoolean("conSC", True)
                columna = Me.FlexGrid.Cols("codigo").Index
                Me.FlexGrid.SetCellStyle(rc_concepto, columna, "CustomStyle5")
                columna = Me.FlexGrid.Cols("textocorto").Index
                Me.FlexGrid.SetCellStyle(rc_concepto, columna, "CustomStyle5")
                columna = Me.FlexGrid.Cols("resumen").Index
                Me.FlexGrid.SetCellStyle(rc_concepto, columna, "CustomStyle5")
            End If
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuOpcionesRejillaContienePartidas_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of the subchapter command: clears conSC on the current row's concept and restores the
    ''' "Normal" style on its three cells. It does nothing unless the concept currently holds
    ''' subchapters. If any child is a chapter, the user must confirm before every child is set to
    ''' esCap = False. Declining leaves the parent flag unchanged.
    ''' </summary>
    Private Sub mnuOpcionesRejillaContienePartidas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaContienePartidas.Click
        Try
            Dim columna As Integer, i As Integer, rc_concepto As Integer, j, rc_hijo As Long
            Dim ConceptoPadre, ConceptoHijo As clsConcepto
            Dim D As clsDescomposicion
            Dim pregunta As Boolean

            rc_concepto = Me.FlexGrid.Row
            rc_hijo = Me.FlexGrid.GetData(rc_concepto, "hijo")
            ConceptoPadre = pmt.Concepto(rc_hijo)
            If ConceptoPadre.contieneSubcapitulos() = False Then
                'No tiene subcapítulos
                Exit Sub
            End If
            D = ConceptoPadre.Descomposicion()
            Call NuevoCambio("frmGrid1")

            If D.numeroHijos() > 0 Then
                pregunta = False
                i = 0
                ' Stops at the first child that is a chapter. One such child is enough to require
                ' confirmation.
                Do While Not pregunta And i < D.numeroHijos()
                    rc_hijo = D.data_view.Item(i).Item("hijo")
                    ConceptoHijo = pmt.Concepto(rc_hijo)
                    If ConceptoHijo.esCapitulo() Then
                        pregunta = True
                    End If
                    i += 1
                Loop
                If pregunta Then
                    If MessageBox.Show("El concepto actual contiene subcapítulos." & vbCrLf & "¿Desea convertir los subcapítulos en partidas?", "NORNEDOR", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        'Convertir capítulos en partidas
                        For i = 0 To D.numeroHijos() - 1
                            rc_hijo = D.data_view.Item(i).Item("hijo")
                            ConceptoHijo = pmt.Concepto(rc_hijo)
                            ConceptoHijo.SetDataBoolean("esCap", False)
                        Next i
                        'Cambiar el concepto actual
                        ConceptoPadre.SetDataBoolean("conSC", False)
                        columna = Me.FlexGrid.Cols("codigo").Index
                        Me.FlexGrid.SetCellStyle(rc_concepto, columna, "Normal")
                        columna = Me.FlexGrid.Cols("textocorto").Index
                        Me.FlexGrid.SetCellStyle(rc_concepto, columna, "Normal")
                        columna = Me.FlexGrid.Cols("resumen").Index
                        Me.FlexGrid.SetCellStyle(rc_concepto, columna, "Normal")
                    Else
                        Exit Sub
                    End If
                Else
                    ' No child is a chapter, so only the parent flag and cell styles are reset,
                    ' without asking.
                    ConceptoPadre.SetDataBoolean("conSC", False)
                    columna = Me.FlexGrid.Cols("codigo").Index
                    Me.FlexGrid.SetCellStyle(rc_concepto, columna, "Normal")
                    columna = Me.FlexGrid.Cols("textocorto").Index
                    Me.FlexGrid.SetCellStyle(rc_concepto, columna, "Normal")
                    columna = Me.FlexGrid.Cols("resumen").Index
                    Me.FlexGrid.SetCellStyle(rc_concepto, columna, "Normal")
                End If
            Else
                ' A concept with no children is reset directly.
                ConceptoPadre.SetDataBoolean("conSC", False)
                columna = Me.FlexGrid.Cols("codigo").Index
                Me.FlexGrid.SetCellStyle(rc_concepto, columna, "Normal")
                columna = Me.FlexGrid.Cols("textocorto").Index
                Me.FlexGrid.SetCellStyle(rc_concepto, columna, "Normal")
                columna = Me.FlexGrid.Cols("resumen").Index
                Me.FlexGrid.SetCellStyle(rc_concepto, columna, "Normal")
            End If
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuOpcionesRejillaContienePartidas_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Marks the current row's concept as a chapter, but only while it has no children. A concept
    ''' with children gets an information message and keeps its flag. NuevoCambio runs before the
    ''' check, so it is called even when the change is refused.
    ''' </summary>
    Private Sub mnuOpcionesRejillaCapitulo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaCapitulo.Click
        Try
            Call modUndo.NuevoCambio("frmGrid1")
            Dim rc_hijo As Long, ConceptoHijo As clsConcepto
            rc_hijo = Me.FlexGrid.GetData(Me.FlexGrid.Row, "hijo")
            ConceptoHijo = pmt.Concepto(rc_hijo)
            If ConceptoHijo.Descomposicion().numeroHijos() > 0 Then
                MessageBox.Show("Para cambiar esta propiedad el concepto no puede tener hijos.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ConceptoHijo.SetDataBoolean("esCap", True)
            End If
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuOpcionesRejillaCapitulo_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Inverse of the chapter command: sets esCap to False under the same no-children rule.
    ''' NuevoCambio is likewise called before the check.
    ''' </summary>
    Private Sub mnuOpcionesRejillaPartida_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaPartida.Click
        Try
            Call modUndo.NuevoCambio("frmGrid1")
            Dim rc_hijo As Long, ConceptoHijo As clsConcepto
            rc_hijo = Me.FlexGrid.GetData(Me.FlexGrid.Row, "hijo")
            ConceptoHijo = pmt.Concepto(rc_hijo)
            If ConceptoHijo.Descomposicion().numeroHijos() > 0 Then
                MessageBox.Show("Para cambiar esta propiedad el concepto no puede tener hijos.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ConceptoHijo.SetDataBoolean("esCap", False)
            End If
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuOpcionesRejillaPartida_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Shows the notes window. It passes nothing from the grid.
    ''' </summary>
    Private Sub mnuOpcionesRejillaObservaciones_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaObservaciones.Click
        frmNotes.Show()
    End Sub
    ''' <summary>
    ''' Looks up the concept in the current row's "hijo" column and sets its importance to "Alta".
    ''' Unlike the other handlers, it passes an empty name to NuevoCambio instead of "frmGrid1".
    ''' </summary>
    Private Sub mnuImportanciaAlta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportanciaAlta.Click
        Try
            Dim idx As Long, C As clsConcepto
            Call modUndo.NuevoCambio("")
            idx = Me.FlexGrid.GetData(Me.FlexGrid.Row, "hijo")
            C = pmt.Concepto(idx)
            C.SetImportancia("Alta")
        Catch ex As Exception
            Call AddLog("frmGrid1.mnuImportanciaAlta_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

#End Region

End Class
