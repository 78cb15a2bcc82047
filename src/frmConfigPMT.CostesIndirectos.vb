' Manages the budget's indirect-cost (CI) percentage concepts from the settings dialog, along with
' some bulk clean-up actions and the loading of stored settings. ActualizarComboCI reads every
' code containing "%" and puts the CI section into browsing mode. The add, modify and preset
' handlers switch it into editing mode, and codigoCI_anterior records whether btAplicarCI_Click
' must create a concept (empty) or rename and reprice an existing one. Each bulk change sets
' grabar_deshacer to False, runs pbCI driven by tmrProgress, then restores both, refreshes
' frmGrid1 and calls ActualizarComboCI again. encontradoCI is shared by ActualizarComboCI,
' CambiarCI and btAñadirCI_Click. Load calls DesactivarEntorno and FormClosed calls
' ActivarEntorno.
#Region "Option declarations"
Option Strict Off
Option Explicit On
#End Region

Partial Public Class frmConfigPMT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closing raises FormClosed, which calls ActivarEntorno and refocuses frmGrid1.
    ''' </summary>
    Private Sub btCancelar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub btDefinirLogo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btDefinirLogo.Click
        frmLogo.Show()
    End Sub

    ''' <summary>
    ''' Rebuilds the CI selector from the database and chooses one of three layouts from the number
    ''' of codes found. With none, an empty, disabled text box is shown and Modificar and Eliminar
    ''' are disabled. With exactly one, that code and its percentage are shown in the text box. With
    ''' several, the combo is shown with %CI preselected if it exists, otherwise the first item.
    ''' </summary>
    Private Sub ActualizarComboCI()
        Dim comando As OleDb.OleDbCommand, sql As String
        Dim codigo As String, concepto As clsConcepto
        Dim dvConceptos As DataView, pos As Integer

        cbCodigoCI.Items.Clear()
        tbCodigoCI.Text = ""
        tbValorCI.Text = ""

        'comprobamos si existe el código %CI
        sql = "SELECT COUNT(*) AS total FROM Conceptos WHERE codigo='%CI'"
        ' encontradoCI here means the exact code %CI exists; btAñadirCI_Click and the
        ' several-codes branch below rely on this meaning.
        comando = New OleDb.OleDbCommand(sql, pmt.cnn)
        encontradoCI = (CInt(comando.ExecuteScalar) > 0)

        'obtenemos los codigos de conceptos que tengan %
        sql = "SELECT codigo FROM Conceptos"
        comando = New OleDb.OleDbCommand(sql, pmt.cnn)
        Dim da As New OleDb.OleDbDataAdapter(comando)
        Dim ds As New DataSet
        da.Fill(ds, "ConceptosPorcentaje")

        dvConceptos = New DataView(ds.Tables("ConceptosPorcentaje"))
        For pos = 0 To dvConceptos.Count - 1
            codigo = dvConceptos.Item(pos).Item("codigo").ToString
            ' The query returns every code and the filter happens here; a "%" anywhere in the code
            ' qualifies, not only at the start.
            If codigo.Contains("%") Then
                cbCodigoCI.Items.Add(codigo)
            End If
        Next

        'controlamos los botones
        btAplicarCI.Visible = False

        btAñadirCI.Visible = True

        ' The value box stays read-only in browsing mode until an add or modify handler enables
        ' it.
        tbValorCI.Enabled = False

        btModificarCI.Visible = True

        btEliminarCI.Visible = True

        btSelPEM.Visible = True

        'controlamos los combos
        If cbCodigoCI.Items.Count = 0 Then
            cbCodigoCI.Visible = False
            tbCodigoCI.Visible = True
            tbCodigoCI.Enabled = False

            ' Both buttons are disabled because they work on tbCodigoCI.Text, which is empty in
            ' this case.
            btModificarCI.Enabled = False
            btEliminarCI.Enabled = False

        ElseIf cbCodigoCI.Items.Count = 1 Then
            cbCodigoCI.Visible = False
            tbCodigoCI.Visible = True
            tbCodigoCI.Text = cbCodigoCI.Items.Item(0).ToString
            tbCodigoCI.Enabled = False

            concepto = pmt.Concepto(tbCodigoCI.Text)
            ' Prices are stored as fractions and shown as percentages, so a stored 0.035 is
            ' displayed as "3.50".
            tbValorCI.Text = Format((100 * concepto.GetDataPrecio), "0.00")

            btModificarCI.Enabled = True
            btEliminarCI.Enabled = True

        Else
            cbCodigoCI.Visible = True
            tbCodigoCI.Visible = False

            If encontradoCI Then
                cbCodigoCI.Text = "%CI"
            Else
                cbCodigoCI.Text = cbCodigoCI.Items.Item(0).ToString
            End If
            ' Modificar and Eliminar read the code from the hidden tbCodigoCI, not from the combo,
            ' so the selection is copied here.
            tbCodigoCI.Text = cbCodigoCI.Text

            btModificarCI.Enabled = True
            btEliminarCI.Enabled = True

            btSelPEM.Visible = True
        End If

        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Keeps tbCodigoCI and the value box in step with the combo, so later handlers that read
    ''' tbCodigoCI act on the selected concept.
    ''' </summary>
    Private Sub cbCodigoCI_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCodigoCI.SelectedValueChanged
        Dim concepto As clsConcepto

        concepto = pmt.Concepto(cbCodigoCI.Text)
        tbCodigoCI.Text = cbCodigoCI.Text
        tbValorCI.Text = Format((100 * concepto.GetDataPrecio), "0.00")
    End Sub

    ''' <summary>
    ''' Selecting all text on entry lets a typed value replace the old one instead of being appended
    ''' to it.
    ''' </summary>
    Private Sub valorCI_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tbValorCI.Enter
        tbValorCI.SelectAll()
    End Sub

    ''' <summary>
    ''' Starts creating a new CI concept. An empty codigoCI_anterior makes btAplicarCI_Click create
    ''' rather than rename. If %CI is absent it is proposed at 3%; otherwise "%Nuevo" is offered
    ''' with the five letters after "%" selected, so typing replaces them and keeps the required
    ''' leading "%".
    ''' </summary>
    Private Sub btAñadirCI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAñadirCI.Click
        codigoCI_anterior = ""

        cbCodigoCI.Visible = False
        tbCodigoCI.Visible = True
        tbCodigoCI.Enabled = True
        tbValorCI.Enabled = True

        If Not encontradoCI Then
            tbCodigoCI.Text = "%CI"
            tbValorCI.Text = "3.00"
        Else
            tbCodigoCI.Text = "%Nuevo"
            tbCodigoCI.Select(1, 5)
            tbValorCI.Text = ""
        End If

        btAñadirCI.Visible = False
        btModificarCI.Visible = False
        btEliminarCI.Visible = False
        btSelPEM.Visible = False
        ' Only Aplicar stays visible, so the edit can end only through btAplicarCI_Click or by
        ' closing the dialog.
        btAplicarCI.Visible = True

        tbCodigoCI.Focus()
    End Sub

    ''' <summary>
    ''' Applies one of the PEM presets. If the exact code already exists, a message is shown and the
    ''' section stays in browsing mode. Otherwise, an existing code containing "%CI" becomes
    ''' codigoCI_anterior, so Aplicar renames and reprices that concept instead of adding a second
    ''' one. When there is no such code, Aplicar creates a new concept.
    ''' </summary>
    Private Sub CambiarCI(ByVal codigoCI As String, ByVal valorCI As String)
        Dim comando As OleDb.OleDbCommand, sql As String

        'comprobamos si existe el código %CI
        sql = "SELECT COUNT(*) AS total FROM Conceptos WHERE [codigo]=?"
        comando = New OleDb.OleDbCommand(sql, pmt.cnn)
        comando.Parameters.AddWithValue("@codigo", codigoCI)
        encontradoCI = (CInt(comando.ExecuteScalar) > 0)

        If encontradoCI Then
            MessageBox.Show("El presupuesto ya lleva ese tipo de costes indirectos.")
        Else
            ' In the LIKE pattern, "[%]" matches a literal percent sign and the outer "%" are
            ' wildcards, so codes such as %CI or %CI10 match.
            sql = "SELECT COUNT(*) AS total FROM Conceptos WHERE [codigo] LIKE '%[%]CI%'"
            comando = New OleDb.OleDbCommand(sql, pmt.cnn)
            encontradoCI = (CInt(comando.ExecuteScalar) > 0)
            If encontradoCI Then
                sql = "SELECT codigo FROM Conceptos WHERE [codigo] LIKE '%[%]CI%'"
                comando = New OleDb.OleDbCommand(sql, pmt.cnn)
                ' ExecuteScalar returns only the first row, so if several codes match, only one of
                ' them is taken as the concept to replace.
                codigoCI_anterior = CStr(comando.ExecuteScalar)
            Else
                codigoCI_anterior = ""
            End If

            cbCodigoCI.Visible = False
            tbCodigoCI.Visible = True
            tbCodigoCI.Enabled = True
            tbValorCI.Enabled = True
            tbCodigoCI.Text = codigoCI
            tbValorCI.Text = valorCI
            btAñadirCI.Visible = False
            btModificarCI.Visible = False
            btEliminarCI.Visible = False
            btSelPEM.Visible = False
            btAplicarCI.Visible = True
            tbCodigoCI.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Handles two cases. A non-zero costes_indirectos is an implicit percentage for the whole
    ''' budget: after confirmation it is zeroed, stored as "CI"="0", and turned into an explicit %CI
    ''' line in the decompositions through pmt.InsertarCIcompleto. Otherwise the shown code simply
    ''' enters editing mode, to be renamed or repriced by btAplicarCI_Click.
    ''' </summary>
    Private Sub btModificarCI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btModificarCI.Click
        Try
            If costes_indirectos <> 0 Then
                Dim res As DialogResult = MessageBox.Show("    Se eliminarán los costes indirectos implicitos y se" & vbNewLine & "añadirán en la descomposición de cada partida con código %CI", "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                ' The old percentage becomes a fraction: costes_indirectos 5 gives valor 0.05.
                If res = Windows.Forms.DialogResult.OK Then
                    'guardamos el valor anterior
                    Dim valor As Decimal = costes_indirectos / 100

                    'modificamos el presupuesto
                    costes_indirectos = 0
                    ' grabar_deshacer stays False for the whole bulk change and is set back to
                    ' True only after the progress bar is hidden.
                    grabar_deshacer = False
                    pmt.SetOtrosDatos("CI", "0")

                    'controlamos los botones
                    btModificarCI.Visible = False

                    'presentamos la barra de progreso
                    ActivarProgresoCI()

                    'insertamos el nuevo coste indirecto %CI con el valor anterior
                    Dim cbIndirecto As clsConcepto, c As Long
                    ' An existing %CI concept is reused and its stored fields are not changed
                    ' here; only a newly created one takes valor as its price.
                    If pmt.ExisteConcepto("%CI") Then
                        cbIndirecto = pmt.Concepto("%CI")
                    Else
                        cbIndirecto = pmt.Concepto(pmt.CrearNuevoConcepto())
                        With cbIndirecto
                            .datos.codigo = "%CI"
                            .datos.ud = "%"
                            .datos.textocorto = "Costes indirectos...(s/total)"
                            .datos.textolargo = ""
                            .datos.precio = valor
                            .datos.es_capitulo = False
                            .datos.contiene_subcapitulos = False
                            ' Depth and use start at 0 and are recomputed below, once the concept
                            ' appears in the decompositions.
                            .datos.profundidad = 0
                            .datos.uso = 0
                            .datos.adjuntos = ""
                        End With
                        cbIndirecto.SetDatos()
                    End If

                    ' The concept's idx is the key that InsertarCIcompleto and pmt.Concepto(Long)
                    ' work with.
                    c = cbIndirecto.GetDataLong("idx")
                    pmt.InsertarCIcompleto(c, valor)
                    Dim ci As clsConcepto = pmt.Concepto(c)

                    'actualizamos el nuevo uso del CI
                    ci.ActualizarUso()

                    'actualizamos el nuevo valor de la profundidad del CI
                    Dim sql As String = "SELECT MAX(prof) AS max_prof_padre FROM Conceptos"
                    Dim comando As New OleDb.OleDbCommand(sql, pmt.cnn)
                    ' The CI gets a depth one greater than the largest current prof: with a
                    ' maximum of 3, the CI gets 4.
                    Dim profundidad As Integer = CInt(comando.ExecuteScalar)
                    ci.SetProfundidad(profundidad + 1)

                    'desactivamos la barra de prgreso
                    DesactivarProgresoCI()

                    grabar_deshacer = True

                    'actualizamos la vista
                    frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)

                    'actualizamos el combo
                    ActualizarComboCI()
                End If
            Else
                ' The current code is kept as codigoCI_anterior, so Aplicar checks for duplicates
                ' only if the code is changed, and then renames instead of creating.
                codigoCI_anterior = tbCodigoCI.Text

                cbCodigoCI.Visible = False
                tbCodigoCI.Visible = True
                tbCodigoCI.Enabled = True
                tbValorCI.Enabled = True

                btAñadirCI.Visible = False
                btModificarCI.Visible = False
                btEliminarCI.Visible = False
                btSelPEM.Visible = False
                btAplicarCI.Visible = True

                tbCodigoCI.Focus()
            End If
        Catch ex As Exception
            ' Any failure resets the main progress bar and cursor, closes the dialog (which runs
            ' FormClosed), logs the message with the handler's name and informs the user.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

            Me.Close()
            AddLog("frmConfigPMT.btModificarCI_Click: " & ex.Message)
            MessageBox.Show("Se produjo un error realizando los cambios. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the concept shown in tbCodigoCI from every decomposition through EliminarCI. The
    ''' buttons hidden here are restored by ActualizarComboCI at the end.
    ''' </summary>
    Private Sub btEliminarCI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminarCI.Click
        Try
            'controlamos los botones
            btAñadirCI.Visible = False
            btModificarCI.Visible = False
            btEliminarCI.Visible = False
            btSelPEM.Visible = False

            grabar_deshacer = False

            'presentamos la barra de progreso
            ActivarProgresoCI()

            'eliminamos el coste indirecto indicado
            Dim id_codigoCI As Long = pmt.Concepto(tbCodigoCI.Text).GetDataLong("idx")
            EliminarCI(id_codigoCI)

            'desactivamos la barra de prgreso
            DesactivarProgresoCI()

            grabar_deshacer = True

            'actualizamos la vista
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)

            'actualizamos el combo
            ActualizarComboCI()
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

            Me.Close()
            AddLog("frmConfigPMT.btEliminarCI_Click: " & ex.Message)
            MessageBox.Show("Se produjo un error realizando los cambios. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Commits an add or an edit. The code must be non-empty and start with "%", and a new or
    ''' renamed code must not exist yet. A new code creates a concept, which InsertarCI adds to the
    ''' partidas of each chapter, and its use and depth are then updated. An existing code is
    ''' renamed if it changed and repriced if its value changed.
    ''' </summary>
    Private Sub btAplicarCI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAplicarCI.Click
        Dim padre As clsConcepto, id_padre As Long
        Dim hijo As clsConcepto

        Try
            ' Upper-casing makes "%ci" and "%CI" the same code; codigoCI_anterior is compared
            ' against this upper-cased text.
            Dim codigoCI As String = UCase(tbCodigoCI.Text)

            If codigoCI = "" Then
                MessageBox.Show("Introduzca un nuevo código (debe comenzar por %)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf Not codigoCI.StartsWith("%") Then
                MessageBox.Show("El código de un coste indirecto debe comenzar por %", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf codigoCI_anterior = "" Or codigoCI_anterior <> codigoCI Then
                If pmt.ExisteConcepto(codigoCI) Then
                    MessageBox.Show("El código introducido ya existe en el presupuesto.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            ' The percentage typed in the box is divided by 100 and rounded to decDI decimals, so
            ' "3" becomes 0.03. A value small enough to round to 0 is rejected by the zero check
            ' below.
            Dim valor As Decimal = RoundDec(TDec(tbValorCI.Text) / 100, decDI)
            If valor = 0 Then
                MessageBox.Show("Introduzca un valor distinto de cero.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The button is hidden before the work starts, since InsertarCI calls DoEvents and
            ' could otherwise accept a second click; ActualizarComboCI restores the layout
            ' afterwards.
            btAplicarCI.Visible = False
            grabar_deshacer = False

            If codigoCI_anterior = "" Then
                MessageBox.Show("Se añadirá el porcentaje indicado al final de la descomposición" & vbNewLine & "de cada una de las partidas de todos los capítulos o subcapítulos.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

                'presentamos la barra de progreso
                ActivarProgresoCI()

                'añadimos el concepto cb principal
                padre = pmt.Concepto(pmt.CrearNuevoConcepto())
                With padre
                    .datos.codigo = codigoCI
                    .datos.ud = "%"
                    .datos.textocorto = "Costes indirectos...(s/total)"
                    .datos.textolargo = ""
                    .datos.precio = valor
                    .datos.es_capitulo = False
                    .datos.contiene_subcapitulos = False
                    .datos.profundidad = 0
                    .datos.uso = 0
                    .datos.adjuntos = ""
                End With
                padre.SetDatos()
                id_padre = padre.GetDataLong("idx")

                'insertamos el porcentaje
                InsertarCI(id_padre, valor)
                ' The concept is read again by idx after InsertarCI, so ActualizarUso and
                ' SetProfundidad act on it as it stands after the insertion.
                hijo = pmt.Concepto(id_padre)

                'actualizamos el nuevo uso del CI
                hijo.ActualizarUso()

                'actualizamos el nuevo valor de la profundidad del CI
                Dim sql As String = "SELECT MAX(prof) AS max_prof_padre FROM Conceptos"
                Dim comando As New OleDb.OleDbCommand(sql, pmt.cnn)
                Dim profundidad As Integer = CInt(comando.ExecuteScalar)
                hijo.SetProfundidad(profundidad + 1)

            Else
                'presentamos la barra de progreso
                ActivarProgresoCI()

                'obtenemos el concepto para cambiar tanto el código como el valor
                hijo = pmt.Concepto(codigoCI_anterior)
                ' The code is rewritten only when it changed, and SetPrecio runs only when the
                ' stored fraction differs from the new one.
                If codigoCI_anterior <> codigoCI Then hijo.SetDataString("codigo", codigoCI)
                Dim valor_modificado As Decimal = hijo.GetDataPrecio()
                If valor_modificado <> valor Then
                    hijo.SetPrecio(valor)
                End If
            End If

            'desactivamos la barra de prgreso
            DesactivarProgresoCI()

            grabar_deshacer = True

            'actualizamos la vista
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)

            'actualizamos el combo
            ActualizarComboCI()
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

            Me.Close()
            AddLog("frmConfigPMT.btAplicarCI_Click: " & ex.Message)
            MessageBox.Show("Se produjo un error realizando los cambios. Consulte al servicio técnico.")
        End Try
    End Sub

    'mostramos el progreso de una acción
    Private Sub ActivarProgresoCI()
        ' The work reports no real progress, so the bar starts at 0 and the timer only animates
        ' it.
        pbCI.Value = 0
        pbCI.Visible = True
        tmrProgress.Enabled = True
    End Sub

    'desactivamos el progreso
    Private Sub DesactivarProgresoCI()
        pbCI.Visible = False
        tmrProgress.Enabled = False
    End Sub

    'actualizamos la barra de progreso
    Private Sub tmrProgress_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrProgress.Tick
        ' The value wraps from 99 to 0, since (99 + 1) Mod 100 = 0, so the bar loops and never
        ' reaches 100. Ticks are handled only while messages are processed, for example during the
        ' DoEvents calls in InsertarCI.
        pbCI.Value = ((pbCI.Value + 1) Mod 100)
        pbCI.Refresh()
    End Sub

    'proceso de eliminación de un coste indirecto 
    'idx del codigo de CI
    Private Sub EliminarCI(ByVal id_codigoCI As Long)
        ' Takes each Descomposiciones row whose hijo is the CI, deletes that line, recalculates
        ' the price of the concept that contained it, and sets esNuevo on that concept.
        ' ActualizarPresupuesto runs once at the end.
        Dim comando As OleDb.OleDbCommand, sql As String
        Dim dvPadres As DataView
        Dim id_padre As Long, padre As clsPartida                   'partidas padre que contenga el cod. CI
        Dim id_cbpadre As Long, cbpadre As clsConcepto              'capitulos o subcapítulos padre
        Dim pos As Integer

        'localizamos los conceptos padre que contengan al CI 
        sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & id_codigoCI
        comando = New OleDb.OleDbCommand(sql, pmt.cnn)
        Dim da As New OleDb.OleDbDataAdapter(comando)
        Dim ds As New DataSet
        da.Fill(ds, "Padres")
        dvPadres = New DataView(ds.Tables("Padres"))

        'borramos el coste indirecto de las partidas que 
        'lo contengan con los datos obtenidos
        For pos = 0 To dvPadres.Count - 1
            ' idx is the key of the decomposition row, loaded as a partida; its "padre" field
            ' names the concept the line belongs to. Eliminar runs before ActualizarPrecio so that
            ' the recalculated price no longer includes the CI line.
            id_padre = CLng(dvPadres.Item(pos).Item("idx"))
            padre = pmt.Partida(id_padre)

            id_cbpadre = padre.GetDataLong("padre")
            cbpadre = pmt.Concepto(id_cbpadre)

            'eliminamos el cod. CI
            padre.Eliminar()
            cbpadre.ActualizarPrecio()

            'cambiamos la propiedad "esNuevo" para que "GenerarPresupuesto" sepa
            'que hay que actualizarlo
            cbpadre.SetDataBoolean("esNuevo", True)
        Next

        'actualizamos el presupuesto
        pmt.ActualizarPresupuesto()
    End Sub

    'proceso de insertar un coste indirecto (por capítulos y partidas)
    'necesita el código idx del coste indirecto, el porcentaje (numérico) a insertar
    Public Sub InsertarCI(ByVal id_codigoCI As Long, ByVal valorCI As Decimal)
        ' Works only on chapters without subchapters (esCap True, conSC False). For each one, it
        ' takes the distinct child concepts other than the CI. Each child that has decomposition
        ' lines gets the CI line inserted, gets its price set to the decomposition's GetSumaReal,
        ' and is marked esNuevo. Children without lines are skipped.
        Dim ds As New DataSet
        Dim comando As OleDb.OleDbCommand, sql As String
        Dim dtvCapitulos As DataView, dtvPartidas As DataView, id_capitulo As Long, id_partida As Long
        Dim cbPartida As clsConcepto, pos As Integer, pos2 As Integer

        'seleccionamos todos los capitulos que no contengan subcapitulos
        sql = "SELECT idx FROM Conceptos WHERE [esCap]=True AND [conSC]=False"
        comando = New OleDb.OleDbCommand(sql, pmt.cnn)
        Dim da1 As New OleDb.OleDbDataAdapter(comando)
        da1.Fill(ds, "Capitulos")
        dtvCapitulos = New DataView(ds.Tables("Capitulos"))

        'para cada uno de los capítulos obtenidos, recorremos sus partidas (padres)
        For pos = 0 To dtvCapitulos.Count - 1
            id_capitulo = CLng(dtvCapitulos.Item(pos).Item("idx"))

            'obtenemos los códigos de los conceptos que se encuentran dentro del capitulo
            sql = "SELECT DISTINCT hijo FROM Descomposiciones WHERE [padre]=" & id_capitulo & " AND [hijo]<>" & id_codigoCI
            ' Excluding the CI's own idx keeps the CI from being inserted into itself when it
            ' already sits in a chapter.
            comando = New OleDb.OleDbCommand(sql, pmt.cnn)
            Dim da2 As New OleDb.OleDbDataAdapter(comando)
            ' Fill appends to the "Partidas" table, so the table is cleared after each chapter;
            ' otherwise earlier chapters' children would be processed again.
            da2.Fill(ds, "Partidas")
            dtvPartidas = New DataView(ds.Tables("Partidas"))

            'vamos obteniendo el 'hijo' de la descomposicion, y añadimos el porcentaje
            For pos2 = 0 To dtvPartidas.Count - 1
                id_partida = CLng(dtvPartidas.Item(pos2).Item("hijo"))

                'obtenemos el nuevo precio de la partida padre con el porcentaje de CI añadido
                cbPartida = pmt.Concepto(id_partida)

                'insertamos el porcentaje de costes indirectos en la partida (hijo)
                Dim descomp As clsDescomposicion = cbPartida.Descomposicion
                If descomp.numeroHijos > 0 Then
                    Call descomp.InsertarCI(id_codigoCI, valorCI)
                    Dim precio As Decimal = descomp.GetSumaReal()
                    cbPartida.SetDataDecimal("precio", precio)

                    'cambiamos la propiedad "esNuevo" para que "GenerarPresupuesto" sepa
                    'que hay que actualizarlo
                    cbPartida.SetDataBoolean("esNuevo", True)
                End If

                ' DoEvents lets tmrProgress tick and repaint pbCI during the loop; it also handles
                ' any other input waiting in the queue.
                My.Application.DoEvents()
            Next

            'vaciamos el dataset de las partidas
            ds.Tables("Partidas").Clear()

            'actualizamos las tablas de conceptos y descomposiciones
            pmt.UpdateDataSet("Conceptos")
            ' Conceptos and Descomposiciones are written back and cleared once per chapter rather
            ' than once at the end.
            pmt.UpdateDataSet("Descomposiciones")

            'vaciamos los dataset de conceptos y descomposiciones
            pmt.ClearDataSet("Conceptos")
            pmt.ClearDataSet("Descomposiciones")
        Next

        'actualizamos el presupuesto
        pmt.ActualizarPresupuesto()
    End Sub

    Private Sub btAbrirCarpetaContenedora_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAbrirCarpetaContenedora.Click
        ' This is the same directory shown in tbUbicacion when the form loads.
        Dim ruta As String = pmt.rutaDirectorio
        ' Opens the budget's directory with the desktop's program (Explorer on Windows).
        Run_Explorer(ruta)
    End Sub

    ''' <summary>
    ''' After a Yes answer, clears the notes of every decomposition line with a direct SQL update,
    ''' then clears the cached Descomposiciones table so the in-memory copy no longer holds the old
    ''' notes. The button is disabled once the notes are gone; No returns without any change.
    ''' </summary>
    Private Sub btEliminarObservaciones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminarObservaciones.Click
        Try
            Dim result As DialogResult = MessageBox.Show("Va a eliminar todas las observaciones del presupuesto, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

            frmMain.Cursor = Cursors.WaitCursor

            Dim sql As String = "UPDATE Descomposiciones SET notas=''"
            pmt.Ejecutar(sql)
            pmt.ClearDataSet("Descomposiciones")

            frmMain.Cursor = Cursors.Default
            btEliminarObservaciones.Enabled = False
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

            Me.Close()
            AddLog("frmConfigPMT.btEliminarObservaciones_Click: " & ex.Message)
            MessageBox.Show("Se produjo un error realizando los cambios. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub btEliminarTiempos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminarTiempos.Click
        Try
            Dim result As DialogResult = MessageBox.Show("Va a eliminar todas los datos del plan de tiempos, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

            frmMain.Cursor = Cursors.WaitCursor

            ' The cached PlanTiempos table is cleared before frmTimePlanning is closed and the
            ' rows are deleted. An error from closing that form is swallowed, so the deletion
            ' still runs.
            pmt.ClearDataSet("PlanTiempos")

            Try
                frmTimePlanning.Close()
            Catch ex As Exception

            End Try

            Dim sql As String = "DELETE * FROM PlanTiempos"
            pmt.Ejecutar(sql)

            ' The stored start and end dates of the works are emptied along with the plan, and
            ' presupuesto_modificado is set to True.
            pmt.SetOtrosDatos("fechaInicioObra", "")
            pmt.SetOtrosDatos("fechaFinObra", "")
            presupuesto_modificado = True

            frmMain.Cursor = Cursors.Default
            btEliminarTiempos.Enabled = False
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

            Me.Close()
            AddLog("frmConfigPMT.btEliminarTiempos_Click: " & ex.Message)
            MessageBox.Show("Se produjo un error realizando los cambios. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub btEliminarDatosControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminarDatosControl.Click
        Try
            Dim result As DialogResult = MessageBox.Show("Va a eliminar todas los datos de control del presupuesto, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

            frmMain.Cursor = Cursors.WaitCursor

            ' Resets all four control pairs on every decomposition line: the cc text fields to ''
            ' and the cg numbers to 0. Unlike the two other clean-up buttons, this one stays
            ' enabled afterwards.
            Dim sql As String = "UPDATE Descomposiciones SET cc1='',cg1=0,cc2='',cg2=0,cc3='',cg3=0,cc4='',cg4=0"
            pmt.Ejecutar(sql)
            pmt.ClearDataSet("Descomposiciones")

            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

            Me.Close()
            AddLog("frmConfigPMT.btEliminarDatosControl_Click: " & ex.Message)
            MessageBox.Show("Se produjo un error realizando los cambios. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub pbAyuda_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbAyuda.MouseEnter
        ' Fixed guidance for the GG and BI fields, shown at offset (45, 120) on the form and
        ' hidden again by MouseLeave.
        ToolTip1.Show("GASTOS GENERALES (sugerencias)" & vbNewLine & "- Empresa constructora grande (>100 empleados): 18 %" & vbNewLine & "- Empresa constructora mediana (50-100 empleados): 13 %" & vbNewLine & _
                      "- Empresa constructora pequeña (10-50 empleados): 10 %" & vbNewLine & "- Empresa constructora muy peqeña (<10 empleados): 7 %" & vbNewLine & "- Para la administración: del 13 al 16 %" & vbNewLine & vbNewLine & _
                      "BENEFICIO INDUSTRIAL (sugerencias)" & vbNewLine & "- Obra muy grande (> 10.000.000 €): 1 - 2 %" & vbNewLine & "- Obra grande (3.000.000 - 10.000.000 €): 1,5 - 2,5 %" & vbNewLine & _
                      "- Obra mediana (500.000 - 3.000.000 €): 2 - 3 %" & vbNewLine & "- Obra pequeña (100.000 - 500.000 €): 2,5 - 4 %" & vbNewLine & "- Obra muy pequeña (< 100.000 €): 3 - 6 %" & vbNewLine & _
                      "- Obra reforma: 5 - 10 %" & vbNewLine & "- Obra restauración: 10 - 15 %" & vbNewLine & "- Para la administración: 6 %", Me, 45, 120)
    End Sub

    Private Sub pbAyuda_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbAyuda.MouseLeave
        ToolTip1.Hide(Me)
    End Sub

    Private Sub btSelPEM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSelPEM.Click
        ' Toggles the preset panel, placing it at (200, 100) each time it is shown.
        If gbCIxPEM.Visible = False Then
            gbCIxPEM.Location = New Point(200, 100)
            gbCIxPEM.Visible = True
        Else
            gbCIxPEM.Visible = False
        End If
    End Sub

    Private Sub rbPEM1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPEM1.Click
        gbCIxPEM.Visible = False
        ' Each preset hides the panel and passes a code whose suffix matches its percentage, here
        ' %CI10 with "10.00", to CambiarCI.
        CambiarCI("%CI10", "10.00")
    End Sub

    Private Sub rbPEM2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPEM2.Click
        gbCIxPEM.Visible = False
        CambiarCI("%CI8", "8.00")
    End Sub

    Private Sub rbPEM3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPEM3.Click
        gbCIxPEM.Visible = False
        CambiarCI("%CI7", "7.00")
    End Sub

    Private Sub rbPEM4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPEM4.Click
        gbCIxPEM.Visible = False
        CambiarCI("%CI6", "6.00")
    End Sub

    Private Sub rbPEM5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPEM5.Click
        gbCIxPEM.Visible = False
        CambiarCI("%CI5", "5.00")
    End Sub

    Private Sub rbPEM6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPEM6.Click
        gbCIxPEM.Visible = False
        CambiarCI("%CI4", "4.00")
    End Sub

    ''' <summary>Fills the dialog with the budget's settings that btAceptar_Click stores.</summary>
    Private Sub frmConfigPMT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing setting falls back to the default given as the second argument. Check boxes
        ' are stored as text, and only an exact "SI" checks them. A failure is only logged and
        ' leaves the form open with whatever had been filled in.
        Try
            ' DesactivarEntorno is undone by ActivarEntorno in FormClosed.
            MdiParent = frmMain
            DesactivarEntorno()

            cbCab1.Text = pmt.GetOtrosDatos("cab1", "")
            cbCab2.Text = pmt.GetOtrosDatos("cab2", "")
            tbFecha.Text = pmt.GetOtrosDatos("fecha", "")
            ckCodCap.Checked = (pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI")
            ckMostrarNulos.Checked = (pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "SI")
            tbGG.Text = pmt.GetOtrosDatos("GG", "0")
            tbBI.Text = pmt.GetOtrosDatos("BI", "0")
            tbIC.Text = pmt.GetOtrosDatos("IVA", "0")
            tbHP.Text = pmt.GetOtrosDatos("HP", "0")
            tbHDO.Text = pmt.GetOtrosDatos("HDO", "0")
            tbHDEO.Text = pmt.GetOtrosDatos("HDEO", "0")
            tbIH.Text = pmt.GetOtrosDatos("IVAH", "0")
            tbBaja.Text = pmt.GetOtrosDatos("BAJA", "0")
            tbRetencion.Text = pmt.GetOtrosDatos("RET", "0")
            ckBasePrecios.Checked = pmt.esBasePrecios
            ckPermitirMezclar.Checked = (pmt.GetOtrosDatos("permitirMezclar", "NO") = "SI")
            cbEnviarAA.Checked = (pmt.GetOtrosDatos("confEnviarAA", "SI") = "SI")
            tbNumCert.Text = pmt.GetOtrosDatos("numCert", "0")
            tbMascaraUnitarios.Text = pmt.GetOtrosDatos("mascara_unitarios", "")
            tbNotaInferior0.Text = pmt.GetOtrosDatos("nota_inferior0", "")
            tbUbicacion.Text = pmt.rutaDirectorio

            cbCC1.Checked = (pmt.GetOtrosDatos("confCC1", "NO") = "SI")
            cbCC2.Checked = (pmt.GetOtrosDatos("confCC2", "NO") = "SI")
            cbCC3.Checked = (pmt.GetOtrosDatos("confCC3", "NO") = "SI")
            cbCC4.Checked = (pmt.GetOtrosDatos("confCC4", "NO") = "SI")
            tbCC1.Text = pmt.GetOtrosDatos("conf_tituloCC1", "CC1")
            tbCC2.Text = pmt.GetOtrosDatos("conf_tituloCC2", "CC2")
            tbCC3.Text = pmt.GetOtrosDatos("conf_tituloCC3", "CC3")
            tbCC4.Text = pmt.GetOtrosDatos("conf_tituloCC4", "CC4")
            tbLeyendaCC.Text = pmt.GetOtrosDatos("conf_leyendaCC", "")

            ' The same defaults btAceptar_Click compares against.
            tbDC.Text = pmt.GetOtrosDatos("DC", "2")
            tbDUO.Text = pmt.GetOtrosDatos("DUO", "2")
            tbDS.Text = pmt.GetOtrosDatos("DS", "2")
            tbDN.Text = pmt.GetOtrosDatos("DN", "2")
            tbDD.Text = pmt.GetOtrosDatos("DD", "2")
            tbDRS.Text = pmt.GetOtrosDatos("DRS", "3")
            tbDES.Text = pmt.GetOtrosDatos("DES", "2")
            tbDEC.Text = pmt.GetOtrosDatos("DEC", "2")
            tbDI.Text = pmt.GetOtrosDatos("DI", "2")

            ' The CI section is filled last, from the Conceptos table rather than from the stored
            ' settings.
            ActualizarComboCI()
        Catch ex As Exception
            AddLog("frmConfigPMT.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmConfigPMT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close, including the error paths that call Me.Close, so the environment
        ' disabled in Load is always re-enabled.
        ActivarEntorno()
        ' frmGrid1 is focused only if isOpen reports it open.
        If isOpen("frmGrid1") Then frmGrid1.Focus()
    End Sub

    Private Sub btVisual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVisual.Click
        frmConfigVisual.Show()
    End Sub

    Private Sub btEditarColumnas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEditarColumnas.Click
        frmConfigCols.Show()
    End Sub

    Private Sub btDefecto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDefecto.Click
        ' The defaults of frmConfigGral: row height 18, Tahoma, size 8.
        Me.tbAltoFila.Text = "18"
        Me.cbFontFamily.Text = "Tahoma"
        Me.tbFontSize.Text = "8"
    End Sub


End Class
