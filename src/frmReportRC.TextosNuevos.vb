' Fills four captions showing which new percentages and discounts apply on the PEM base and which
' on the PEC base, and wires the form's combo boxes and buttons to that refresh.
' ColocarTextosNuevos reads the four "applies to" combo boxes together with np1, np2, nd1 and nd2,
' then writes lbNPE, lbNPC, lbNDE and lbNDC. Every change in one of those combo boxes reruns it
' and then ActualizarImportes, so the captions and the amounts are refreshed together.
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class frmReportRC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each caption is built independently from two slots (1 and 2), and only slots whose value is
    ''' nonzero are shown.
    ''' </summary>
    Private Sub ColocarTextosNuevos()
        ' The labels are shown on every call, so a caption with no matching slot appears as
        ' visible but empty text.
        lbNDE.Visible = True
        lbNDC.Visible = True
        lbNPE.Visible = True
        lbNPC.Visible = True

        If tbNuevoPorcentaje1.Text <> "" Then


        End If
        ' Both slots on PEM join as "a + b" when both values are nonzero, otherwise the single
        ' nonzero one is shown. For example, with cbANP1 on "sobre PEM", cbANP2 on "sobre PEC",
        ' np1 = 5 and np2 = 3, lbNPE shows tbNuevoPorcentaje1 and lbNPC shows tbNuevoPorcentaje2.
        If cbANP1.Text = "sobre PEM" And cbANP2.Text = "sobre PEM" Then
            If np1 <> 0 And np2 <> 0 Then
                lbNPE.Text = (tbNuevoPorcentaje1.Text + " + " + tbNuevoPorcentaje2.Text)
            ElseIf np1 <> 0 Then
                lbNPE.Text = tbNuevoPorcentaje1.Text

            ElseIf np2 <> 0 Then
                lbNPE.Text = tbNuevoPorcentaje2.Text
            Else
                lbNPE.Text = ""
            End If
        ElseIf cbANP1.Text = "sobre PEM" Then
            If np1 <> 0 Then
                lbNPE.Text = tbNuevoPorcentaje1.Text
            Else
                lbNPE.Text = ""
            End If
        ElseIf cbANP2.Text = "sobre PEM" Then
            If np2 <> 0 Then
                lbNPE.Text = tbNuevoPorcentaje2.Text
            Else
                lbNPE.Text = ""
            End If

        Else
            lbNPE.Text = ""

        End If

        ' Same selection as for percentages, using the discount combo boxes and nd1, nd2, for the
        ' PEM discount caption.
        If cbAND1.Text = "sobre PEM" And cbAND2.Text = "sobre PEM" Then
            If nd1 <> 0 And nd2 <> 0 Then
                lbNDE.Text = (tbNuevoDescuento1.Text + " + " + tbNuevoDescuento2.Text)
            ElseIf nd1 <> 0 Then
                lbNDE.Text = tbNuevoDescuento1.Text

            ElseIf nd2 <> 0 Then
                lbNDE.Text = tbNuevoDescuento2.Text
            Else
                lbNDE.Text = ""
            End If
        ElseIf cbAND1.Text = "sobre PEM" Then
            If nd1 <> 0 Then
                lbNDE.Text = tbNuevoDescuento1.Text
            Else
                lbNDE.Text = ""
            End If
        ElseIf cbAND2.Text = "sobre PEM" Then
            If nd2 <> 0 Then
                lbNDE.Text = tbNuevoDescuento2.Text
            Else
                lbNDE.Text = ""
            End If

        Else
            lbNDE.Text = ""

        End If
        ' PEC counterpart of the percentage caption. A slot set to PEM can never appear here, so
        ' each slot feeds at most one caption.
        If cbANP1.Text = "sobre PEC" And cbANP2.Text = "sobre PEC" Then
            If np1 <> 0 And np2 <> 0 Then
                lbNPC.Text = (tbNuevoPorcentaje1.Text + " + " + tbNuevoPorcentaje2.Text)
            ElseIf np1 <> 0 Then
                lbNPC.Text = tbNuevoPorcentaje1.Text

            ElseIf np2 <> 0 Then
                lbNPC.Text = tbNuevoPorcentaje2.Text
            Else
                lbNPC.Text = ""
            End If
        ElseIf cbANP1.Text = "sobre PEC" Then
            If np1 <> 0 Then
                lbNPC.Text = tbNuevoPorcentaje1.Text
            Else
                lbNPC.Text = ""
            End If
        ElseIf cbANP2.Text = "sobre PEC" Then
            If np2 <> 0 Then
                lbNPC.Text = tbNuevoPorcentaje2.Text
            Else
                lbNPC.Text = ""
            End If

        Else
            lbNPC.Text = ""

        End If

        ' PEC discount caption, following the same rules as the PEM one.
        If cbAND1.Text = "sobre PEC" And cbAND2.Text = "sobre PEC" Then
            If nd1 <> 0 And nd2 <> 0 Then
                lbNDC.Text = (tbNuevoDescuento1.Text + " + " + tbNuevoDescuento2.Text)
            ElseIf nd1 <> 0 Then
                lbNDC.Text = tbNuevoDescuento1.Text

            ElseIf nd2 <> 0 Then
                lbNDC.Text = tbNuevoDescuento2.Text
            Else
                lbNDC.Text = ""
            End If
        ElseIf cbAND1.Text = "sobre PEC" Then
            If nd1 <> 0 Then
                lbNDC.Text = tbNuevoDescuento1.Text
            Else
                lbNDC.Text = ""
            End If
        ElseIf cbAND2.Text = "sobre PEC" Then
            If nd2 <> 0 Then
                lbNDC.Text = tbNuevoDescuento2.Text
            Else
                lbNDC.Text = ""
            End If

        Else
            lbNDC.Text = ""

        End If
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click


        ' Options are saved before the form closes, so they are stored while its controls still
        ' hold their values.
        GuardarOpciones()
        Me.Close()
        frmReports.Show()

    End Sub


    ''' <summary>
    ''' The captions are rebuilt before the amounts are recalculated. The same pair of calls runs
    ''' for each of the four combo boxes.
    ''' </summary>
    Private Sub cbANP1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbANP1.SelectedValueChanged
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

    Private Sub cbANP2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbANP2.SelectedValueChanged
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

    Private Sub cbAND1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAND1.SelectedValueChanged
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub

    Private Sub cbAND2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAND2.SelectedValueChanged
        ColocarTextosNuevos()
        ActualizarImportes()
    End Sub


    ''' <summary>
    ''' Opening the logo setup also enables and ticks the logo checkbox.
    ''' </summary>
    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub
End Class
