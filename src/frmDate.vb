' Shows a month calendar inside the main MDI window so the user can pick one date. It then writes
' that date back into whichever form asked for it, chosen by the shared value tipo_fecha. Load
' disables the calling form and FormClosed re-enables it, so tipo_fecha must not change while this
' form is open. DateChanged keeps fecha_seleccionada current. Confirm pushes the date into the
' caller's picker and text box, and for time-planning kinds also calls that form's matching Set
' routine; Cancel writes no date back.
Imports System.Windows.Forms.MonthCalendar
Imports System.Windows.Forms.MonthCalendar.HitTestInfo

Public Class frmDate

    ''' <summary>
    ''' Holds the date picked so far; it starts as Today on load and is copied out only on Confirm.
    ''' </summary>
    Public fecha_seleccionada As Date

    ''' <summary>
    ''' Re-enables the same form that Load disabled; the Else branch covers every kind other than
    ''' HITO and FILTRO, including unknown kinds that Load closes at once.
    ''' </summary>
    Private Sub frmDate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If tipo_fecha = "HITO" Then
            frmHitos.Enabled = True
        ElseIf tipo_fecha = "FILTRO" Then
            frmSpecialView.Enabled = True
        Else
            frmTimePlanning.Enabled = True
        End If
    End Sub

    Private Sub frmDate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = frmMain
        If tipo_fecha = "HITO" Then
            frmHitos.Enabled = False
        ElseIf tipo_fecha = "FILTRO" Then
            frmSpecialView.Enabled = False
        Else
            frmTimePlanning.Enabled = False
        End If


        ' If the calendar is never touched, confirming writes the current date without a time of
        ' day.
        Me.fecha_seleccionada = Today
        ' Fits the form to the calendar, with the panel one pixel narrower than the form.
        Me.Width = MonthCalendar1.Width + 3
        Me.Panel1.Width = Me.Width - 1
        ' INICIO and REANUDACION offer the checkbox unchecked, while FINAL, HITO and FILTRO
        ' shorten the form to 193 pixels. Confirm makes dtpInicioObra visible once a work start
        ' date is assigned, so for INICIO_OBRA a visible picker forces the checkbox on and locks
        ' it; otherwise the form is shortened. Any other kind closes the form immediately.
        Select Case tipo_fecha
            Case "INICIO"
                Me.cbModificarPosteriores.Checked = False 'true significa modificar todo. false solo estas
                Me.cbModificarPosteriores.Enabled = True
            Case "REANUDACION"
                Me.cbModificarPosteriores.Checked = False 'true significa modificar todo. false solo estas
                Me.cbModificarPosteriores.Enabled = True
            Case "FINAL"
                Me.Height = 193
            Case "INICIO_OBRA"
                If frmTimePlanning.dtpInicioObra.Visible Then
                    Me.cbModificarPosteriores.Checked = True
                    Me.cbModificarPosteriores.Enabled = False
                Else
                    Me.Height = 193
                End If
            Case "HITO", "FILTRO"
                Me.Height = 193
            Case Else
                Me.Close()

        End Select

    End Sub

    Private Sub MonthCalendar1_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateChanged
        ' With a single-day selection e.End equals e.Start; if a range is selected, the last day
        ' is kept.
        fecha_seleccionada = e.End
    End Sub

    Private Sub btConfirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfirmar.Click
        ' asigna la nueva fecha
        frmTimePlanning.fecha_seleccionada = fecha_seleccionada
        ' Each branch except FILTRO copies the date into the caller's picker, shows text formatted
        ' from that picker's Value, relabels the assign button "Modificar" and moves it; only
        ' INICIO passes the checkbox state to its Set routine.
        If tipo_fecha = "INICIO" Then
            frmTimePlanning.dtpInicioCapitulo.Value = fecha_seleccionada
            frmTimePlanning.tbInicioCapitulo.Text = DateToString(frmTimePlanning.dtpInicioCapitulo.Value)
            frmTimePlanning.SetFechaInicioCapitulo(Me.cbModificarPosteriores.Checked)
            frmTimePlanning.dtpInicioCapitulo.Visible = True
            frmTimePlanning.tbInicioCapitulo.Visible = True
            frmTimePlanning.btAsignarInicioCapitulo.Text = "Modificar"
            frmTimePlanning.btAsignarInicioCapitulo.Left = 107

       
        ElseIf tipo_fecha = "INICIO_OBRA" Then
            frmTimePlanning.dtpInicioObra.Value = fecha_seleccionada
            frmTimePlanning.tbInicioObra.Text = DateToString(frmTimePlanning.dtpInicioObra.Value)
            frmTimePlanning.SetFechaInicioObra()
            frmTimePlanning.dtpInicioObra.Visible = True
            frmTimePlanning.tbInicioObra.Visible = True
            frmTimePlanning.btAsignarInicioObra.Text = "Modificar"
            frmTimePlanning.btAsignarInicioObra.Left = 240

        ElseIf tipo_fecha = "REANUDACION" Then
            frmTimePlanning.dtpReanudacionCapitulo.Value = fecha_seleccionada
            frmTimePlanning.tbReanudacionCapitulo.Text = DateToString(frmTimePlanning.dtpReanudacionCapitulo.Value)
            frmTimePlanning.SetFechaReanudacionCapitulo()
            frmTimePlanning.dtpReanudacionCapitulo.Visible = True
            frmTimePlanning.tbReanudacionCapitulo.Visible = True
            frmTimePlanning.btAsignarReanudacionCapitulo.Text = "Modificar"
            frmTimePlanning.btAsignarReanudacionCapitulo.Left = 107

        ElseIf tipo_fecha = "FINAL" Then
            cbModificarPosteriores.Visible = False
            frmTimePlanning.dtpFinalCapitulo.Value = fecha_seleccionada
            frmTimePlanning.tbFinalCapitulo.Text = DateToString(frmTimePlanning.dtpFinalCapitulo.Value)
            frmTimePlanning.SetFechaFinalCapitulo()
            frmTimePlanning.dtpFinalCapitulo.Visible = True
            frmTimePlanning.tbFinalCapitulo.Visible = True
            frmTimePlanning.btAsignarFinalCapitulo.Text = "Modificar"
            ' Unlike the other branches, the final-date button is moved vertically rather than
            ' horizontally.
            frmTimePlanning.btAsignarFinalCapitulo.Top = 46

        ElseIf tipo_fecha = "HITO" Then 'Permite establecer la fecha de un hito a partir de la pestaña de hitos
            cbModificarPosteriores.Visible = False
            frmHitos.dtpFechaHito.Value = fecha_seleccionada
            frmHitos.tbFechaHito.Text = DateToString(frmHitos.dtpFechaHito.Value)
            frmHitos.dtpFechaHito.Visible = True
            frmHitos.tbFechaHito.Visible = True
            frmHitos.btAsignarFechaHito.Text = "Modificar"
            frmHitos.btAsignarFechaHito.Left = 155

        ElseIf tipo_fecha = "FILTRO" Then
            cbModificarPosteriores.Visible = False
            frmSpecialView.dtpFechaFiltro.Value = fecha_seleccionada
            frmSpecialView.tbFecha.Text = DateToString(frmSpecialView.dtpFechaFiltro.Value)
            frmSpecialView.dtpFechaFiltro.Visible = True

        End If
        ' Closing raises FormClosed, which re-enables the calling form.
        Me.Close()

    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Cancelling a filter date clears its text box, so the filter shows no date.
        If tipo_fecha = "FILTRO" Then frmSpecialView.tbFecha.Text = ""
        Me.Close()
    End Sub


End Class
