''' <summary>
''' Tools / Delete quantities: the chosen kinds of quantity (type, real, certified) are removed
''' from the whole budget through clsPMTv8.EliminarCantidadesTipo / Real / Certificado.
''' </summary>
Public Class frmDeleteCant

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        Try
            If Not (cbTipo.Checked Or cbReal.Checked Or cbCertificado.Checked) Then
                MessageBox.Show("Seleccione las cantidades que desea eliminar", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Me.Hide()
            NuevoCambio("")
            If cbTipo.Checked Then pmt.EliminarCantidadesTipo()
            If cbReal.Checked Then pmt.EliminarCantidadesReal()
            If cbCertificado.Checked Then pmt.EliminarCantidadesCertificado()
            ' The real quantities feed the amounts of every level above.
            pmt.ActualizarPresupuesto()
            Me.Close()
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            Me.Close()
            AddLog("frmDeleteCant.btContinuar: " + ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub
End Class
