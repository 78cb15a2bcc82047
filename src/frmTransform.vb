' Dialog that transforms budget quantities between the kinds named by two-letter codes such as TR,
' RC or CT. The scope is all chapters, a range of chapters, or the rows selected in frmGrid1.
' Loading fills both chapter combo boxes and decides which scope options are offered, and the
' radio handlers then keep the combos in step with the chosen scope. The transform button queries
' the Descomposiciones rows in scope, backs up the budget file and runs each row's
' TransformarCantidades, or a fixed real-to-certification copy in one case. It then recalculates
' the budget and refreshes the grid; the environment is disabled on load and re-enabled when the
' form closes.
Option Strict Off
Option Explicit On

Public Class frmTransform
    ''' <summary>
    ''' Stays True until CargarCapitulos and Show have finished, so the radio Click handlers leave
    ''' the combo boxes alone while the form is loading.
    ''' </summary>
    Dim isOpening As Boolean = True
    ''' <summary>
    ''' When a caller sets this to True before the transform runs, the final confirmation message is
    ''' not shown.
    ''' </summary>
    Public isPaste As Boolean = False

    Private Sub frmTransform_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            UpdateDataSetPMT()
            DesactivarEntorno()
            CargarCapitulos()
            Me.Show()
            '--
            isOpening = False

        Catch ex As Exception
            ' Close is queued with BeginInvoke rather than called inside Load, so the form closes
            ' after the Load handler has returned; the error is only logged.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            AddLog("frmTransform.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmTransform_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Pairs with the DesactivarEntorno call in Load and runs on every close, including the
        ' close after a transform and after a failed load.
        ActivarEntorno()
    End Sub

    Private Sub CargarCapitulos()
        Dim codigo As String
        Dim esCapitulo As Boolean
        Dim concepto As clsConcepto
        Dim i As Integer

        '--Recorrer los capítulos del proyecto
        Dim descomposicion As clsDescomposicion = pmt.Concepto(0).Descomposicion
        ' Each child of concept 0 is a top-level chapter, and its code goes into both combos in
        ' the same order, so combo index n corresponds to posicion n+1 in btTransformar_Click.
        For i = 0 To descomposicion.numeroHijos - 1
            concepto = pmt.Concepto(descomposicion.data_view.Item(i)("hijo"))
            codigo = concepto.GetDataCodigo
            cbDesde.Items.Add(codigo)
            cbHasta.Items.Add(codigo)
        Next

        '--Comprobar si el nodo seleccionado es un capítulo
        If ruta_grid1 = "/" Then
            esCapitulo = True 'para el caso en el que no haya partidas en la raíz
        Else
            ' The last node of the grid path is the concept shown in frmGrid1, and it counts as a
            ' chapter level only if it holds subchapters.
            esCapitulo = pmt.Concepto(CLng(GetLastNode(ruta_grid1))).contieneSubcapitulos
        End If

        '--Si es capítulo, seleccionar el intervalo de capítulos completo
        If esCapitulo Then
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1

            cbDesde.Enabled = False
            cbHasta.Enabled = False

            ' With a single chapter, a range would always be the whole project, so the range
            ' option is disabled.
            If cbDesde.Items.Count = 1 Then
                rbCapitulos.Enabled = False
            End If

            ' The selection option is offered only when grid rows are selected, and in that case
            ' it is preselected.
            If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then
                rbSeleccion.Enabled = False
            Else
                rbSeleccion.Checked = True
            End If

            '--Si no es capítulo, desactivar la selección
        Else
            ' Below chapter level, only the all-chapters and range scopes remain.
            rbSeleccion.Enabled = False
        End If
    End Sub

    '-----------------Event Handlers----------------------

    Private Sub rbTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTodos.Click
        ' Selects the full range and locks it, so every chapter is processed whatever the combos
        ' held.
        If isOpening = False Then
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1

            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If
    End Sub


    Private Sub rbCapitulos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCapitulos.Click
        If isOpening = False Then
            ' Resets to the full range but unlocks both combos so the user can narrow it.
            cbDesde.SelectedIndex = 0
            cbHasta.SelectedIndex = cbHasta.Items.Count - 1

            cbDesde.Enabled = True
            cbHasta.Enabled = True
        End If
    End Sub

    Private Sub rbSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSeleccion.Click
        If isOpening = False Then
            ' Clearing the text shows that the combos play no part when the selected rows are
            ' used.
            cbDesde.Text = ""
            cbHasta.Text = ""

            cbDesde.Enabled = False
            cbHasta.Enabled = False
        End If
    End Sub

    Private Sub btTransformar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTransformar.Click
        Dim cantidad_real As Decimal
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim dView As DataView
        Dim i As Integer
        Dim isZero As Boolean = False
        Dim idx As Long
        Dim idxpd As Long
        Dim imp_real As Decimal
        Dim j As Integer
        Dim modoDestino As String
        Dim modoOrigen As String
        Dim partida As clsPartida
        Dim scomm As String
        Dim TT As String
        Dim oda As System.Data.OleDb.OleDbDataAdapter
        Dim ds As System.Data.DataSet

        ' The other grid windows are closed before quantities change, so none of them is left
        ' showing values from before the transformation.
        If isOpen("frmGridM") Then frmGridM.Close()
        If isOpen("frmGridC") Then frmGridC.Close()
        If isOpen("frmGrid2") Then frmGrid2.Close()

        frmMain.Cursor = Cursors.WaitCursor

        '--------Obtener los parámetros de transformación
        '--------Tipo de transformación
        If rbTR.Checked Then
            TT = "TR"
        ElseIf rbRT.Checked Then
            TT = "RT"
        ElseIf rbCR.Checked Then
            TT = "CR"
        ElseIf rbRC.Checked Then
            TT = "RC"
        ElseIf rbTC.Checked Then
            TT = "TC"
        Else
            TT = "CT"
        End If

        '--------Modo
        If rbCopiar.Checked Then
            modoOrigen = "Copiar"
        Else
            modoOrigen = "Mover"
        End If
        '--------Destino
        If rbAñadir.Checked Then
            modoDestino = "Añadir"
        Else
            modoDestino = "Reemplazar"
        End If

        '--Crear DataView con las partidas a transformar
        '--------Caso 1: Todos los capítulos
        If rbTodos.Checked Then
            scomm = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            '--------Caso 2: Intervalo de capítulos
        ElseIf rbCapitulos.Checked Then
            ' posicion counts from 1 while combo indexes start at 0, so picking the first and
            ' third chapters gives posicion 1 to 3. Both values are kept in shared variables.
            capitulo_inicial = cbDesde.SelectedIndex + 1 'necesario para el muestreo
            capitulo_final = cbHasta.SelectedIndex + 1 'necesario para el muestreo
            scomm = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & "AND [posicion]<=" & capitulo_final & " ORDER BY posicion"
            '--------Caso 3: Selección
        Else
            If ruta_grid1 = "/" Then
                idxpd = 0
            Else
                idxpd = GetLastNode(ruta_grid1)
            End If
            ' The clause starts with False so that each selected row only adds an OR term; with no
            ' rows selected, it matches nothing.
            scomm = "SELECT idx FROM Descomposiciones WHERE ([padre]=" & idxpd & ") AND (False"
            ' Grid rows 0, 1 and the last row are skipped, and row i maps to posicion i-1. For
            ' example, selecting rows 3 and 5 yields (False OR ([posicion]=2) OR ([posicion]=4)).
            For i = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                If frmGrid1.FlexGrid.Rows(i).Selected Then
                    scomm = scomm & " OR ([posicion]=" & i - 1 & ")"
                End If
            Next i
            scomm = scomm & ") ORDER BY posicion"
        End If

        cmd = New System.Data.OleDb.OleDbCommand(scomm, pmt.cnn)
        oda = New System.Data.OleDb.OleDbDataAdapter(cmd)
        ds = New System.Data.DataSet()
        oda.Fill(ds, "Capitulos")
        ' dView now lists the idx values in scope. The normal path below reads it, and the special
        ' case replaces it only inside its own block.
        dView = New DataView(ds.Tables("Capitulos"))
        frmMain.Cursor = Cursors.WaitCursor

        ' The budget file is backed up, with the progress bar active, before any value is changed.
        frmMain.ActivarBarraProgreso()
        frmMain.txtInfo.Text = "Transformando..."

        '-------- BACKUP ------------
        BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, False)
        frmMain.DesactivarBarraProgreso()

        ' Depth is set first; then grabar_deshacer is held False for the whole transformation and
        ' set back to True only after the form closes.
        pmt.SetProfundidad()
        '-----------------Forzado  a Automático--------------------------
        grabar_deshacer = False

        '---------
        '---------REALIZAR LA TRANSFORMACION----------
        '--------Trato especial: Real -> Certificación, TRANSFORMACIÓN FIJA (Copiar, "Todos")
        If rbTodos.Checked And modoOrigen = "Copiar" And TT = "RC" Then

            '----<INICIO: Pasar 'certificado = real; importe cert = real' en las partidas>----
            '--Si el presupuesto ya tiene valores en certificación, no hacer nada
            scomm = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE (cant_cert <> 0)"
            cmd = New System.Data.OleDb.OleDbCommand(scomm, pmt.cnn)
            ' The fixed copy runs only while every cant_cert is zero. Otherwise isZero stays
            ' False, and the normal per-row path runs on the scope still held in dView.
            If CType(cmd.ExecuteScalar, Integer) = 0 Then

                '--Duplicar las líneas de medición
                pmt.Ejecutar("DROP TABLE LineasCertificacion")
                ' LineasCertificacion is rebuilt as a copy of LineasMedicion. SELECT INTO does not
                ' carry keys, so the primary key on idx is added again.
                pmt.Ejecutar("SELECT * INTO LineasCertificacion FROM LineasMedicion")
                pmt.Ejecutar("ALTER TABLE LineasCertificacion ADD PRIMARY KEY(idx)")

                scomm = "SELECT idx FROM Descomposiciones WHERE idx IN (SELECT DISTINCT partida FROM LineasCertificacion)"

                cmd = New System.Data.OleDb.OleDbCommand(scomm, pmt.cnn)
                oda = New System.Data.OleDb.OleDbDataAdapter(cmd)
                ds = New System.Data.DataSet()
                oda.Fill(ds, "Conceptos")
                dView = New DataView(ds.Tables("Conceptos"))
                frmMain.IniciarBarraProgreso(dView.Count)
                frmMain.txtInfo.Text = "Duplicando líneas de medición"

                ' The first pass covers rows that own measurement lines, setting cant_cert and
                ' imp_cert from cant_real and imp_real. DoEvents keeps the window responsive
                ' during the loop.
                For j = 0 To dView.Count - 1
                    frmMain.AsignarPorcentajeProgreso(j)
                    idx = dView.Item(j).Item("idx")
                    partida = pmt.Partida(idx)
                    cantidad_real = partida.GetDataDecimal("cant_real")
                    imp_real = partida.GetDataDecimal("imp_real")
                    partida.SetDataDecimal("cant_cert", cantidad_real)
                    partida.SetDataDecimal("imp_cert", imp_real)
                    My.Application.DoEvents()
                Next j
                frmMain.DesactivarBarraProgreso()
                My.Application.DoEvents()

                '--Recalcular cantidades

                '--Sólo de las partidas que NO están duplicadas, y que NO son hijos directos de algún capítulo
                scomm = "SELECT idx FROM Descomposiciones  WHERE (NOT [idx] IN (SELECT DISTINCT partida FROM LineasMedicion)) " & _
                        "AND (NOT [hijo] IN (SELECT idx FROM Conceptos WHERE [esCap]=True)) AND  ([padre] IN (SELECT idx FROM Conceptos WHERE [esCap]=True))"

                cmd = New System.Data.OleDb.OleDbCommand(scomm, pmt.cnn)
                oda = New System.Data.OleDb.OleDbDataAdapter(cmd)
                ds = New System.Data.DataSet()
                oda.Fill(ds, "RestoConceptos")
                dView = New DataView(ds.Tables("RestoConceptos"))
                frmMain.IniciarBarraProgreso(dView.Count)
                frmMain.txtInfo.Text = "Recalculando cantidades..."

                ' The second pass covers rows with no measurement lines that sit directly under a
                ' chapter but are not chapters themselves; it applies the same copy of values.
                For j = 0 To dView.Count - 1
                    frmMain.AsignarPorcentajeProgreso(j)
                    idx = dView.Item(j).Item("idx")
                    partida = pmt.Partida(idx)
                    cantidad_real = partida.GetDataDecimal("cant_real")
                    imp_real = partida.GetDataDecimal("imp_real")
                    partida.SetDataDecimal("cant_cert", cantidad_real)
                    partida.SetDataDecimal("imp_cert", imp_real)
                    My.Application.DoEvents()
                Next j
                frmMain.DesactivarBarraProgreso()
                My.Application.DoEvents()

                '--Recalcular importes de los capítulos
                scomm = "SELECT idx FROM Descomposiciones WHERE ([hijo] IN (SELECT idx FROM Conceptos WHERE [esCap]=True))"

                cmd = New System.Data.OleDb.OleDbCommand(scomm, pmt.cnn)
                oda = New System.Data.OleDb.OleDbDataAdapter(cmd)
                ds = New System.Data.DataSet()
                oda.Fill(ds, "Capitulos")
                dView = New DataView(ds.Tables("Capitulos"))
                frmMain.IniciarBarraProgreso(dView.Count)
                frmMain.txtInfo.Text = "Recalculando importes..."

                ' The third pass copies the same values onto rows whose child is a chapter, so the
                ' chapter entries match as well.
                For j = 0 To dView.Count - 1
                    frmMain.AsignarPorcentajeProgreso(j)
                    idx = dView.Item(j).Item("idx")
                    partida = pmt.Partida(idx)
                    cantidad_real = partida.GetDataDecimal("cant_real")
                    imp_real = partida.GetDataDecimal("imp_real")
                    partida.SetDataDecimal("cant_cert", cantidad_real)
                    partida.SetDataDecimal("imp_cert", imp_real)
                    My.Application.DoEvents()
                Next j
                frmMain.DesactivarBarraProgreso()
                My.Application.DoEvents()

                '--Actualizar el presupuesto
                pmt.UpdateDataSet("Descomposiciones")
                ' The changes are written back to Descomposiciones and that table's data set is
                ' cleared; isZero then makes the normal path below be skipped.
                pmt.ClearDataSet("Descomposiciones")

                frmMain.DesactivarBarraProgreso()
                isZero = True

            End If

        End If

        '---------
        '--------Caso Normal:
        If isZero = False Then
            frmMain.IniciarBarraProgreso(dView.Count)
            For j = 0 To dView.Count - 1
                frmMain.AsignarPorcentajeProgreso(j)
                idx = dView.Item(j).Item("idx")
                partida = pmt.Partida(idx)
                ' Each row in scope is transformed by its own TransformarCantidades, using the
                ' type code, copy or move, add or replace, and the special replace flag.
                partida.TransformarCantidades(TT, modoOrigen, modoDestino, cbReemplazoEspecial.Checked)
                My.Application.DoEvents()
            Next j
            ' Setting the progress to dView.Count shows the bar as complete once the loop ends.
            frmMain.AsignarPorcentajeProgreso(dView.Count)
            My.Application.DoEvents()
        End If
        '---------
        '---------ACTUALIZAR PRESUPUESTO----------
        frmMain.DesactivarBarraProgreso()
        frmMain.txtInfo.Text = "Actualizando importes..."
        frmMain.ActivarBarraProgreso()

        My.Application.DoEvents()
        ' Recalculates amounts across the budget from the new quantities.
        pmt.ActualizarPresupuesto()

        '---------
        '--------Actualizar la vista y cerrar
        frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        ' The grid is refreshed at its current row and column before closing. Close raises
        ' FormClosed, yet the rest of this handler still runs afterwards.
        Me.Close()

        '-----------------Forzado  a Automático--------------------------
        grabar_deshacer = True

        frmMain.DesactivarBarraProgreso()
        frmMain.Cursor = Cursors.Default

        If isPaste = False Then
            MessageBox.Show("Transformación finalizada", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub rbReemplazar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReemplazar.CheckedChanged
        ' Special replace is enabled only when replace mode and the RC type are both checked. Both
        ' handlers compute it because changing either group can flip the result, and a radio that
        ' loses its check also raises CheckedChanged.
        cbReemplazoEspecial.Enabled = rbReemplazar.Checked And rbRC.Checked
    End Sub

    Private Sub rbRC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRC.CheckedChanged
        cbReemplazoEspecial.Enabled = rbReemplazar.Checked And rbRC.Checked
    End Sub

End Class
