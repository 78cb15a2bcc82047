''' <summary>
''' Shown while a paste finds a concept whose decomposition differs from the one already in the
''' budget. The caller waits until codigo_destino is "": it is set to the code on load and
''' cleared once the user keeps the current decomposition or takes the pasted one.
''' </summary>
Public Class frmReplaceDP
    ''' <summary>
    ''' Source budget of the paste. Its concept with the same code supplies the new decomposition.
    ''' </summary>
    Private pmt_origen As clsPMTv8
    Private codigo As String = ""

    ''' <summary>
    ''' Setting codigo_destino first keeps the waiting caller blocked. Any failure goes through
    ''' Terminar, which releases it.
    ''' </summary>
    Public Sub CargarDatos(ByVal pmt_origen As clsPMTv8, ByVal codigo As String)
        Try
            Me.pmt_origen = pmt_origen
            Me.codigo = codigo
            codigo_destino = codigo
            Label1.Text = "El concepto " & codigo & " ya existe en el presupuesto con otra descomposición. " & _
                          "¿Desea mantener la actual o reemplazarla por la pegada?"
            ' The left list shows the pasted decomposition from pmt_origen; the right list shows
            ' the one now in the open budget.
            LlenarLista(lbOrigen, pmt_origen, codigo)
            LlenarLista(lbDestino, pmt, codigo)
            Me.BringToFront()
        Catch ex As Exception
            AddLog("frmReplaceDP.CargarDatos: " & ex.Message)
            Terminar()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one item per decomposition line: the child's code, then cant_real and the child's
    ''' units, then its short text.
    ''' </summary>
    Private Sub LlenarLista(ByVal lista As ListBox, ByVal p As clsPMTv8, ByVal cod As String)
        lista.Items.Clear()
        Dim d As clsDescomposicion = p.Concepto(cod).Descomposicion
        For i As Integer = 0 To d.numeroHijos - 1
            Dim hijo As clsConcepto = p.Concepto(CLng(d.data_view(i)("hijo")))
            lista.Items.Add(hijo.GetDataCodigo & "  " & d.data_view(i)("cant_real").ToString & " " & _
                            hijo.GetDataUnidades & "  " & hijo.GetDataTextoCorto)
        Next
    End Sub

    Private Sub Terminar()
        ' Cleared before closing. FormClosed clears it again, so every way the window closes
        ' releases the caller.
        codigo_destino = ""
        Me.Close()
    End Sub

    Private Sub frmReplaceDP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' However the window goes, the waiting paste must go on.
        codigo_destino = ""
    End Sub

    Private Sub btMantener_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMantener.Click
        Terminar()
    End Sub

    Private Sub btReemplazar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReemplazar.Click
        Dim cod As String = codigo
        Dim origen As clsPMTv8 = pmt_origen
        Try
            ' Both buttons are disabled while the replacement runs, so no action can start twice.
            btMantener.Enabled = False
            btReemplazar.Enabled = False
            frmMain.Cursor = Cursors.WaitCursor
            ReemplazarDescomposicion(origen, cod)
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmReplaceDP.btReemplazar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
        ' The buttons are re-enabled even after an error, and Terminar then closes the window and
        ' releases the caller whatever the outcome.
        btMantener.Enabled = True
        btReemplazar.Enabled = True
        Terminar()
    End Sub

    ''' <summary>
    ''' The lines of the budget's concept cod are replaced by those of the source concept; children
    ''' missing in the budget are brought with DescargarConcepto, the others are shared.
    ''' </summary>
    Private Sub ReemplazarDescomposicion(ByVal origen As clsPMTv8, ByVal cod As String)
        Dim destino As clsConcepto = pmt.Concepto(cod)
        Dim id_destino As Long = destino.GetDataLong("idx")
        Dim d_origen As clsDescomposicion = origen.Concepto(cod).Descomposicion
        ' The source line ids are taken up front, so the loop walks a fixed list while new lines
        ' are created in the budget.
        Dim lineas As New List(Of Long)
        For i As Integer = 0 To d_origen.numeroHijos - 1
            lineas.Add(CLng(d_origen.data_view(i)("idx")))
        Next

        ' The budget concept's current lines are removed first, so the result holds only the
        ' source lines.
        destino.Descomposicion.Eliminar()
        For Each id_linea As Long In lineas
            Dim linea_origen As clsPartida = origen.Partida(id_linea)
            Dim id_hijo As Long = linea_origen.GetDataLong("hijo")
            Dim id_hijo_destino As Long = 0
            ' A line with no child, or with a child missing from the source, is still created with
            ' child 0, and its quantities are copied.
            If id_hijo > 0 AndAlso origen.ExisteConcepto(id_hijo) Then
                Dim cod_hijo As String = origen.Concepto(id_hijo).GetDataCodigo
                If Not pmt.ExisteConcepto(cod_hijo) Then
                    ' A missing child is brought from the source under the same code. A child
                    ' already in the budget is reused, and its appearance count goes up by one.
                    pmt.DescargarConcepto(origen, cod_hijo, cod_hijo, 0, 100)
                Else
                    pmt.Concepto(cod_hijo).Sumar1Aparicion()
                End If
                ' The child's idx is read from the budget, because ids differ between the two
                ' budgets.
                id_hijo_destino = pmt.Concepto(cod_hijo).GetDataLong("idx")
            End If
            ' The source line's position keeps the original order of the lines.
            Dim id_nueva As Long = pmt.CrearNuevaPartida(id_destino, id_hijo_destino, linea_origen.GetDataPosicion)
            Dim nueva As clsPartida = pmt.Partida(id_nueva)
            nueva.SetDataDecimal("cant_real", linea_origen.GetDataDecimal("cant_real"))
            nueva.SetDataDecimal("factor", linea_origen.GetDataDecimal("factor"))
            nueva.SetDataDecimal("imp_real", linea_origen.GetDataDecimal("imp_real"))
            nueva.SetDataString("porcentaje", linea_origen.GetDataString("porcentaje"))
            nueva.SetDataString("formula", linea_origen.GetDataString("formula"))
            nueva.SetDataString("condiciones", linea_origen.GetDataString("condiciones"))
        Next
        pmt.UpdateDataSet("Descomposiciones")
        ' The concept is fetched again after the lines are saved, so ActualizarPrecio works on the
        ' new decomposition before the whole budget is recalculated.
        destino = pmt.Concepto(cod)
        destino.ActualizarPrecio()
        destino.SetDataBoolean("esNuevo", True)
        pmt.ActualizarPresupuesto()
    End Sub
End Class
