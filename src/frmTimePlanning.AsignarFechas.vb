' Runs the time-planning form. The grid lists the budget's chapters, and a side panel shows and
' edits the selected chapter's start date, optional resumption date, phase durations and computed
' end. Durations are kept in PlanTiempos as working days and converted for display by the unit
' radio buttons, while end dates turn working days into calendar days at five per seven. The date
' buttons record fila_actual and tipo_fecha and open frmDate; the public SetFecha methods then
' apply fecha_seleccionada to the row in fila_actual and refresh the works start, works end and
' HTML preview. The readingFechas and isOpening flags stop text and selection events from writing
' values back while the form fills its own controls, and tiemposHTML caches the preview rows until
' a change sets it to Nothing.
Imports C1.Win.C1FlexGrid

Partial Public Class frmTimePlanning
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the chapter end from the later phase. If a resumption date is set, it is used with the
    ''' resumption duration; otherwise the start date is used with the start duration. With neither
    ''' date, the end controls are hidden and the button goes back to "Asignar".
    ''' </summary>
    Private Sub GetFechaFinalCapitulo()
        Try
            Dim idx As Long
            Dim fch_reanu As Date
            Dim dur_inicio As Decimal
            ' idx is the chapter's key in pmt's data; the grid's "idx" column is filled by
            ' LeerCapitulosTiempos.
            idx = FlexGrid.GetData(FlexGrid.Row, "idx")
            ' si tiene fecha_reanudacion
            fch_reanu = pmt.GetPlanTiemposDate(idx, "fecha_reanudacion")
            ' Comparing a Date with Nothing compares it with the default Date value, so every date
            ' check in this file treats that value as "no date".
            If fch_reanu = Nothing Then
                ' si no, coge fecha_inicio
                fch_reanu = pmt.GetPlanTiemposDate(idx, "fecha_inicio")
                If fch_reanu = Nothing Then
                    dtpFinalCapitulo.Visible = False
                    tbFinalCapitulo.Visible = False
                    btAsignarFinalCapitulo.Text = "Asignar"
                    btAsignarFinalCapitulo.Top = 18
                    Exit Sub
                Else
                    dur_inicio = pmt.GetPlanTiemposDecimal(idx, "duracion_inicio")
                End If
            Else
                dur_inicio = pmt.GetPlanTiemposDecimal(idx, "duracion_reanudacion")
            End If
            dtpFinalCapitulo.Visible = True
            tbFinalCapitulo.Visible = True
            btAsignarFinalCapitulo.Text = "Modificar"
            btAsignarFinalCapitulo.Top = 46
            ' Durations are working days at five per calendar week, so days / 5 * 7 gives calendar
            ' days: a 10-day phase ends 14 days after its date, and AddDays keeps any fraction.
            Dim fch_final As Date = fch_reanu.AddDays(CType((dur_inicio / 5) * 7, Double))
            ' readingFechas stays True while the controls are set, so handlers that test it do not
            ' store the displayed value back.
            readingFechas = True
            dtpFinalCapitulo.Value = fch_final
            tbFinalCapitulo.Text = DateToString(dtpFinalCapitulo.Value)
            readingFechas = False
        Catch ex As Exception
            AddLog("frmTimePlanning.GetFechaFinalCapitulo: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Shows the works length in 30-day months rounded to 2 places: 90 days between start and end
    ''' gives 3.00. This runs only when an end date is shown; otherwise tbDuracionTotal is left as
    ''' it is.
    ''' </summary>
    Private Sub GetDuracionEjecucionObra()
        Try
            If dtpFinalObra.Visible = True Then
                Dim fch_inicio, fch_final As Date
                Dim dur As Decimal
                fch_inicio = dtpInicioObra.Value
                fch_final = dtpFinalObra.Value
                dur = RoundDec(CDec(fch_final.Subtract(fch_inicio).TotalDays) / 30, 2)
                tbDuracionTotal.Text = dur.ToString
            End If
        Catch ex As Exception
            AddLog("frmTimePlanning.GetDuracionEjecucionObra: " & ex.Message)
        End Try
    End Sub

    Private Sub btImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImprimir.Click
        ' Printing needs a works start, and its picker is hidden exactly when GetFechaInicioObra
        ' found no chapter start.
        If dtpInicioObra.Visible = False Then
            MessageBox.Show("Rellene la fecha de inicio de la obra para continuar", _
                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Por si se hubiera modificado el fichero proyecto.ini del presupuesto
        If dtpFinalObra.Visible = False Then
            ' When there is no end date, the stored works start string is also stored as the works
            ' end, so the report reads both values.
            Dim fch As String = pmt.GetOtrosDatos("fechaInicioObra", "")
            pmt.UpdateOtrosDatos("fechaFinObra", fch)
        End If

        ' The report form opens before this one closes; FormClosing then closes the helper dialogs
        ' and passes PlanTiempos to pmt.UpdateDataSet.
        frmReportPT.Show()
        Me.Close()
    End Sub

    Private Sub btIgualNORNEDOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btIgualNORNEDOR.Click
        ' Copies the estimate as displayed, already in the current unit, into the start-duration
        ' box. Its TextChanged handler then stores the value back in working days.
        tbDuracionInicioCapitulo.Text = FlexGrid.GetDataDisplay(FlexGrid.Row, "tiempoNORNEDOR")
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        Dim mensaje As String
        Dim tipo_act As String
        ' The message follows the stored estimation mode. An empty value means no mode has been
        ' chosen, "Por descomposiciones" means per-item breakdown, and any other value is a
        ' building type taken from cbRelacionTipo.
        tipo_act = pmt.GetOtrosDatos("estimacionTiempos", "")
        If tipo_act = "" Then
            mensaje = "Los tiempos estimados por NORNEDOR se están calculando para" & vbCrLf & _
              "un tipo de edificación que usted debe configurar en la opción" & vbCrLf & _
              "correspondiente. Si desea modificarlo o que se estime según la" & vbCrLf & _
              "descomposición pulse el botón «Configurar estimación»."
        ElseIf tipo_act = "Por descomposiciones" Then
            mensaje = "Los tiempos estimados por NORNEDOR se están calculando según" & vbCrLf & _
                "la descomposición de cada partida."
        Else
            mensaje = "Los tiempos estimados por NORNEDOR se están calculando para" & vbCrLf & _
              "el tipo de edificación: " & tipo_act
        End If
        ToolTip1.Show(mensaje, Me, 60, 130)
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        ToolTip1.Hide(Me)
    End Sub

    ''' <summary>
    ''' fila_actual and tipo_fecha are shared with the date dialog. SetFechaInicioCapitulo and the
    ''' other setters act on fila_actual, not on FlexGrid.Row, so the row is fixed when the dialog
    ''' opens. The calendar is preloaded only when a start date is already shown.
    ''' </summary>
    Private Sub btAsignarInicioCapitulo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAsignarInicioCapitulo.Click
        Try
            fila_actual = FlexGrid.Row
            tipo_fecha = "INICIO"
            frmDate.Show()
            If dtpInicioCapitulo.Visible = True Then
                frmDate.MonthCalendar1.SetDate(dtpInicioCapitulo.Value)
                frmDate.fecha_seleccionada = dtpInicioCapitulo.Value
            End If
        Catch ex As Exception
            AddLog("frmTimePlanning.btAsignarFechaInicio_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the start button, for the resumption date. SetFechaReanudacionCapitulo reads
    ''' frmDate.cbModificarPosteriores to decide whether later chapters shift.
    ''' </summary>
    Private Sub btAsignarReanudacionCapitulo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAsignarReanudacionCapitulo.Click
        Try
            fila_actual = FlexGrid.Row
            tipo_fecha = "REANUDACION"
            frmDate.Show()
            If dtpReanudacionCapitulo.Visible = True Then
                frmDate.MonthCalendar1.SetDate(dtpReanudacionCapitulo.Value)
                frmDate.fecha_seleccionada = dtpReanudacionCapitulo.Value
            End If
        Catch ex As Exception
            AddLog("frmTimePlanning.btAsignarFechaInicio_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the end date. SetFechaFinalCapitulo turns the chosen date into a duration
    ''' instead of storing a date.
    ''' </summary>
    Private Sub btAsignarFinalCapitulo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAsignarFinalCapitulo.Click
        Try
            fila_actual = FlexGrid.Row
            tipo_fecha = "FINAL"
            frmDate.Show()
            If dtpFinalCapitulo.Visible = True Then
                frmDate.MonthCalendar1.SetDate(dtpFinalCapitulo.Value)
                frmDate.fecha_seleccionada = dtpFinalCapitulo.Value
            End If
        Catch ex As Exception
            AddLog("frmTimePlanning.btAsignarFechaInicio_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the works start. SetFechaInicioObra does not use fila_actual: it either
    ''' shifts every row or seeds the first chapter without subchapters.
    ''' </summary>
    Private Sub btAsignarInicioObra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAsignarInicioObra.Click
        Try
            fila_actual = FlexGrid.Row
            tipo_fecha = "INICIO_OBRA"
            frmDate.Show()
            If dtpInicioObra.Visible = True Then
                frmDate.MonthCalendar1.SetDate(dtpInicioObra.Value)
                frmDate.fecha_seleccionada = dtpInicioObra.Value
            End If
        Catch ex As Exception
            AddLog("frmTimePlanning.SetFechaInicioObra: " & ex.Message)
        End Try
    End Sub

    Private Sub btEliminarDatosCapitulo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminarDatosCapitulo.Click
        Try
            Dim idx As Long
            idx = FlexGrid.GetData(FlexGrid.Row, "idx")
            Dim c As clsConcepto = pmt.Concepto(idx)
            Dim codigo As String = c.GetDataCodigo
            Dim nr As Integer

            ' Cancel leaves all data and the grid unchanged.
            If MessageBox.Show("Va a eliminar los datos del plan de tiempos para el capítulo " & codigo, "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                pmt.DelPlanTiempos(idx)
                ' LeerTiempos rebuilds every row, so the row number is saved first and reapplied
                ' afterwards.
                nr = FlexGrid.Row
                LeerTiempos()
                ' Passing through row 0 raises RowColChange twice. The first call resets
                ' id_capitulo_actual, so the second call reloads the side panel even though the
                ' row number is the same as before.
                FlexGrid.Row = 0
                FlexGrid.Row = nr
                ' Works start and end are recomputed because the deleted chapter may have set
                ' either. Both recomputations clear tiemposHTML, so VistaPreliminar rebuilds the
                ' preview.
                GetFechaInicioObra()
                SetFechaFinalObra()
                VistaPreliminar()
                FlexGrid.Focus()
            End If
        Catch ex As Exception
            AddLog("frmTimePlanning.btEliminarDatosCapitulo_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The key and mouse handlers together keep one highlighted row. Down events clear the
    ''' selection on every data row (row 0 is the header), and up events select the current row.
    ''' </summary>
    Private Sub FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyDown
        Try
            Dim row As Integer
            ' deselecciona todas las filas
            For row = 1 To FlexGrid.Rows.Count - 1
                FlexGrid.Rows(row).Selected = False
            Next
        Catch ex As Exception
            AddLog("frmTimePlanning.FlexGrid_KeyDown: " & ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyUp
        Try
            ' When a key moved the cursor, FlexGrid.Row already holds the new row at this point.
            FlexGrid.Rows(FlexGrid.Row).Selected = True
        Catch ex As Exception
            AddLog("frmTimePlanning.FlexGrid_KeyUp: " & ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseDown
        Try
            Dim row As Integer
            ' deselecciona todas las filas
            For row = 1 To FlexGrid.Rows.Count - 1
                FlexGrid.Rows(row).Selected = False
            Next
        Catch ex As Exception
            AddLog("frmTimePlanning.FlexGrid_MouseDown: " & ex.Message)
        End Try
    End Sub

    Private Sub FlexGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseUp
        Try
            Dim row As Integer
            ' deselecciona todas las filas
            For row = 1 To FlexGrid.Rows.Count - 1
                FlexGrid.Rows(row).Selected = False
            Next
            ' Column 0 is forced so the cursor stays in the first column, as RowColChange also
            ' does.
            FlexGrid.Col = 0
            FlexGrid.Rows(FlexGrid.Row).Selected = True
        Catch ex As Exception
            AddLog("frmTimePlanning.FlexGrid_MouseUp: " & ex.Message)
        End Try
    End Sub

    ' Este evento se desencadena cuando se selecciona un capítulo en el FlexGrid 
    Private Sub FlexGrid_RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlexGrid.RowColChange
        Try
            Dim codigoCapitulo As String
            Dim c As clsConcepto
            Dim durCapitulo, durCapituloTipo, durReanuCapitulo, durReanuCapituloTipo As Decimal
            Dim inicioCapitulo, reanuCapitulo As Date
            Dim idx As Long
            Dim textoCapitulo As String

            ' A row below 1 is the header. Resetting id_capitulo_actual makes the next real row
            ' count as a change.
            If FlexGrid.Row < 1 Then
                ' se está cargando el flexgrid con los datos del presupuesto de los capítulos
                id_capitulo_actual = 0
                Exit Sub
            End If
            idx = FlexGrid.GetData(FlexGrid.Row, "idx")
            ' An empty idx converts to 0 for Long, so a row without a key is ignored.
            If idx = Nothing Then Exit Sub

            FlexGrid.Col = 0
            ' The panel is not filled during Load; Load calls this handler itself once isOpening
            ' is False.
            If isOpening Then Exit Sub

            ' The panel is refilled only when the chapter changes. Staying on the same chapter
            ' only refreshes the preview highlight below.
            If idx <> id_capitulo_actual Then
                id_capitulo_actual = idx
                c = pmt.Concepto(idx)
                codigoCapitulo = c.GetDataCodigo
                textoCapitulo = c.GetDataTextoCorto
                ' readingFechas blocks tbDuracion_TextChanged while durations are written into the
                ' boxes. Without it, loading a chapter would store its own values back, converted
                ' and rounded.
                readingFechas = True

                ' A chapter that holds subchapters gets no dates in this panel. Every group is
                ' disabled and emptied, and the handler leaves before the preview refresh.
                If c.contieneSubcapitulos Then
                    gbInicioCapitulo.Enabled = False
                    dtpInicioCapitulo.Visible = False
                    tbInicioCapitulo.Visible = False
                    btAsignarInicioCapitulo.Text = "Asignar"
                    btAsignarInicioCapitulo.Left = 19
                    tbDuracionInicioCapitulo.Text = ""

                    gbReanudacionCapitulo.Enabled = False
                    dtpReanudacionCapitulo.Visible = False
                    tbReanudacionCapitulo.Visible = False
                    btAsignarReanudacionCapitulo.Text = "Asignar"
                    btAsignarReanudacionCapitulo.Left = 19
                    tbDuracionReanudacionCapitulo.Text = ""

                    gbFinalizacionCapitulo.Enabled = False
                    dtpFinalCapitulo.Visible = False
                    tbFinalCapitulo.Visible = False
                    btAsignarFinalCapitulo.Text = "Asignar"
                    btAsignarFinalCapitulo.Top = 18

                    readingFechas = False
                    Exit Sub
                Else
                    gbInicioCapitulo.Enabled = True
                End If

                inicioCapitulo = pmt.GetPlanTiemposDate(idx, "fecha_inicio")
                ' si tiene fecha de inicio
                If inicioCapitulo = Nothing Then
                    dtpInicioCapitulo.Visible = False
                    tbInicioCapitulo.Visible = False
                    btAsignarInicioCapitulo.Text = "Asignar"
                    btAsignarInicioCapitulo.Left = 19
                    gbReanudacionCapitulo.Enabled = False
                    dtpReanudacionCapitulo.Visible = False
                    tbReanudacionCapitulo.Visible = False
                    btAsignarReanudacionCapitulo.Text = "Asignar"
                    btAsignarReanudacionCapitulo.Left = 19
                    gbFinalizacionCapitulo.Enabled = False
                    dtpFinalCapitulo.Visible = False
                    tbFinalCapitulo.Visible = False
                    btAsignarFinalCapitulo.Text = "Asignar"
                    btAsignarFinalCapitulo.Top = 18
                Else
                    dtpInicioCapitulo.Visible = True
                    tbInicioCapitulo.Visible = True
                    dtpInicioCapitulo.Value = inicioCapitulo
                    tbInicioCapitulo.Text = DateToString(dtpInicioCapitulo.Value)
                    btAsignarInicioCapitulo.Text = "Modificar"
                    btAsignarInicioCapitulo.Left = 107
                    gbReanudacionCapitulo.Enabled = True
                    gbFinalizacionCapitulo.Enabled = True
                End If

                ' Duracion total de fase de inicio
                durCapitulo = pmt.GetPlanTiemposDecimal(idx, "duracion_inicio")
                If rbMeses.Checked Then
                    ' Stored working days are divided by the unit factor, as in FactorUnidad. For
                    ' example, 43.45 working days shows as 2.00 in months, and 10 shows as 2 in
                    ' weeks.
                    durCapituloTipo = RoundDec(durCapitulo / 21.7261904761905D, 2)
                ElseIf rbSemanas.Checked Then
                    durCapituloTipo = RoundDec(durCapitulo / 5, 2)
                Else
                    durCapituloTipo = RoundDec(durCapitulo, 2)
                End If
                ' A zero duration shows as an empty box rather than "0".
                If durCapituloTipo = 0 Then
                    tbDuracionInicioCapitulo.Text = ""
                Else
                    tbDuracionInicioCapitulo.Text = durCapituloTipo.ToString
                End If
                ' end Duracion total de fase de inicio

                ' Fecha de reanudación 
                reanuCapitulo = pmt.GetPlanTiemposDate(idx, "fecha_reanudacion")
                If reanuCapitulo = Nothing Then
                    dtpReanudacionCapitulo.Visible = False
                    tbReanudacionCapitulo.Visible = False
                    btAsignarReanudacionCapitulo.Text = "Asignar"
                    btAsignarReanudacionCapitulo.Left = 19
                Else
                    dtpReanudacionCapitulo.Visible = True
                    tbReanudacionCapitulo.Visible = True
                    dtpReanudacionCapitulo.Value = reanuCapitulo
                    tbReanudacionCapitulo.Text = DateToString(dtpReanudacionCapitulo.Value)
                    btAsignarReanudacionCapitulo.Text = "Modificar"
                    btAsignarReanudacionCapitulo.Left = 107
                End If
                ' end Fecha de reanudación

                ' Duracion total de fase de reanudación
                durReanuCapitulo = pmt.GetPlanTiemposDecimal(idx, "duracion_reanudacion")
                If rbMeses.Checked Then
                    durReanuCapituloTipo = RoundDec(durReanuCapitulo / 21.7261904761905D, 2)
                ElseIf rbSemanas.Checked Then
                    durReanuCapituloTipo = RoundDec(durReanuCapitulo / 5, 2)
                Else
                    durReanuCapituloTipo = RoundDec(durReanuCapitulo, 2)
                End If
                ' As for the start phase, a zero resumption duration leaves the box empty.
                If durReanuCapituloTipo = 0 Then
                    tbDuracionReanudacionCapitulo.Text = ""
                Else
                    tbDuracionReanudacionCapitulo.Text = durReanuCapituloTipo.ToString
                End If
                ' end Duracion total de fase de reanudación

                If inicioCapitulo <> Nothing Then
                    GetFechaFinalCapitulo()
                End If

                readingFechas = False

                ' Pongo el código en el title del capítulo
                gbCapitulo.Text = "Capítulo " & codigoCapitulo & " (" & textoCapitulo & ")"

                ' label del botón Usar fecha inicio obra o final anterior
                If FlexGrid.Row = 1 Then
                    btFechaFinalAnterior.Text = "          Usar fecha       inicio obra     "
                Else
                    btFechaFinalAnterior.Text = "          Usar fecha            final anterior   "
                End If
            End If

            ' Redraws the preview from the cached rows so the highlight follows the current row.
            RecargarVistaPreliminar()

        Catch ex As Exception
            AddLog("frmTimePlanning.FlexGrid_RowColChange: " & ex.Message)
        End Try
    End Sub

    Private Sub btHitos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHitos.Click
        frmHitos.Show()
    End Sub

    Private Sub btConfigEstim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigEstim.Click
        gbConfigEstim.Visible = True
    End Sub

    Private Sub tsbCerrarConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCerrarConfig.Click
        gbConfigEstim.Visible = False
    End Sub

    Private Sub rbUtilizarDescomposiciones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUtilizarDescomposiciones.Click
        If isOpening Then Exit Sub

        pmt.UpdateOtrosDatos("estimacionTiempos", "Por descomposiciones")
        cbRelacionTipo.Enabled = False

        RecalcularTiemposEstimados()
    End Sub

    Private Sub rbUtilizarRelacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUtilizarRelacion.Click
        If isOpening Then Exit Sub

        pmt.UpdateOtrosDatos("estimacionTiempos", cbRelacionTipo.Text)
        cbRelacionTipo.Enabled = True

        RecalcularTiemposEstimados()
    End Sub

    Private Sub cbRelacionTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRelacionTipo.SelectedIndexChanged
        Select Case cbRelacionTipo.Text
            Case "Obra de reforma"
                tbRelacion.Text = "14000"
            Case "Vivienda unifamiliar"
                tbRelacion.Text = "17000"
            Case "Unifamiliares adosadas/pareadas"
                tbRelacion.Text = "40000"
            Case "Bloque de viviendas"
                tbRelacion.Text = "90000"
            Case "Bloque de viviendas grande (o edificio singular)"
                tbRelacion.Text = "300000"
        End Select

        pmt.UpdateOtrosDatos("estimacionTiempos", cbRelacionTipo.Text)
        RecalcularTiemposEstimados()
    End Sub

    Private Sub rbReal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReal.Click
        If isOpening Then Exit Sub

        tipo_listado = "REAL"

        RecalcularTiemposEstimados()
    End Sub

    Private Sub rbTipo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTipo.Click
        If isOpening Then Exit Sub

        tipo_listado = "TIPO"

        RecalcularTiemposEstimados()
    End Sub

    ''' <summary>
    ''' The works start is the earliest fecha_inicio among the children of root concept 0. For a
    ''' child that contains subchapters, its own direct children are checked instead of the child
    ''' itself. The result goes to OtrosDatos fechaInicioObra, or "" when no date was found.
    ''' </summary>
    Private Sub GetFechaInicioObra()
        Try
            Dim c, cHijo As clsConcepto
            Dim cDesc, cDescHijo As clsDescomposicion
            Dim fch, fchIni As Date
            Dim idh, idNieto As Long
            Dim i, idc As Integer

            fchIni = Nothing
            c = pmt.Concepto(0)
            cDesc = c.Descomposicion
            For i = 0 To cDesc.numeroHijos - 1
                idh = cDesc.data_view(i)("hijo")
                cHijo = pmt.Concepto(idh)
                If cHijo.contieneSubcapitulos Then
                    cDescHijo = cHijo.Descomposicion
                    For idc = 0 To cDescHijo.numeroHijos - 1
                        idNieto = cDescHijo.data_view(idc)("hijo")
                        fch = pmt.GetPlanTiemposDate(idNieto, "fecha_inicio")
                        If fch <> Nothing Then
                            ' The first date found seeds the minimum; later dates replace it only
                            ' when they are earlier.
                            If fchIni = Nothing Then
                                fchIni = fch
                            ElseIf fch < fchIni Then
                                fchIni = fch
                            End If
                        End If
                    Next
                Else
                    fch = pmt.GetPlanTiemposDate(idh, "fecha_inicio")
                    If fch <> Nothing Then
                        If fchIni = Nothing Then
                            fchIni = fch
                        ElseIf fch < fchIni Then
                            fchIni = fch
                        End If
                    End If
                End If
            Next

            If fchIni = Nothing Then
                dtpInicioObra.Visible = False
                tbInicioObra.Visible = False
                ' Clearing the stored start makes SetFechaInicioObra treat the next chosen works
                ' start as a first one.
                pmt.UpdateOtrosDatos("fechaInicioObra", "")
                tbDuracionTotal.Text = ""
            Else
                dtpInicioObra.Visible = True
                tbInicioObra.Visible = True
                dtpInicioObra.Value = fchIni
                tbInicioObra.Text = DateToString(fchIni)
                pmt.UpdateOtrosDatos("fechaInicioObra", tbInicioObra.Text)
            End If

            ' The cached preview is dropped because the works start is the left edge of its bars.
            tiemposHTML = Nothing
        Catch ex As Exception
            AddLog("frmTimePlanning.SetFechaInicioObra: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Working days per unit shown: stored durations are working days (5 a week, 21.726 a month).
    ''' </summary>
    Private Function FactorUnidad() As Decimal
        ' Example: 10 working days show as 10 in days, 2 in weeks and about 0.46 in months.
        If rbMeses.Checked Then Return 21.7261904761905D
        If rbSemanas.Checked Then Return 5
        Return 1
    End Function

    ''' <summary>End of a chapter from the stored data, as GetFechaFinalCapitulo shows it.</summary>
    Private Function FechaFinalCapitulo(ByVal idx As Long) As Date
        ' Returns Nothing when neither date is set. When a resumption date exists, its own
        ' duration is used even if it is zero, and the end then equals that date.
        Dim fch As Date = pmt.GetPlanTiemposDate(idx, "fecha_reanudacion")
        Dim dur As Decimal = pmt.GetPlanTiemposDecimal(idx, "duracion_reanudacion")
        If fch = Nothing Then
            fch = pmt.GetPlanTiemposDate(idx, "fecha_inicio")
            dur = pmt.GetPlanTiemposDecimal(idx, "duracion_inicio")
            If fch = Nothing Then Return Nothing
        End If
        Return fch.AddDays(CType((dur / 5) * 7, Double))
    End Function

    Private Sub frmTimePlanning_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The form opens as an MDI child inside frmMain.
            Me.MdiParent = frmMain
            cbRelacionTipo.Items.AddRange(New Object() {"Obra de reforma", "Vivienda unifamiliar", "Unifamiliares adosadas/pareadas", "Bloque de viviendas", "Bloque de viviendas grande (o edificio singular)"})
            Dim estimacion As String = pmt.GetOtrosDatos("estimacionTiempos", "")
            ' An empty or breakdown setting selects breakdown mode and locks the type list. Any
            ' other stored text is taken as the building type.
            If estimacion = "" Or estimacion = "Por descomposiciones" Then
                rbUtilizarDescomposiciones.Checked = True
                cbRelacionTipo.Enabled = False
            Else
                cbRelacionTipo.Text = estimacion
            End If
            ' Any value other than "TIPO" is normalised to "REAL", so the two radio buttons match
            ' tipo_listado.
            If tipo_listado <> "TIPO" Then tipo_listado = "REAL"
            rbReal.Checked = (tipo_listado = "REAL")
            rbTipo.Checked = Not rbReal.Checked
            rbSemanas.Checked = True

            ' Order matters: rows must exist before per-row estimates are computed, and the works
            ' start must be known before the end and total duration.
            LeerTiempos()
            RecalcularTiemposEstimados()
            GetFechaInicioObra()
            SetFechaFinalObra()
            If FlexGrid.Rows.Count > 1 Then FlexGrid.Row = 1
        Catch ex As Exception
            AddLog("frmTimePlanning.Load: " & ex.Message)
        End Try
        ' This sits after the Try, so the flag clears even if loading failed. The explicit
        ' RowColChange call then fills the panel it skipped while isOpening was True.
        isOpening = False
        FlexGrid_RowColChange(FlexGrid, EventArgs.Empty)
    End Sub

    Private Sub frmTimePlanning_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Helper dialogs close together with this form; PlanTiempos is then passed to
            ' pmt.UpdateDataSet.
            If isOpen("frmHitos") Then frmHitos.Close()
            If isOpen("frmDate") Then frmDate.Close()
            pmt.UpdateDataSet("PlanTiempos")
        Catch ex As Exception
            AddLog("frmTimePlanning.FormClosing: " & ex.Message)
        End Try
    End Sub

    Private Sub btSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSalir.Click
        Me.Close()
    End Sub

    ''' <summary>One row per chapter of the budget tree, subchapters under their chapter.</summary>
    Private Sub LeerTiempos()
        Try
            ' Only the header row is kept. LeerCapitulosTiempos appends chapters depth first from
            ' root concept 0, so each subchapter row follows its parent, indented three more
            ' spaces per level.
            FlexGrid.Rows.Count = 1
            LeerCapitulosTiempos(0, "")
            For f As Integer = 1 To FlexGrid.Rows.Count - 1
                MostrarTiempoEstimado(f)
            Next
            ' The row set has changed, so the cached preview no longer matches it.
            tiemposHTML = Nothing
        Catch ex As Exception
            AddLog("frmTimePlanning.LeerTiempos: " & ex.Message)
        End Try
    End Sub

    Private Sub LeerCapitulosTiempos(ByVal id_padre As Long, ByVal sangria As String)
        Dim descomposicion As clsDescomposicion = pmt.Concepto(id_padre).Descomposicion
        For i As Integer = 0 To descomposicion.numeroHijos - 1
            Dim hijo_id As Long = CLng(descomposicion.data_view.Item(i).Item("hijo"))
            Dim c As clsConcepto = pmt.Concepto(hijo_id)
            Dim f As Integer = FlexGrid.Rows.Count
            FlexGrid.Rows.Count = f + 1
            FlexGrid.SetData(f, "idx", hijo_id)
            FlexGrid.SetData(f, "codigo", c.GetDataCodigo)
            FlexGrid.SetData(f, "textocorto", sangria & c.GetDataTextoCorto)
            If c.contieneSubcapitulos Then LeerCapitulosTiempos(hijo_id, sangria & "   ")
        Next
    End Sub

    Private Sub MostrarTiempoEstimado(ByVal fila As Integer)
        ' tipo_listado picks which estimate column is shown. The stored working days are divided
        ' by FactorUnidad, so the column uses the current unit.
        Dim campo As String = If(tipo_listado = "TIPO", "duracionP_tipo", "duracionP_real")
        FlexGrid.SetData(fila, "tiempoNORNEDOR", RoundDec(pmt.GetPlanTiemposDecimal(FlexGrid.GetData(fila, "idx"), campo) / FactorUnidad(), 2))
    End Sub

    ''' <summary>
    ''' Estimates every chapter for both the real and the type budget (clsConcepto.EstimarDuracionCapitulo,
    ''' in days) and keeps them in PlanTiempos duracionP_real / duracionP_tipo.
    ''' </summary>
    Private Sub RecalcularTiemposEstimados()
        ' The two estimate calls are identical except for the tipo_listado value in effect during
        ' each one. The field is switched around each call, restored after the loop, and restored
        ' again after the Try so a failure leaves it as found.
        Dim tipo_actual As String = tipo_listado
        Try
            frmMain.Cursor = Cursors.WaitCursor
            For f As Integer = 1 To FlexGrid.Rows.Count - 1
                Dim idx As Long = FlexGrid.GetData(f, "idx")
                tipo_listado = "REAL"
                pmt.SetPlanTiempos(idx, "duracionP_real", RoundDec(pmt.Concepto(idx).EstimarDuracionCapitulo, 2))
                tipo_listado = "TIPO"
                pmt.SetPlanTiempos(idx, "duracionP_tipo", RoundDec(pmt.Concepto(idx).EstimarDuracionCapitulo, 2))
                tipo_listado = tipo_actual
                ' Shows the new value for whichever list type was active before the loop.
                MostrarTiempoEstimado(f)
            Next
            tiemposHTML = Nothing
        Catch ex As Exception
            AddLog("frmTimePlanning.RecalcularTiemposEstimados: " & ex.Message)
        End Try
        tipo_listado = tipo_actual
        frmMain.Cursor = Cursors.Default
    End Sub

    Private Sub rbUnidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDias.Click, rbSemanas.Click, rbMeses.Click
        If isOpening Then Exit Sub
        ' Relabels the unit captions and redisplays all estimates. Resetting id_capitulo_actual
        ' makes RowColChange reload the panel durations in the new unit.
        Dim unidad As String = If(rbDias.Checked, "días", If(rbSemanas.Checked, "semanas", "meses"))
        lbUnidadInicio.Text = unidad
        lbUnidadReanudacion.Text = unidad
        lbUnidadTiempo.Text = "(en " & unidad & ")"
        For f As Integer = 1 To FlexGrid.Rows.Count - 1
            MostrarTiempoEstimado(f)
        Next
        id_capitulo_actual = 0
        FlexGrid_RowColChange(FlexGrid, EventArgs.Empty)
    End Sub

    Private Sub tbDuracion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDuracionInicioCapitulo.Enter, tbDuracionReanudacionCapitulo.Enter
        ' Selecting all the text lets a typed value replace the old one.
        CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub tbDuracion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDuracionInicioCapitulo.KeyPress, tbDuracionReanudacionCapitulo.KeyPress
        ' Both '.' and ',' turn into simbolo_decimal; only digits and editing keys pass otherwise.
        If e.KeyChar = "." Or e.KeyChar = "," Then
            If CType(sender, TextBox).Text.Contains(simbolo_decimal) Then
                e.Handled = True
            Else
                e.KeyChar = CChar(simbolo_decimal)
            End If
        ElseIf Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>Stores the typed duration, in working days, for the current chapter.</summary>
    Private Sub tbDuracion_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDuracionInicioCapitulo.TextChanged, tbDuracionReanudacionCapitulo.TextChanged
        Try
            ' Ignored while the form fills the boxes itself (readingFechas), during Load, or on
            ' the header row.
            If isOpening Or readingFechas Or FlexGrid.Row < 1 Then Exit Sub
            Dim campo As String = If(sender Is tbDuracionInicioCapitulo, "duracion_inicio", "duracion_reanudacion")
            ' The typed value is in the display unit and is stored as working days: 2 typed in
            ' weeks stores 10. The chapter end, works end and preview then follow.
            pmt.SetPlanTiempos(FlexGrid.GetData(FlexGrid.Row, "idx"), campo, RoundDec(TDec(CType(sender, TextBox).Text) * FactorUnidad(), 2))
            GetFechaFinalCapitulo()
            SetFechaFinalObra()
            VistaPreliminar()
        Catch ex As Exception
            AddLog("frmTimePlanning.tbDuracion_TextChanged: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Start the chapter on the works start (first row) or where the chapter above ends.</summary>
    Private Sub btFechaFinalAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFechaFinalAnterior.Click
        Try
            Dim fch As Date = Nothing
            ' Row 1 takes the works start. Other rows walk upward to the nearest chapter that has
            ' an end, skipping chapters with no dates.
            If FlexGrid.Row = 1 Then
                If dtpInicioObra.Visible Then fch = dtpInicioObra.Value
            Else
                For f As Integer = FlexGrid.Row - 1 To 1 Step -1
                    fch = FechaFinalCapitulo(FlexGrid.GetData(f, "idx"))
                    If fch <> Nothing Then Exit For
                Next
            End If
            ' If no date was found, the chapter is left untouched.
            If fch = Nothing Then Exit Sub
            fila_actual = FlexGrid.Row
            fecha_seleccionada = fch
            dtpInicioCapitulo.Value = fch
            tbInicioCapitulo.Text = DateToString(fch)
            dtpInicioCapitulo.Visible = True
            tbInicioCapitulo.Visible = True
            btAsignarInicioCapitulo.Text = "Modificar"
            btAsignarInicioCapitulo.Left = 107
            ' False keeps the dates of later chapters unchanged.
            SetFechaInicioCapitulo(False)
        Catch ex As Exception
            AddLog("frmTimePlanning.btFechaFinalAnterior_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Moves both dates of every chapter from row desde on by dias days.</summary>
    Private Sub DesplazarFechas(ByVal desde As Integer, ByVal dias As Integer)
        ' Rows from desde to the last row move, including chapters that contain subchapters. A
        ' negative dias moves dates earlier, and unset dates stay unset.
        For f As Integer = desde To FlexGrid.Rows.Count - 1
            Dim idx As Long = FlexGrid.GetData(f, "idx")
            For Each campo As String In New String() {"fecha_inicio", "fecha_reanudacion"}
                Dim fch As Date = pmt.GetPlanTiemposDate(idx, campo)
                If fch <> Nothing Then pmt.SetPlanTiempos(idx, campo, DateToString(fch.AddDays(dias)))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Stores fecha_seleccionada as the start of the chapter at fila_actual; modificar_posteriores
    ''' moves its resumption and the later chapters by the same number of days.
    ''' </summary>
    Public Sub SetFechaInicioCapitulo(ByVal modificar_posteriores As Boolean)
        Try
            ' The old start is read before it is overwritten, so the shift is the difference:
            ' moving the start 3 days later gives dias 3, applied to this chapter's resumption and
            ' to every row below.
            Dim idx As Long = FlexGrid.GetData(fila_actual, "idx")
            Dim anterior As Date = pmt.GetPlanTiemposDate(idx, "fecha_inicio")
            pmt.SetPlanTiempos(idx, "fecha_inicio", DateToString(fecha_seleccionada))
            ' A chapter with no previous start has nothing to shift from, so only its start is
            ' stored.
            If modificar_posteriores And anterior <> Nothing Then
                Dim dias As Integer = fecha_seleccionada.Date.Subtract(anterior.Date).Days
                Dim reanudacion As Date = pmt.GetPlanTiemposDate(idx, "fecha_reanudacion")
                If reanudacion <> Nothing Then pmt.SetPlanTiempos(idx, "fecha_reanudacion", DateToString(reanudacion.AddDays(dias)))
                DesplazarFechas(fila_actual + 1, dias)
            End If
            ' A start now exists, so the resumption and end groups become editable.
            gbReanudacionCapitulo.Enabled = True
            gbFinalizacionCapitulo.Enabled = True
            GetFechaFinalCapitulo()
            GetFechaInicioObra()
            SetFechaFinalObra()
            VistaPreliminar()
        Catch ex As Exception
            AddLog("frmTimePlanning.SetFechaInicioCapitulo: " & ex.Message)
        End Try
    End Sub

    Public Sub SetFechaReanudacionCapitulo()
        Try
            Dim idx As Long = FlexGrid.GetData(fila_actual, "idx")
            ' Same shift rule as for the start: the distance from the old resumption to the new
            ' one moves every later row, while this chapter's start stays where it is.
            Dim anterior As Date = pmt.GetPlanTiemposDate(idx, "fecha_reanudacion")
            pmt.SetPlanTiempos(idx, "fecha_reanudacion", DateToString(fecha_seleccionada))
            If frmDate.cbModificarPosteriores.Checked And anterior <> Nothing Then
                DesplazarFechas(fila_actual + 1, fecha_seleccionada.Date.Subtract(anterior.Date).Days)
            End If
            GetFechaFinalCapitulo()
            SetFechaFinalObra()
            VistaPreliminar()
        Catch ex As Exception
            AddLog("frmTimePlanning.SetFechaReanudacionCapitulo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The chosen end date becomes the duration (working days) of the chapter's last phase.
    ''' </summary>
    Public Sub SetFechaFinalCapitulo()
        Try
            Dim idx As Long = FlexGrid.GetData(fila_actual, "idx")
            ' The end belongs to the last phase, which is the resumption when set and the start
            ' otherwise. With neither date set, nothing is stored.
            Dim tb As TextBox = tbDuracionReanudacionCapitulo
            Dim fch As Date = pmt.GetPlanTiemposDate(idx, "fecha_reanudacion")
            If fch = Nothing Then
                tb = tbDuracionInicioCapitulo
                fch = pmt.GetPlanTiemposDate(idx, "fecha_inicio")
                If fch = Nothing Then Exit Sub
            End If
            ' Turns calendar days back into working days, the inverse of days / 5 * 7: an end 14
            ' days after the phase date stores 10.00, shown as 2 in weeks.
            Dim dias As Decimal = RoundDec(CDec(fecha_seleccionada.Date.Subtract(fch.Date).TotalDays) * 5 / 7, 2)
            pmt.SetPlanTiempos(idx, If(tb Is tbDuracionInicioCapitulo, "duracion_inicio", "duracion_reanudacion"), dias)
            ' The guard stops tbDuracion_TextChanged from storing the rounded display value over
            ' the duration just saved.
            readingFechas = True
            tb.Text = RoundDec(dias / FactorUnidad(), 2).ToString
            readingFechas = False
            SetFechaFinalObra()
            VistaPreliminar()
        Catch ex As Exception
            ' The flag is also reset on failure, so later typed durations are still stored.
            readingFechas = False
            AddLog("frmTimePlanning.SetFechaFinalCapitulo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A new works start moves every chapter by the same number of days; the first time, it
    ''' becomes the start of the first chapter without subchapters.
    ''' </summary>
    Public Sub SetFechaInicioObra()
        Try
            ' The stored previous start string is parsed with CDate. Its distance to the new start
            ' moves every row.
            Dim anterior As String = pmt.GetOtrosDatos("fechaInicioObra", "")
            If anterior <> "" Then
                DesplazarFechas(1, fecha_seleccionada.Date.Subtract(CDate(anterior).Date).Days)
            Else
                ' On the first use, only the first row without subchapters gets the start; the
                ' other chapters keep whatever dates they have.
                For f As Integer = 1 To FlexGrid.Rows.Count - 1
                    Dim idx As Long = FlexGrid.GetData(f, "idx")
                    If Not pmt.Concepto(idx).contieneSubcapitulos Then
                        pmt.SetPlanTiempos(idx, "fecha_inicio", DateToString(fecha_seleccionada))
                        Exit For
                    End If
                Next
            End If
            GetFechaInicioObra()
            SetFechaFinalObra()
            ' The reset forces a full panel reload for the current row, whose dates may have
            ' moved.
            id_capitulo_actual = 0
            FlexGrid_RowColChange(FlexGrid, EventArgs.Empty)
            VistaPreliminar()
        Catch ex As Exception
            AddLog("frmTimePlanning.SetFechaInicioObra: " & ex.Message)
        End Try
    End Sub

    ''' <summary>The works end is the latest chapter end; it is kept in OtrosDatos fechaFinObra.</summary>
    Private Sub SetFechaFinalObra()
        Try
            ' Keeps the latest end returned by FechaFinalCapitulo over all rows. Rows without
            ' dates return Nothing and are skipped.
            Dim fchFin As Date = Nothing
            For f As Integer = 1 To FlexGrid.Rows.Count - 1
                Dim fch As Date = FechaFinalCapitulo(FlexGrid.GetData(f, "idx"))
                If fch <> Nothing And (fchFin = Nothing OrElse fch > fchFin) Then fchFin = fch
            Next
            If fchFin = Nothing Then
                dtpFinalObra.Visible = False
                tbFinalObra.Visible = False
                pmt.UpdateOtrosDatos("fechaFinObra", "")
            Else
                dtpFinalObra.Visible = True
                tbFinalObra.Visible = True
                dtpFinalObra.Value = fchFin
                tbFinalObra.Text = DateToString(fchFin)
                pmt.UpdateOtrosDatos("fechaFinObra", tbFinalObra.Text)
            End If
            ' The total duration depends on the end, so it is recomputed after it.
            GetDuracionEjecucionObra()
            tiemposHTML = Nothing
        Catch ex As Exception
            AddLog("frmTimePlanning.SetFechaFinalObra: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds tiemposHTML, one table row per chapter with its phases drawn as bars between the
    ''' works start and end, when it is Nothing, and shows it.
    ''' </summary>
    Public Sub VistaPreliminar()
        Try
            If Not cbVistaPrevia.Checked Then Exit Sub
            ' The row cache is rebuilt only when a change has set tiemposHTML to Nothing.
            If tiemposHTML Is Nothing Then
                ' Without a works start, today is the left edge. total is at least 1 day, so the
                ' percentage division never divides by zero.
                Dim inicio As Date = If(dtpInicioObra.Visible, dtpInicioObra.Value.Date, Today)
                Dim total As Double = 1
                If dtpFinalObra.Visible Then total = Math.Max(1, dtpFinalObra.Value.Date.Subtract(inicio).TotalDays)
                ' The array is sized to the grid, so index f matches grid row f; entry 0 stays
                ' unused for the header.
                Dim filas(FlexGrid.Rows.Count - 1) As String
                For f As Integer = 1 To FlexGrid.Rows.Count - 1
                    Dim idx As Long = FlexGrid.GetData(f, "idx")
                    Dim barras As String = ""
                    For Each fase As String In New String() {"inicio", "reanudacion"}
                        Dim fch As Date = pmt.GetPlanTiemposDate(idx, "fecha_" & fase)
                        If fch = Nothing Then Continue For
                        ' Example: in a 100-day works span, a phase starting 20 days in with 25
                        ' working days lasts 35 calendar days, giving left 20% and width 35%.
                        ' Width is capped at the right edge, and a phase before the works start is
                        ' clamped to left 0.
                        Dim dias As Double = CDbl(pmt.GetPlanTiemposDecimal(idx, "duracion_" & fase)) / 5 * 7
                        Dim izq As Double = Math.Max(0, fch.Subtract(inicio).TotalDays) / total * 100
                        barras &= "<div style='position:absolute;top:2px;height:10px;background:#3060A0;left:" & CInt(izq) & "%;width:" & CInt(Math.Min(100 - izq, dias / total * 100)) & "%'></div>"
                    Next
                    Dim fin As Date = FechaFinalCapitulo(idx)
                    ' Code and text are HTML-encoded; the dates come from DateToString.
                    filas(f) = "<td>" & Net.WebUtility.HtmlEncode(FlexGrid.GetDataDisplay(f, "codigo")) & "</td><td>" & _
                        Net.WebUtility.HtmlEncode(FlexGrid.GetDataDisplay(f, "textocorto")) & "</td><td>" & _
                        DateToString(pmt.GetPlanTiemposDate(idx, "fecha_inicio")) & "</td><td>" & DateToString(fin) & _
                        "</td><td><div style='position:relative;height:14px'>" & barras & "</div></td>"
                Next
                tiemposHTML = filas
            End If
            RecargarVistaPreliminar()
        Catch ex As Exception
            AddLog("frmTimePlanning.VistaPreliminar: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Shows tiemposHTML with the current chapter marked.</summary>
    Private Sub RecargarVistaPreliminar()
        Try
            If Not cbVistaPrevia.Checked Then Exit Sub
            ' VistaPreliminar builds the cache and then calls back here to show it.
            If tiemposHTML Is Nothing Then
                VistaPreliminar()
                Exit Sub
            End If
            Dim html As New System.Text.StringBuilder("<html><body style='font-family:Tahoma;font-size:8pt;margin:2px'><table width='100%' cellspacing='0'>")
            ' The bar column header shows the works span from the start and end text boxes.
            html.Append("<tr><th>Código</th><th>Capítulo</th><th>Inicio</th><th>Final</th><th width='50%'>" & tbInicioObra.Text & " - " & tbFinalObra.Text & "</th></tr>")
            For f As Integer = 1 To tiemposHTML.Length - 1
                ' Cached rows are indexed like grid rows, so the current grid row gets the
                ' highlight.
                html.Append(If(f = FlexGrid.Row, "<tr style='background:#FFFFC0'>", "<tr>") & tiemposHTML(f) & "</tr>")
            Next
            html.Append("</table></body></html>")
            ' Setting DocumentText replaces the whole page on each call.
            WebBrowser1.DocumentText = html.ToString
        Catch ex As Exception
            AddLog("frmTimePlanning.RecargarVistaPreliminar: " & ex.Message)
        End Try
    End Sub

    Private Sub cbVistaPrevia_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVistaPrevia.CheckedChanged
        ' Unchecking clears the page, and VistaPreliminar then returns at once. Checking builds
        ' the preview and shows it.
        If Not cbVistaPrevia.Checked Then WebBrowser1.DocumentText = ""
        VistaPreliminar()
    End Sub

    Private Sub btMaximizarVistaPrevia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMaximizarVistaPrevia.Click
        ' Enlarges the preview over the whole client area; the restore button puts back its fixed
        ' layout bounds.
        WebBrowser1.SetBounds(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
        WebBrowser1.BringToFront()
        btMaximizarVistaPrevia.Visible = False
        btRestaurarVistaPrevia.Visible = True
        btRestaurarVistaPrevia.BringToFront()
    End Sub

    Private Sub btRestaurarVistaPrevia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRestaurarVistaPrevia.Click
        WebBrowser1.SetBounds(12, 407, 832, 122)
        btRestaurarVistaPrevia.Visible = False
        btMaximizarVistaPrevia.Visible = True
        btMaximizarVistaPrevia.BringToFront()
    End Sub


End Class
