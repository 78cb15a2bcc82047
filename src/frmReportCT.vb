''' <summary>
''' Collects the options for a listing that compares the texts of the open budget with those of a
''' budget B chosen from disk. Load flushes the data set and refuses an empty budget. It then calls
''' modTools.DesactivarEntorno, fills the chapter range through frmReports and restores the saved
''' path of B. Continuar requires a path, saves the scope and the path, closes and calls
''' modReports.CargarListado_ComparativaTextos; Volver saves and reopens frmReports. FormClosed
''' calls modTools.ActivarEntorno however the form closes.
''' </summary>
Public Class frmReportCT

    Private Sub frmReportCT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Hidden until the checks pass, as in the other listing dialogs.
            Me.Visible = False
            ' The pending budget changes are flushed before the chapter count is checked.
            modKernel.UpdateDataSetPMT()

            ' With no chapters there is nothing to compare, so the form closes after the message.
            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("No hay nada que imprimir, el presupuesto está vacío.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            modTools.DesactivarEntorno()
            frmReports.CargarCapitulos(cbDesde, cbHasta, rbCapitulos, rbSeleccion)
            tbRutaB.Text = GetSetting("NORNEDOR", "Variables", "rutaB", "")
            Me.Show()
        Catch ex As Exception
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportCT.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmReportCT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    Private Sub GuardarOpciones()
        ' The scope is saved as all chapters or the from/to range, for the listing to read back.
        frmReports.GuardarAlcance(rbTodos, rbCapitulos, cbDesde, cbHasta)
        SaveSetting("NORNEDOR", "Variables", "rutaB", tbRutaB.Text)
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' Only emptiness is checked here; the button below checks that the chosen file exists.
        If tbRutaB.Text = "" Then
            MessageBox.Show("Indique primero la ruta del presupuesto B", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The listing reads the options back from pmt and the globals.
        GuardarOpciones()
        Me.Close()
        modReports.CargarListado_ComparativaTextos()
    End Sub

    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        GuardarOpciones()
        Me.Close()
        frmReports.Show()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub rbCapitulos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCapitulos.CheckedChanged
        ' The from/to chapter combos can be used only while the chapter-range option is selected.
        cbDesde.Enabled = rbCapitulos.Checked
        cbHasta.Enabled = rbCapitulos.Checked
    End Sub

    ''' <summary>
    ''' Budget B, the one whose texts are compared with the open budget.
    ''' </summary>
    Private Sub btRutaB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRutaB.Click
        ' frmMain's shared open dialog is reused, so its title, filter and file name are reset on
        ' each use.
        With frmMain.ofdAbrir
            .Title = "Seleccione el presupuesto B"
            .Filter = "Presupuestos de NORNEDOR v7(*.pm7)|*.pm7"
            .FileName = ""
            ' The dialog does not check the file itself. ExisteArchivo does it afterwards, and on
            ' failure tbRutaB keeps its previous value.
            .CheckFileExists = False
            If .ShowDialog = DialogResult.Cancel OrElse .FileName = "" Then Exit Sub
            If Not ExisteArchivo(.FileName) Then
                MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                tbRutaB.Text = .FileName
            End If
        End With
    End Sub
End Class
