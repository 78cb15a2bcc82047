' Applies the budget settings dialog when its accept button is pressed. Every text box and check
' box is written into pmt through SetOtrosDatos, and changed decimal-place settings trigger a
' recalculation of measurement lines, certification lines, prices and quantities. Each decimal key
' gets a flag, set only when its new text differs from the stored value, is numeric and is at most
' 4. The recalculation runs only after the user confirms a single prompt, and the new precision
' goes into decDN, decDD and the related variables before any rounding loop reads them.
' Non-decimal settings are saved before that prompt, so cancelling it keeps them; the open grid
' forms are reformatted and redrawn last.
Imports C1.Win.C1FlexGrid

Imports System.Data.OleDb

Imports System.Globalization.CultureInfo

Partial Public Class frmConfigPMT
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Steps run in a fixed order. Plain settings are saved, the decimal keys are compared and one
    ''' question is asked, then the new precisions are stored. Line measurements are rounded and
    ''' summed into partidas, prices and quantities are rounded and concepts are marked as new.
    ''' Finally ActualizarPresupuesto runs and the grids are refreshed. Any exception lands in the
    ''' Catch, which closes the form without undoing values already written to pmt.
    ''' </summary>
    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        '-----------------------------------------------------------
        '2. Actualizar los importes de todas las líneas de medición
        '-----------------------------------------------------------
        Try
            ' There is one flag per decimal key. Each stays False unless its text box holds a
            ' numeric value of at most 4 that differs from the stored text. Together the flags
            ' decide which recalculation blocks run after confirmation.
            Dim ActualizarDC As Boolean
            Dim ActualizarDD As Boolean
            Dim ActualizarDI As Boolean
            Dim ActualizarDN As Boolean
            Dim ActualizarDRS As Boolean
            Dim ActualizarDS As Boolean
            Dim ActualizarDUO As Boolean
            Dim ActualizarDEC As Boolean
            Dim ActualizarDES As Boolean
            Dim Condiciones_Particulares As Boolean
            Dim Respuesta As DialogResult
            Dim Leyenda As String
            Dim I As Integer 'iterador para capítulos
            Dim J As Integer 'iterador para conceptos
            Dim K As Integer 'iterador para líneas
            Dim IDX_Partida As Long

            Dim IDX_Capitulo As Long
            Dim IDX_Concepto As Long
            Dim IDX_Hijo As Long
            Dim IDX_Linea As Long

            Dim PC As clsPartida
            Dim Concepto As clsConcepto
            Dim ConceptoHijo As clsConcepto
            Dim NewPrecio As Decimal

            Dim SQL As String
            Dim DAP As OleDbDataAdapter
            Dim DS As DataSet
            Dim DV As DataView
            Dim DBC As OleDbCommand
            'Marcar el estado de Cambio para cada capitulo
            Dim DAcap As OleDbDataAdapter
            Dim DVcap As DataView
            Dim DAP2 As OleDbDataAdapter
            Dim DVPar2 As DataView

            Dim NewData As Decimal
            ' AvancePartida collects partida indexes as a slash-delimited list such as "/12/7/",
            ' which always starts and ends with "/". Searching for "/12/" therefore cannot match
            ' 112. AvancePartidas is the copy that the summing loop consumes.
            Dim AvancePartida As String
            Dim AvancePartidas As String


            Dim LC As clsLineaC
            Dim LM As clsLineaM

            Dim FD As Boolean  'atributo Fecha Definitiva

            Dim valor As Decimal

            ' Boolean locals already start as False, so this block only makes the starting state
            ' explicit before the comparisons below.
            ActualizarDN = False
            ActualizarDD = False
            ActualizarDI = False
            ActualizarDC = False
            ActualizarDEC = False
            ActualizarDES = False
            ActualizarDUO = False
            ActualizarDRS = False
            ActualizarDS = False

            ' Disabling the form keeps its buttons from being pressed again while the long loops
            ' below call DoEvents. The form is re-enabled only on the success path, just before it
            ' closes.
            Me.Enabled = False

            ' The headers and the date are stored exactly as typed, with no validation.
            pmt.SetOtrosDatos("cab1", cbCab1.Text)
            pmt.SetOtrosDatos("cab2", cbCab2.Text)
            pmt.SetOtrosDatos("fecha", tbFecha.Text)

            ' Check boxes are persisted as the strings "SI" or "NO", the same convention every
            ' flag in this method uses.
            If ckCodCap.CheckState = CheckState.Checked Then
                pmt.SetOtrosDatos("con_indicesCap", "SI")
            Else
                pmt.SetOtrosDatos("con_indicesCap", "NO")
            End If


            If ckMostrarNulos.CheckState = CheckState.Checked Then
                pmt.SetOtrosDatos("con_conceptosNulos", "SI")
            Else
                pmt.SetOtrosDatos("con_conceptosNulos", "NO")
            End If


            ' Each rate is written only when IsNumeric accepts the text; otherwise the previous
            ' stored value is kept and no message is shown. TDec converts the text and CStr turns
            ' it back into a string, so the stored form follows the current culture's number
            ' formatting.
            If IsNumeric(tbGG.Text) Then pmt.SetOtrosDatos("GG", CStr(TDec(tbGG.Text)))
            If IsNumeric(tbBI.Text) Then pmt.SetOtrosDatos("BI", CStr(TDec(tbBI.Text)))
            If IsNumeric(tbIC.Text) Then pmt.SetOtrosDatos("IVA", CStr(TDec(tbIC.Text)))
            If IsNumeric(tbHP.Text) Then pmt.SetOtrosDatos("HP", CStr(TDec(tbHP.Text)))
            If IsNumeric(tbHDO.Text) Then pmt.SetOtrosDatos("HDO", CStr(TDec(tbHDO.Text)))
            If IsNumeric(tbHDEO.Text) Then pmt.SetOtrosDatos("HDEO", CStr(TDec(tbHDEO.Text)))

            If IsNumeric(tbIH.Text) Then pmt.SetOtrosDatos("IVAH", CStr(TDec(tbIH.Text)))

            If IsNumeric(tbBaja.Text) Then pmt.SetOtrosDatos("BAJA", CStr(TDec(tbBaja.Text)))

            If IsNumeric(tbRetencion.Text) Then pmt.SetOtrosDatos("RET", CStr(TDec(tbRetencion.Text)))

            'Las configuraciones por defecto seleccionadas en el checkBox son:
            'BasePrecios = true, N.Ud = true y N.Lin= true con columnas en el proceso de definición del PMT
            If ckBasePrecios.CheckState = CheckState.Checked Then
                ' Turning the price base on also unchecks the main form's mnuViewRejillaM item.
                ' Turning it off leaves that item as it was.
                pmt.SetBasePrecios(True)
                frmMain.mnuViewRejillaM.Checked = False
            Else
                pmt.SetBasePrecios(False)
            End If

            If ckPermitirMezclar.CheckState = CheckState.Checked Then
                ' permitir_mezclar keeps the choice in memory for the running session, while the
                ' "permitirMezclar" key stores it in pmt.
                permitir_mezclar = True
                pmt.SetOtrosDatos("permitirMezclar", "SI")
            Else
                permitir_mezclar = False
                pmt.SetOtrosDatos("permitirMezclar", "NO")
            End If

            If cbEnviarAA.CheckState = CheckState.Checked Then
                pmt.SetOtrosDatos("confEnviarAA", "SI")
            Else
                pmt.SetOtrosDatos("confEnviarAA", "NO")
            End If

            ' The certification number is applied only when numeric. If it differs from the stored
            ' numCert (default "0"), DED is reset to "0" first; the comparison is textual, so "03"
            ' against a stored "3" still resets it. num_cert then drives the main menu: 0 disables
            ' the next-certification item, while 3 enables it with the label "Siguiente
            ' certificación (4ª)". sesion_certificada becomes True for any numeric entry, 0
            ' included.
            If IsNumeric(tbNumCert.Text) Then
                Leyenda = pmt.GetOtrosDatos("numCert", "0")
                If Leyenda <> tbNumCert.Text Then pmt.SetOtrosDatos("DED", "0")
                pmt.SetOtrosDatos("numCert", tbNumCert.Text)
                num_cert = tbNumCert.Text
                If num_cert = 0 Then
                    frmMain.mnuToolsNextCert.Text = "Siguiente certificación"
                    frmMain.mnuToolsNextCert.Enabled = False
                Else
                    frmMain.mnuToolsNextCert.Text = "Siguiente certificación (" & CStr(num_cert + 1) & "ª)"
                    frmMain.mnuToolsNextCert.Enabled = True
                End If
                sesion_certificada = True
            End If

            ' The unit mask and the footer note are stored without any check.
            pmt.SetOtrosDatos("mascara_unitarios", tbMascaraUnitarios.Text)
            pmt.SetOtrosDatos("nota_inferior0", tbNotaInferior0.Text)

            'Condiciones particulares
            Condiciones_Particulares = False
            ' Each of the four particular conditions stores its check state ("SI"/"NO") and its
            ' title text separately. A title is therefore kept even when its condition is
            ' unchecked.
            If cbCC1.Checked Then
                pmt.SetOtrosDatos("confCC1", "SI")
            Else
                pmt.SetOtrosDatos("confCC1", "NO")
            End If
            If cbCC2.Checked Then
                pmt.SetOtrosDatos("confCC2", "SI")
            Else
                pmt.SetOtrosDatos("confCC2", "NO")
            End If
            If cbCC3.Checked Then
                pmt.SetOtrosDatos("confCC3", "SI")
            Else
                pmt.SetOtrosDatos("confCC3", "NO")
            End If
            If cbCC4.Checked Then
                pmt.SetOtrosDatos("confCC4", "SI")
            Else
                pmt.SetOtrosDatos("confCC4", "NO")
            End If
            pmt.SetOtrosDatos("conf_tituloCC1", tbCC1.Text)
            pmt.SetOtrosDatos("conf_tituloCC2", tbCC2.Text)
            pmt.SetOtrosDatos("conf_tituloCC3", tbCC3.Text)
            pmt.SetOtrosDatos("conf_tituloCC4", tbCC4.Text)

            pmt.SetOtrosDatos("conf_leyendaCC", tbLeyendaCC.Text)

            ' The main grid is reformatted here, after the plain settings are stored and before
            ' the decimal checks. It is reformatted again after any recalculation and once more
            ' before the form closes.
            frmGrid1.InicializarFormatoRejilla()

            '-----------------
            '* Num. Decimales
            '-----------------
            If tbDC.Text <> pmt.GetOtrosDatos("DC", "2") Then
                ' Every decimal key follows the same pattern, comparing its text box as a string
                ' with the stored value (default "2", or "3" for DRS), so "2" and "02" count as
                ' different. Non-numeric text leaves the flag False without a message; a value
                ' above 4 shows a message and also leaves it False. For example, with DC stored as
                ' "2": typing "3" sets the flag, typing "6" shows the message, and typing "x" does
                ' nothing.
                If IsNumeric(tbDC.Text) Then
                    If CInt(tbDC.Text) > 4 Then
                        MessageBox.Show("El número máximo permitido de decimales es 4. No se modificará el valor DC")
                        ActualizarDC = False
                    Else
                        ActualizarDC = True
                    End If
                End If
            End If
            If tbDUO.Text <> pmt.GetOtrosDatos("DUO", "2") Then
                If IsNumeric(tbDUO.Text) Then
                    If CInt(tbDUO.Text) > 4 Then
                        MessageBox.Show("El número máximo permitido de decimales es 4. No se modificará el valor DUO")
                        ActualizarDUO = False
                    Else
                        ActualizarDUO = True
                    End If
                End If
            End If
            'Modifica el valor de los decimales de Cantidad en la tabla LineasMedicion
            If tbDS.Text <> pmt.GetOtrosDatos("DS", "2") Then
                If IsNumeric(tbDS.Text) Then
                    If CInt(tbDS.Text) > 4 Then
                        MessageBox.Show("El número máximo permitido de decimales es 4. No se modificará el valor DS")
                        ActualizarDS = False
                    Else
                        ActualizarDS = True
                    End If
                End If
            End If
            '******-------------------------------------------------------------------------------------------
            If tbDN.Text <> pmt.GetOtrosDatos("DN", "2") Then
                If IsNumeric(tbDN.Text) Then
                    If CInt(tbDN.Text) > 4 Then
                        MessageBox.Show("El número máximo permitido de decimales es 4. No se modificará el valor DN")
                        ActualizarDN = False
                    Else
                        ActualizarDN = True
                    End If
                End If
            End If
            If tbDD.Text <> pmt.GetOtrosDatos("DD", "2") Then
                If IsNumeric(tbDD.Text) Then
                    If CInt(tbDD.Text) > 4 Then
                        MessageBox.Show("El número máximo permitido de decimales es 4. No se modificará el valor DD")
                        ActualizarDD = False
                    Else
                        ActualizarDD = True
                    End If
                End If
            End If
            ' DRS is the only key whose fallback when nothing is stored is "3" rather than "2", so
            ' an unset DRS is compared against "3".
            If tbDRS.Text <> pmt.GetOtrosDatos("DRS", "3") Then
                If IsNumeric(tbDRS.Text) Then
                    If CInt(tbDRS.Text) > 4 Then
                        MessageBox.Show("El número máximo permitido de decimales es 4. No se modificará el valor DRS")
                        ActualizarDRS = False
                    Else
                        ActualizarDRS = True
                    End If
                End If
            End If
            If tbDES.Text <> pmt.GetOtrosDatos("DES", "2") Then
                If IsNumeric(tbDES.Text) Then
                    If CInt(tbDES.Text) > 4 Then
                        MessageBox.Show("El número máximo permitido de decimales es 4. No se modificará el valor DES")
                        ActualizarDES = False
                    Else
                        ActualizarDES = True
                    End If
                End If
            End If
            If tbDEC.Text <> pmt.GetOtrosDatos("DEC", "2") Then
                If IsNumeric(tbDEC.Text) Then
                    If CInt(tbDEC.Text) > 4 Then
                        MessageBox.Show("El número máximo permitido de decimales es 4. No se modificará el valor DEC")
                        ActualizarDEC = False
                    Else
                        ActualizarDEC = True
                    End If
                End If
            End If
            If tbDI.Text <> pmt.GetOtrosDatos("DI", "2") Then
                If IsNumeric(tbDI.Text) Then
                    If CInt(tbDI.Text) > 4 Then
                        MessageBox.Show("El número máximo permitido de decimales es 4. No se modificará el valor DI")
                        ActualizarDI = False
                    Else
                        ActualizarDI = True
                    End If
                End If
            End If
            'el mensaje solo sale si se han hecho modificaciones
            If ActualizarDC Or ActualizarDD Or ActualizarDES Or ActualizarDN Or _
                ActualizarDUO Or ActualizarDS Or ActualizarDI Or _
                ActualizarDRS Or ActualizarDEC Then
                ' The question is asked once for all changed keys. Cancel skips every decimal
                ' update, so none of the new decimal counts are stored, while the settings saved
                ' above remain.
                Respuesta = MessageBox.Show( _
                "Al modificar el número de decimales se actualizarán los importes del presupuesto.", _
                 "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

                If Respuesta = Windows.Forms.DialogResult.OK Then

                    'Actualiza el número de decimales y recalcula el dataset de Conceptos
                    If ActualizarDC Then 'siempre está actualizado el formulario a [documentos y aux]
                        ' The precision variables are updated before any loop runs, because each
                        ' rounding pass below reads decDN, decDD, decDES, decDS or decDRS rather
                        ' than the text boxes. A key is stored only when its flag is set, so an
                        ' unchanged or rejected key keeps its previous value.
                        decDC = CInt(tbDC.Text)
                        pmt.SetOtrosDatos("DC", tbDC.Text)
                    End If
                    If ActualizarDUO Then 'siempre está actualizado el formulario a [documentos y aux]
                        decDUO = CInt(tbDUO.Text)
                        pmt.SetOtrosDatos("DUO", tbDUO.Text)
                    End If

                    If ActualizarDS Then 'siempre está actualizado el formulario a [documentos y aux]
                        decDS = CInt(tbDS.Text)
                        pmt.SetOtrosDatos("DS", tbDS.Text)
                    End If
                    If ActualizarDN Then 'siempre está actualizado el formulario a [documentos y aux]
                        decDN = CInt(tbDN.Text)
                        pmt.SetOtrosDatos("DN", tbDN.Text)
                    End If
                    If ActualizarDD Then 'siempre está actualizado el formulario a [documentos y aux]
                        decDD = CInt(tbDD.Text)
                        pmt.SetOtrosDatos("DD", tbDD.Text)
                    End If
                    If ActualizarDRS Then 'siempre está actualizado el formulario a [documentos y aux]
                        decDRS = CInt(tbDRS.Text)
                        pmt.SetOtrosDatos("DRS", tbDRS.Text)
                    End If
                    If ActualizarDES Then 'siempre está actualizado el formulario a [documentos y aux]
                        decDES = CInt(tbDES.Text)
                        pmt.SetOtrosDatos("DES", tbDES.Text)
                    End If
                    If ActualizarDEC Then 'siempre está actualizado el formulario a [documentos y aux]
                        decDEC = CInt(tbDEC.Text)
                        pmt.SetOtrosDatos("DEC", tbDEC.Text)
                    End If
                    If ActualizarDI Then 'siempre está actualizado el formulario a [documentos y aux]
                        decDI = CInt(tbDI.Text)
                        pmt.SetOtrosDatos("DI", tbDI.Text)
                    End If

                    '----------------------
                    '* Importes y Cantidades
                    '----------------------
                    AvancePartida = "/"
                    ' grabar_deshacer stays False through every Set call of the recalculation. It
                    ' is set back to True only once the whole pass, including the grid refresh,
                    ' has finished.
                    grabar_deshacer = False


                        ' Measurement and certification lines are revisited only when the count or
                        ' dimension precision changed. A change to DS alone never enters this
                        ' block, even though the parcial test inside also accepts ActualizarDS.
                        If ActualizarDN Or ActualizarDD Then
                            '-------------------------------------
                            'ATENCIÓN AQUÍ [5/12/2004]-------------
                            '-------------------------------------
                            SQL = "SELECT idx, partida FROM LineasMedicion"
                            ' Only idx and partida are read from LineasMedicion. The values
                            ' themselves are read and written one line at a time through the
                            ' objects returned by pmt.LineaM.
                            DBC = New OleDb.OleDbCommand(SQL, pmt.cnn)
                            DAP = New OleDb.OleDbDataAdapter(DBC)
                            DS = New DataSet
                            DAP.Fill(DS, "LineasMedicion")
                            DV = New DataView(DS.Tables("LineasMedicion"))
                            ' The progress bar is sized to the row count and advanced with the
                            ' zero-based row index.
                            frmMain.IniciarBarraProgreso(DV.Count)
                            For K = 0 To DV.Count - 1
                                frmMain.AsignarPorcentajeProgreso(K)
                                ' FD is reset for every line and becomes True as soon as any of
                                ' ud, longitud, anchura or altura had to be rounded.
                                FD = False 'para gestionar los decimales ud, longitud y parcial
                                IDX_Linea = CLng(DV.Item(K).Item("idx"))
                                LM = pmt.LineaM(IDX_Linea)
                                IDX_Partida = CLng(DV.Item(K).Item("partida"))
                                'cambiar todas las unidades
                                valor = LM.GetDataDecimal("ud")
                                If valor <> RoundDec(valor, decDN) Then
                                    valor = RoundDec(valor, decDN)
                                    LM.SetDataDecimal("ud", valor)
                                    FD = True
                                End If
                                'cambiar longitud
                                valor = LM.GetDataDecimal("longitud")
                                If valor <> RoundDec(valor, decDD) Then
                                    valor = RoundDec(valor, decDD)
                                    LM.SetDataDecimal("longitud", valor)
                                    FD = True
                                End If
                                'cambiar anchura
                                valor = LM.GetDataDecimal("anchura")
                                If valor <> RoundDec(valor, decDD) Then
                                    valor = RoundDec(valor, decDD)
                                    LM.SetDataDecimal("anchura", valor)
                                    FD = True
                                End If
                                'cambiar altura
                                valor = LM.GetDataDecimal("altura")
                                If valor <> RoundDec(valor, decDD) Then
                                    valor = RoundDec(valor, decDD)
                                    LM.SetDataDecimal("altura", valor)
                                    FD = True
                                End If
                                'cambiar parcial
                                If FD Or ActualizarDS Then
                                    ' GetParcial recomputes parcial from the rounded fields, and
                                    ' the result is written back. The line's partida is then
                                    ' appended to AvancePartida unless "/idx/" is already present;
                                    ' lines belonging to partidas 12, 7 and 12 yield "/12/7/", so
                                    ' partida 12 is summed once.
                                    NewData = LM.GetParcial()
                                    LM.SetDataDecimal("parcial", NewData)
                                    If Not AvancePartida.Contains("/" & CStr(IDX_Partida) & "/") Then
                                        AvancePartida = AvancePartida & CStr(IDX_Partida) & "/"
                                    End If
                                End If
                                ' DoEvents lets the progress bar repaint during the loop, while
                                ' the disabled form ignores clicks in the meantime.
                                My.Application.DoEvents()
                            Next K
                            '-Recorremos el documento AvancePartida y calculamos las cantidades a reales en todas las partidas
                            AvancePartidas = AvancePartida

                            ' This loop consumes the list of touched partidas: GetFirstNode yields
                            ' the next index and GetRightRoute shortens the string, and the loop
                            ' ends only when just "/" is left. Each touched partida's cant_real is
                            ' set to the sum of its measurement lines; partidas whose lines did
                            ' not change keep their quantity.
                            Do While AvancePartidas <> "/"
                                IDX_Partida = CLng(GetFirstNode(AvancePartidas))
                                PC = pmt.Partida(IDX_Partida)
                                valor = PC.LineasMedicion.GetSuma()
                                PC.SetDataCantidad("cant_real", PC.LineasMedicion.GetSuma())
                                AvancePartidas = GetRightRoute(AvancePartidas)
                            Loop

                            ' The list is emptied so that the certification pass builds its own
                            ' set of partidas, independent of the measurement pass.
                            AvancePartida = "/"
                            '-------------
                            ' [6/12/2004 - 20:15] COMENZAMOS CON LAS LINESAS DE CERTIFICACIÓN
                            '-------------
                            SQL = "SELECT idx, partida FROM LineasCertificacion"
                            ' Certification lines repeat the measurement pass field for field,
                            ' using the same decDN and decDD precisions, but are reached through
                            ' pmt.LineaC.
                            DBC = New OleDb.OleDbCommand(SQL, pmt.cnn)
                            DAP = New OleDb.OleDbDataAdapter(DBC)
                            DS = New DataSet
                            DAP.Fill(DS, "LineasCertificacion")
                            DV = New DataView(DS.Tables("LineasCertificacion"))
                            frmMain.IniciarBarraProgreso(DV.Count)
                            For K = 0 To DV.Count - 1
                                frmMain.AsignarPorcentajeProgreso(K)
                                FD = False 'para gestionar los decimales ud, longitud y parcial
                                IDX_Linea = CLng(DV.Item(K).Item("idx"))
                                LC = pmt.LineaC(IDX_Linea)
                                IDX_Partida = CLng(DV.Item(K).Item("partida"))
                                'cambiar todas los totales
                                valor = LC.GetDataDecimal("ud")
                                If valor <> RoundDec(valor, decDN) Then
                                    valor = RoundDec(valor, decDN)
                                    LC.SetDataDecimal("ud", valor)
                                    FD = True
                                End If
                                'cambiar longitud
                                valor = LC.GetDataDecimal("longitud")
                                If valor <> RoundDec(valor, decDD) Then
                                    valor = RoundDec(valor, decDD)
                                    LC.SetDataDecimal("longitud", valor)
                                    FD = True
                                End If
                                'cambiar anchura
                                valor = LC.GetDataDecimal("anchura")
                                If valor <> RoundDec(valor, decDD) Then
                                    valor = RoundDec(valor, decDD)
                                    LC.SetDataDecimal("anchura", valor)
                                    FD = True
                                End If
                                'cambiar altura
                                valor = LC.GetDataDecimal("altura")
                                If valor <> RoundDec(valor, decDD) Then
                                    valor = RoundDec(valor, decDD)
                                    LC.SetDataDecimal("altura", valor)
                                    FD = True
                                End If
                                If FD Or ActualizarDS Then
                                    NewData = LC.GetParcial()
                                    LC.SetDataDecimal("parcial", NewData)
                                    If Not AvancePartida.Contains("/" & CStr(IDX_Partida) & "/") Then
                                        AvancePartida = AvancePartida & CStr(IDX_Partida) & "/"
                                    End If
                                End If
                                My.Application.DoEvents()
                            Next K

                            '-Recorremos el documento AvancePartida y calculamos las cantidades a reales en todas las partidas
                            AvancePartidas = AvancePartida

                            ' Touched partidas get cant_cert set to the sum of their certification
                            ' lines, leaving the cant_real written by the previous pass untouched.
                            Do While AvancePartidas <> "/"
                                IDX_Partida = CLng(GetFirstNode(AvancePartidas))
                                PC = pmt.Partida(IDX_Partida)
                                valor = PC.LineasCertificacion.GetSuma()
                                PC.SetDataCantidad("cant_cert", PC.LineasCertificacion.GetSuma())
                                AvancePartidas = GetRightRoute(AvancePartidas)
                            Loop

                            ' The bar is hidden only after both passes have finished; the second
                            ' pass resized it to its own row count.
                            frmMain.DesactivarBarraProgreso()
                        End If

                    ' Price rounding selects concepts that are not chapters, have a nonzero price,
                    ' have no % or & in their code (the bracketed [%&] is a character class) and
                    ' never appear as padre in Descomposiciones. Only concepts without a breakdown
                    ' of their own are therefore touched.
                    If ActualizarDES Then
                        '------------------------
                        '* Precios unitarios DES
                        '------------------------
                        SQL = "SELECT idx FROM Conceptos WHERE ([esCap]=False) AND " & _
                              "([precio]<>0) AND " & _
                              "(NOT [codigo] LIKE '%[%&]%') AND " & _
                              "(NOT [idx] IN (SELECT DISTINCT padre FROM Descomposiciones))"
                        DBC = New OleDb.OleDbCommand(SQL, pmt.cnn)
                        DAP = New OleDb.OleDbDataAdapter(DBC)
                        DS = New DataSet
                        DAP.Fill(DS, "ConceptosUnitarios")
                        DV = New DataView(DS.Tables("ConceptosUnitarios"))
                        frmMain.IniciarBarraProgreso(DV.Count)
                        For K = 0 To DV.Count - 1
                            frmMain.AsignarPorcentajeProgreso(K)
                            IDX_Concepto = CLng(DV.Item(K).Item("idx"))
                            Concepto = pmt.Concepto(IDX_Concepto)
                            ' Every selected concept is written back and flagged esNuevo, whether
                            ' or not rounding changed its price. With decDES at 2, a price of
                            ' 12.3456 is stored rounded, while 12.34 is rewritten unchanged.
                            NewPrecio = Concepto.GetDataPrecio()
                            If NewPrecio <> RoundDec(NewPrecio, decDES) Then
                                NewPrecio = RoundDec(NewPrecio, decDES)
                            End If
                            Concepto.SetDataDecimal("precio", NewPrecio)
                            Concepto.SetDataBoolean("esNuevo", True)
                        Next K
                        frmMain.DesactivarBarraProgreso()
                    End If

                    '-------------------------------------
                    '* Cantidades Conceptos Unitarios DS
                    '
                    '-------------------------------------

                    If ActualizarDS Then

                        'COMIENZO DEL PROCESO
                        'recorremos todos los capítulos y almacenamos cada idx de capítulo en su documento para despues recorrerlo y calcular
                        'las cantidades de cada partida descompuesta en cada capítulo.
                        '--------------------------------
                        DS = New DataSet
                        ' Only chapters with conSC False are visited. For each one, the
                        ' Descomposiciones rows whose padre is that chapter supply the indexes
                        ' passed to pmt.Partida.
                        SQL = "SELECT idx FROM Conceptos WHERE [esCap]=True AND [conSC]=False"
                        DBC = New OleDb.OleDbCommand(SQL, pmt.cnn)
                        DAcap = New OleDb.OleDbDataAdapter(DBC)
                        DAcap.Fill(DS, "Capitulos")
                        DVcap = New DataView(DS.Tables("Capitulos"))

                        '=====ESTABLECEMOS QUE TODOS LOS CONCEPTOS HAN SIDO MODIFICADOS=====
                        For I = 0 To DVcap.Count - 1
                            IDX_Capitulo = CLng(DVcap.Item(I).Item("idx"))

                            'AÑADIMOS LAS PARTIDAS CONTENIDAS EN EL CAPÍTULO
                            '-----------------------------------------------
                            SQL = "SELECT idx FROM Descomposiciones WHERE [padre]=" & CStr(IDX_Capitulo)
                            DBC = New OleDb.OleDbCommand(SQL, pmt.cnn)
                            DAP2 = New OleDb.OleDbDataAdapter(DBC)
                            DAP2.Fill(DS, "Partidas")
                            DVPar2 = New DataView(DS.Tables("Partidas"))

                            For J = 0 To DVPar2.Count - 1
                                IDX_Partida = CLng(DVPar2.Item(J).Item("idx"))
                                'Reajustar Cantidad tipo de la partida
                                PC = pmt.Partida(IDX_Partida)
                                ' cant_tipo, cant_real and cant_cert are each rounded to decDS
                                ' places through SetDataCantidad, but only when rounding changes
                                ' them. If the line passes above also ran, the sums they wrote
                                ' into cant_real and cant_cert are what gets rounded here.
                                valor = PC.GetDataDecimal("cant_tipo")
                                If valor <> RoundDec(valor, decDS) Then
                                    PC.SetDataCantidad("cant_tipo", RoundDec(valor, decDS))
                                End If
                                'Reajustar cantidad real de la partida
                                valor = PC.GetDataDecimal("cant_real")
                                If valor <> RoundDec(valor, decDS) Then
                                    PC.SetDataCantidad("cant_real", RoundDec(valor, decDS))
                                End If
                                'Reajustar cantidad_cert de la partida
                                valor = PC.GetDataDecimal("cant_cert")
                                If valor <> RoundDec(valor, decDS) Then
                                    PC.SetDataCantidad("cant_cert", RoundDec(valor, decDS))
                                End If
                                My.Application.DoEvents()

                            Next J
                            'LIMPIAMOS EL DATASET
                            pmt.UpdateDataSet("Conceptos")
                            ' After each chapter, both tables are passed to UpdateDataSet before
                            ' either is cleared. Swapping the two pairs of calls would clear the
                            ' tables before they reach UpdateDataSet.
                            pmt.UpdateDataSet("Descomposiciones")
                            pmt.ClearDataSet("Conceptos")
                            pmt.ClearDataSet("Descomposiciones")
                        Next I
                    End If 'DS

                    '-------------------------------------
                    '* Cantidades Conceptos Simples SC DRS
                    '
                    '-------------------------------------

                    If ActualizarDRS Then

                        'COMIENZO DEL PROCESO
                        'recorremos todos los capítulos y almacenamos cada idx de capítulo en su documento para despues recorrerlo y calcular
                        'las cantidades de cada partida descompuesta en cada capítulo.
                        '--------------------------------
                        DS = New DataSet
                        ' Despite the "Capitulos" table name, this query takes every concept that
                        ' is not a chapter, and the Descomposiciones rows under each one are
                        ' treated as partidas.
                        SQL = "SELECT idx FROM Conceptos WHERE [esCap]=False"
                        DBC = New OleDb.OleDbCommand(SQL, pmt.cnn)
                        DAcap = New OleDb.OleDbDataAdapter(DBC)
                        DAcap.Fill(DS, "Capitulos")
                        DVcap = New DataView(DS.Tables("Capitulos"))

                        '=====ESTABLECEMOS QUE TODOS LOS CONCEPTOS HAN SIDO MODIFICADOS=====
                        For I = 0 To DVcap.Count - 1
                            IDX_Capitulo = CLng(DVcap.Item(I).Item("idx"))

                            'AÑADIMOS LAS PARTIDAS CONTENIDAS EN EL CAPÍTULO
                            '-----------------------------------------------
                            SQL = "SELECT idx FROM Descomposiciones WHERE [padre]=" & CStr(IDX_Capitulo)
                            DBC = New OleDb.OleDbCommand(SQL, pmt.cnn)
                            DAP2 = New OleDb.OleDbDataAdapter(DBC)
                            DAP2.Fill(DS, "Partidas")
                            DVPar2 = New DataView(DS.Tables("Partidas"))

                            For J = 0 To DVPar2.Count - 1
                                IDX_Partida = CLng(DVPar2.Item(J).Item("idx"))
                                'Reajustar cantidad real de la partida
                                PC = pmt.Partida(IDX_Partida)
                                ' Only cant_real is rounded here, to decDRS places. When DS and
                                ' DRS both changed, cant_real is first rounded to decDS in the
                                ' previous block and then to decDRS here.
                                valor = PC.GetDataDecimal("cant_real")
                                If valor <> RoundDec(valor, decDRS) Then
                                    PC.SetDataCantidad("cant_real", RoundDec(valor, decDRS))
                                End If
                                My.Application.DoEvents()

                            Next J
                            'LIMPIAMOS EL DATASET
                            pmt.UpdateDataSet("Conceptos")
                            pmt.UpdateDataSet("Descomposiciones")
                            pmt.ClearDataSet("Conceptos")
                            pmt.ClearDataSet("Descomposiciones")
                        Next I
                    End If

                    ' Concepts are flagged esNuevo when any of DS, DRS, DI, DUO, DEC or DC
                    ' changed. A change limited to DN, DD or DES does not enter this block; DES
                    ' already flags its own concepts above.
                    If ActualizarDS Or ActualizarDRS Or ActualizarDI Or ActualizarDUO Or ActualizarDEC Or ActualizarDC Then
                        'deja marcados como nuevos todas los conceptos
                        SQL = "SELECT DISTINCT hijo FROM Descomposiciones"
                        DBC = New OleDb.OleDbCommand(SQL, pmt.cnn)
                        DAP = New OleDb.OleDbDataAdapter(DBC)
                        DS = New DataSet
                        DAP.Fill(DS, "Descomposiciones")
                        DV = New DataView(DS.Tables("Descomposiciones"))
                        frmMain.IniciarBarraProgreso(DV.Count)
                        For K = 0 To DV.Count - 1
                            frmMain.AsignarPorcentajeProgreso(K)
                            ' Every distinct hijo in Descomposiciones is loaded. Chapters are
                            ' skipped by esCapitulo, and all other concepts get esNuevo set to
                            ' True.
                            IDX_Hijo = CLng(DV.Item(K).Item("hijo"))
                            ConceptoHijo = pmt.Concepto(IDX_Hijo)
                            If Not ConceptoHijo.esCapitulo Then
                                ConceptoHijo.SetDataBoolean("esNuevo", True)
                            End If
                        Next K
                        frmMain.DesactivarBarraProgreso()
                    End If

                    ' ActualizarPresupuesto runs only after all rounding and flagging. Every open
                    ' grid is then reformatted and redrawn at its current row and column;
                    ' frmGrid2, frmGridM and frmGridC are touched only when isOpen reports them
                    ' open.
                    pmt.ActualizarPresupuesto()
                    frmGrid1.InicializarFormatoRejilla()
                    frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
                    If isOpen("frmGrid2") Then
                        frmGrid2.InicializarFormatoRejilla()
                        frmGrid2.ActualizarVista(frmGrid2.FlexGrid.Row, frmGrid2.FlexGrid.Col)
                    End If
                    If isOpen("frmGridM") Then
                        frmGridM.InicializarFormatoRejilla()
                        frmGridM.ActualizarVista(frmGridM.FlexGrid.Row, frmGridM.FlexGrid.Col)
                    End If
                    If isOpen("frmGridC") Then
                        frmGridC.InicializarFormatoRejilla()
                        frmGridC.ActualizarVista(frmGridC.FlexGrid.Row, frmGridC.FlexGrid.Col)
                    End If

                    ' This is the only place grabar_deshacer is restored, after every grid has
                    ' been refreshed.
                    grabar_deshacer = True
                    MessageBox.Show("Actualización del presupuesto finalizada", "NORNEDOR")

                End If
            End If

            ' Guardar is set on every path that reaches here, whether the recalculation ran, was
            ' cancelled or was never needed.
            Guardar = True

            ' The main grid is reformatted and redrawn here on every successful path, including
            ' when no decimal setting changed.
            frmGrid1.InicializarFormatoRejilla()
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)

            ' The form is re-enabled before Close so that it is not left disabled.
            Me.Enabled = True
            Me.Close()

        Catch ex As Exception
            ' On any failure the progress bar is hidden and the main form's cursor reset, then the
            ' form closes, the error is logged with the method name and a generic message is
            ' shown. Settings already written through SetOtrosDatos and line values already
            ' rewritten stay as they are.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            Me.Close()
            AddLog("frmConfigPMT.btAceptar_Click: " & ex.Message)
            Windows.Forms.MessageBox.Show("Se produjo un error guardando los cambios. Consulte al servicio técnico.")
        End Try

    End Sub

End Class
