Imports C1.Win.C1FlexGrid

Partial Public Class frmTimePlanning
    Inherits System.Windows.Forms.Form

    Private Sub GetFechaFinalCapitulo()
        Try
            Dim idx As Long
            Dim fch_reanu As Date
            Dim dur_inicio As Decimal
            idx = FlexGrid.GetData(FlexGrid.Row, "idx")
            ' si tiene fecha_reanudacion
            fch_reanu = pmt.GetPlanTiemposDate(idx, "fecha_reanudacion")
            ' A Date compared with Nothing tests against the default Date value, so the default
            ' means no date is stored. The resume phase takes priority, and its date pairs with
            ' duracion_reanudacion while the start date pairs with duracion_inicio.
            If fch_reanu = Nothing Then
                ' si no, coge fecha_inicio
                fch_reanu = pmt.GetPlanTiemposDate(idx, "fecha_inicio")
                If fch_reanu = Nothing Then
                    ' The button moves up to where the picker would be when there is no date to
                    ' show, and moves back down when there is.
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
            ' Durations are stored in working days and turned into calendar days at five working
            ' days per seven calendar days, counted from the resume date if there is one,
            ' otherwise from the start date. For example, 10 working days from a Monday gives 14
            ' calendar days, so the end falls on the Monday two weeks later.
            Dim fch_final As Date = CType(fch_reanu.AddDays(CType((dur_inicio / 5) * 7, Double)), Date)
            ' Raised while the picker and text are filled from stored data.
            readingFechas = True
            dtpFinalCapitulo.Value = fch_final
            tbFinalCapitulo.Text = DateToString(dtpFinalCapitulo.Value)
            readingFechas = False
        Catch ex As Exception
            AddLog("frmTimePlanning.GetFechaFinalCapitulo: " & ex.Message)
        End Try
    End Sub


    Private Sub GetDuracionEjecucionObra()
        Try
            ' The total duration is only recalculated while a works end date is shown; otherwise
            ' the field keeps its value.
            If dtpFinalObra.Visible = True Then
                Dim fch_inicio, fch_final As Date
                Dim dur As Decimal
                fch_inicio = dtpInicioObra.Value
                fch_final = dtpFinalObra.Value
                ' Works duration is shown in months of 30 calendar days, rounded to 2 decimals.
                ' For example, 45 days gives 1.5.
                dur = RoundDec(CDec(fch_final.Subtract(fch_inicio).TotalDays) / 30, 2)
                tbDuracionTotal.Text = dur.ToString
            End If
        Catch ex As Exception
            AddLog("frmTimePlanning.GetDuracionEjecucionObra: " & ex.Message)
        End Try
    End Sub

    Private Sub btImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImprimir.Click
        ' The start-date picker is only visible after GetFechaInicioObra has found at least one
        ' chapter start, so the report always has a works start.
        If dtpInicioObra.Visible = False Then
            MessageBox.Show("Rellene la fecha de inicio de la obra para continuar", _
                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Por si se hubiera modificado el fichero proyecto.ini del presupuesto
        If dtpFinalObra.Visible = False Then
            Dim fch As String = pmt.GetOtrosDatos("fechaInicioObra", "")
            pmt.UpdateOtrosDatos("fechaFinObra", fch)
        End If

        ' The report form is opened before this form closes.
        frmReportPT.Show()
        Me.Close()
    End Sub

    Private Sub btIgualNORNEDOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btIgualNORNEDOR.Click
        ' Copies the grid's formatted text, not the raw cell value.
        tbDuracionInicioCapitulo.Text = FlexGrid.GetDataDisplay(FlexGrid.Row, "tiempoNORNEDOR")
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        Dim mensaje As String
        Dim tipo_act As String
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
        ' Shown at a fixed position on the form and hidden again on MouseLeave.
        ToolTip1.Show(mensaje, Me, 60, 130)
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        ToolTip1.Hide(Me)
    End Sub

    Private Sub btAsignarInicioCapitulo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAsignarInicioCapitulo.Click
        Try
            ' fila_actual and tipo_fecha are set before frmDate opens so they identify the row and
            ' the date being assigned. The calendar is preset only when this date is already
            ' shown; otherwise it keeps its own value.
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

            If MessageBox.Show("Va a eliminar los datos del plan de tiempos para el capítulo " & codigo, "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                pmt.DelPlanTiempos(idx)
                ' Setting Row to 0 runs RowColChange with Row < 1, which resets id_capitulo_actual
                ' to 0. Setting it back to nr then no longer matches the current chapter, so the
                ' panel reloads from the data that was just deleted.
                nr = FlexGrid.Row
                LeerTiempos()
                FlexGrid.Row = 0
                FlexGrid.Row = nr
                ' Deleting may remove the earliest chapter start, so the works start is recomputed
                ' before the works end and the preview.
                GetFechaInicioObra()
                SetFechaFinalObra()
                VistaPreliminar()
                FlexGrid.Focus()
            End If
        Catch ex As Exception
            AddLog("frmTimePlanning.btEliminarDatosCapitulo_Click: " & ex.Message)
        End Try
    End Sub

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
            ' Only the current row stays selected, with the cursor on the first column.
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

            ' Row 0 is the header row. Resetting the current chapter to 0 means the next real row
            ' always reloads the panel.
            If FlexGrid.Row < 1 Then
                ' se está cargando el flexgrid con los datos del presupuesto de los capítulos
                id_capitulo_actual = 0
                Exit Sub
            End If
            idx = FlexGrid.GetData(FlexGrid.Row, "idx")
            ' Rows whose idx reads as 0 carry no chapter and are ignored.
            If idx = Nothing Then Exit Sub

            FlexGrid.Col = 0
            ' While the form is opening, the column is still forced to 0, but nothing is loaded.
            If isOpening Then Exit Sub

            ' The panel reloads only when the chapter changes. Moving between columns of the same
            ' row skips the reload, but the preview below still refreshes.
            If idx <> id_capitulo_actual Then
                id_capitulo_actual = idx
                c = pmt.Concepto(idx)
                codigoCapitulo = c.GetDataCodigo
                textoCapitulo = c.GetDataTextoCorto
                readingFechas = True

                ' Chapters with subchapters take no dates of their own. All three phases are
                ' disabled and cleared, and readingFechas is lowered before the early exit.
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
                    btAsignarFinalCapitulo.Top = 46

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
                    dtpInicioCapitulo.Value = CType(inicioCapitulo, Date)
                    tbInicioCapitulo.Text = DateToString(dtpInicioCapitulo.Value)
                    btAsignarInicioCapitulo.Text = "Modificar"
                    btAsignarInicioCapitulo.Left = 107
                    gbReanudacionCapitulo.Enabled = True
                    gbFinalizacionCapitulo.Enabled = True
                End If

                ' Duracion total de fase de inicio
                durCapitulo = pmt.GetPlanTiemposDecimal(idx, "duracion_inicio")
                If rbMeses.Checked Then
                    ' Stored durations are in working days and are only converted here for
                    ' display. Weeks divide by 5, so 10 days shows as 2. Months divide by this
                    ' constant, so 43.45 days shows as 2.00.
                    durCapituloTipo = RoundDec(durCapitulo / 21.7261904761905D, 2)
                ElseIf rbSemanas.Checked Then
                    durCapituloTipo = RoundDec(durCapitulo / 5, 2)
                Else
                    durCapituloTipo = RoundDec(durCapitulo, 2)
                End If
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
                    dtpReanudacionCapitulo.Value = CType(reanuCapitulo, Date)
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

    Private Sub tsbCerrarConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        gbConfigEstim.Visible = False
    End Sub

    Private Sub rbUtilizarDescomposiciones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUtilizarDescomposiciones.Click
        ' Guards against the radio buttons being set during loading, which would otherwise save
        ' settings and recalculate.
        If isOpening Then Exit Sub

        pmt.UpdateOtrosDatos("estimacionTiempos", "Por descomposiciones")
        cbRelacionTipo.Enabled = False

        RecalcularTiemposEstimados()
    End Sub

    Private Sub rbUtilizarRelacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUtilizarRelacion.Click
        If isOpening Then Exit Sub

        ' The setting holds the building type name. The tooltip on PictureBox1 treats an empty
        ' value as not configured and "Por descomposiciones" as by decomposition, and shows any
        ' other value as a building type, so these strings must stay in step.
        pmt.UpdateOtrosDatos("estimacionTiempos", cbRelacionTipo.Text)
        cbRelacionTipo.Enabled = True

        RecalcularTiemposEstimados()
    End Sub

    Private Sub cbRelacionTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRelacionTipo.SelectedIndexChanged
        ' Text not listed here leaves tbRelacion unchanged.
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
        ' tipo_listado must be set before recalculating, since it is a value the recalculation can
        ' read.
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
    ''' The works start is the earliest fecha_inicio among top-level chapters. For a chapter with
    ''' subchapters, only its direct children are checked, not the chapter itself and not deeper
    ''' levels. If no date is found, the stored start and the total duration are cleared.
    ''' </summary>
    Private Sub GetFechaInicioObra()
        Try
            Dim c, cHijo As clsConcepto
            Dim cDesc, cDescHijo As clsDescomposicion
            Dim fch, fchIni As Date
            Dim idh, idNieto As Long
            Dim i, idc As Integer

            ' Nothing means no date found yet. The first date found is taken, and after that only
            ' earlier dates replace it.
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
                ' Clearing the stored start as well keeps the print check and the report in step
                ' with the hidden picker.
                pmt.UpdateOtrosDatos("fechaInicioObra", "")
                tbDuracionTotal.Text = ""
            Else
                dtpInicioObra.Visible = True
                tbInicioObra.Visible = True
                dtpInicioObra.Value = fchIni
                tbInicioObra.Text = DateToString(fchIni)
                ' The start is stored as DateToString text. The print button copies this same text
                ' into fechaFinObra.
                pmt.UpdateOtrosDatos("fechaInicioObra", tbInicioObra.Text)
            End If

            tiemposHTML = Nothing
        Catch ex As Exception
            AddLog("frmTimePlanning.SetFechaInicioObra: " & ex.Message)
        End Try
    End Sub

End Class
