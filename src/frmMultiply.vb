''' <summary>
''' Tools / Multiply prices: every price of the budget is multiplied by the factor typed
''' (clsDescomposicion.Operar from the root), and the budget is recalculated.
''' </summary>
Public Class frmMultiply

    Private Sub frmMultiply_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The factor starts at 1 and is selected, so typing replaces it.
        tbFactor.Text = "1"
        tbFactor.SelectAll()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>A factor must be a number greater than 0.</summary>
    Public Function FactorCorrecto(ByVal texto As String) As Boolean
        ' AndAlso means TDec runs only on text that IsNumeric accepts. Zero and negative values
        ' give False.
        Return IsNumeric(texto) AndAlso TDec(texto) > 0
    End Function

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Try
            If Not FactorCorrecto(tbFactor.Text) Then
                MessageBox.Show("Debe introducir un valor numérico positivo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                tbFactor.Focus()
                Exit Sub
            End If
            ' The catch below also puts the cursor back, so it is not left waiting after an error.
            frmMain.Cursor = Cursors.WaitCursor
            Multiplicar(TDec(tbFactor.Text))
            frmMain.Cursor = Cursors.Default
            Me.Close()
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmMultiply.btAceptar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub Multiplicar(ByVal factor As Decimal)
        ' A backup of the budget file is made, and the change is registered, before any price is
        ' touched.
        BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, False)
        NuevoCambio("frmGrid1")
        ' Concepto(0) is the root, so the multiplication starts from the top of the budget.
        pmt.Concepto(0).Descomposicion.Operar("*", factor)
        ' The budget is recalculated after the multiplication. The main grid is then redrawn at
        ' its current row and column, so the cursor stays where it was.
        pmt.ActualizarPresupuesto()
        If isOpen("frmGrid1") Then frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
    End Sub
End Class
