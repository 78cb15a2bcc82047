Imports System.Data.OleDb

''' <summary>
''' Integrity checks of the open price base (frmMain opens it for editing first): a summary of
''' lost elements, and the clsPMTv8 checks and repairs on demand.
''' </summary>
Public Class frmBaseCheck

    Private Sub frmBaseCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MostrarResumen()
    End Sub

    Private Sub frmBaseCheck_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' btVerPruebas turns the environment off while this window is shown. Left by the user, the
        ' window is hidden with its results, and frmMain's "Ver errores" brings it back.
        ActivarEntorno()
        If e.CloseReason <> CloseReason.UserClosing Then Exit Sub
        e.Cancel = True
        Me.Hide()
        frmMain.btVerPruebas.Visible = True
        frmMain.btVerPruebas.BringToFront() ' Mono draws a control shown later under the others
    End Sub

    Private Sub frmBaseCheck_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Shown again, the window goes over the grid once shown: Mono keeps a re-shown MDI child under
        ' the one activated meanwhile, and raises it only when its place among the children changes.
        If Me.Visible And Me.IsHandleCreated Then Me.BeginInvoke(New MethodInvoker(AddressOf Elevar))
    End Sub

    Private Sub Elevar()
        Me.SendToBack()
        Me.BringToFront()
    End Sub

    Private Function Contar(ByVal sql As String) As Integer
        Dim cmd As New OleDbCommand(sql, pmt.cnn)
        Return CInt(cmd.ExecuteScalar())
    End Function

    ''' <summary>Counts what RestaurarIntegridad would remove.</summary>
    Public Sub MostrarResumen()
        Try
            If pmt Is Nothing Then Exit Sub
            pmt.UpdateDataSet("Conceptos")
            pmt.UpdateDataSet("Descomposiciones")
            Dim s As String = pmt.titulo & vbCrLf
            s &= "Conceptos: " & Contar("SELECT COUNT(*) FROM Conceptos") & vbCrLf
            s &= "Líneas de descomposición: " & Contar("SELECT COUNT(*) FROM Descomposiciones") & vbCrLf
            s &= "Líneas sin concepto: " & Contar("SELECT COUNT(*) FROM Descomposiciones WHERE (NOT [hijo] IN (SELECT idx FROM Conceptos))") & vbCrLf
            s &= "Líneas sin padre: " & Contar("SELECT COUNT(*) FROM Descomposiciones WHERE (padre > 0) AND (NOT [padre] IN (SELECT [idx] FROM Conceptos))") & vbCrLf
            s &= "Conceptos sin utilizar: " & Contar("SELECT COUNT(*) FROM Conceptos WHERE (idx > 0) AND (NOT [tipo] LIKE '%P%') AND (NOT [tipo] LIKE '%$%') AND (NOT [idx] IN (SELECT DISTINCT [hijo] FROM Descomposiciones))") & vbCrLf
            s &= "Conceptos que se contienen a sí mismos: " & Contar("SELECT COUNT(*) FROM Descomposiciones WHERE (padre = hijo)") & vbCrLf
            s &= "Adjuntos sin concepto: " & Contar("SELECT COUNT(*) FROM Adjuntos WHERE (NOT [id_referencia] IN (SELECT idx FROM Conceptos))") & vbCrLf
            tbResultado.Text = s
        Catch ex As Exception
            AddLog("frmBaseCheck.MostrarResumen: " & ex.Message)
        End Try
    End Sub

    Private Sub btComprobar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btComprobar.Click
        Try
            pmt.ComprobarIntegridadPresupuesto()
            MostrarResumen()
        Catch ex As Exception
            AddLog("frmBaseCheck.btComprobar_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub btPerdidos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPerdidos.Click
        Try
            pmt.ChequearElementosPerdidos()
            MostrarResumen()
        Catch ex As Exception
            AddLog("frmBaseCheck.btPerdidos_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub btCondiciones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCondiciones.Click
        Try
            pmt.ComprobarCondicionesFormulas()
        Catch ex As Exception
            AddLog("frmBaseCheck.btCondiciones_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub btRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRestaurar.Click
        Try
            If MessageBox.Show("Se eliminarán las líneas y conceptos perdidos, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
            frmMain.Cursor = Cursors.WaitCursor
            BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, False)
            pmt.RestaurarIntegridad()
            pmt.ClearDataSet("Conceptos")
            pmt.ClearDataSet("Descomposiciones")
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            If isOpen("frmGrid1") Then frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
            MostrarResumen()
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmBaseCheck.btRestaurar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub btCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCerrar.Click
        Me.Close()
    End Sub
End Class
