Imports System.Data.OleDb

''' <summary>
''' Properties of one attachment of frmAA: title and address can be changed. Note entries
''' (titulo "#") keep their marker.
''' </summary>
Public Class frmPropsAA
    ''' <summary>
    ''' Idx of the Adjuntos row. CargarAdjunto sets it and Aceptar writes the title and address back
    ''' to it.
    ''' </summary>
    Private id_adjunto As Long

    ''' <summary>
    ''' If there is no row for idx, or if loading fails, the form closes without a message.
    ''' </summary>
    Public Sub CargarAdjunto(ByVal idx As Long)
        Try
            id_adjunto = idx
            Dim cmd As New OleDbCommand("SELECT * FROM Adjuntos WHERE [idx]=" & idx, pmt.cnn)
            Dim da As New OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Adjuntos")
            If ds.Tables("Adjuntos").Rows.Count = 0 Then
                Me.Close()
                Exit Sub
            End If
            Dim fila As DataRow = ds.Tables("Adjuntos").Rows(0)
            lblArchivo.Text = fila("nombre_archivo").ToString
            tbTitulo.Text = fila("titulo").ToString
            tbUrl.Text = fila("url").ToString
            lblFecha.Text = fila("fecha").ToString
            ' A note carries its text in the name and "#" in the title.
            tbTitulo.Enabled = (tbTitulo.Text <> "#")
            ' The title box and the address box are enabled or disabled together.
            tbUrl.Enabled = tbTitulo.Enabled
        Catch ex As Exception
            AddLog("frmPropsAA.CargarAdjunto: " & ex.Message)
            Me.Close()
        End Try
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Try
            ' For a note both boxes are disabled, so Aceptar saves nothing and just closes.
            If tbTitulo.Enabled Then
                ' A normal attachment cannot take "#" as its title, because that is the marker
                ' that identifies notes.
                If tbTitulo.Text = "#" Then
                    MessageBox.Show("El título no puede ser #", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                pmt.SetTituloAdjunto(id_adjunto, tbTitulo.Text)
                pmt.SetUrlAdjunto(id_adjunto, tbUrl.Text)
                NuevoCambio("")
                ' After saving, frmAA's list is refreshed and given this attachment's file name.
                frmAA.ActualizarAdjuntos(lblArchivo.Text)
            End If
            Me.Close()
        Catch ex As Exception
            AddLog("frmPropsAA.btAceptar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub
End Class
