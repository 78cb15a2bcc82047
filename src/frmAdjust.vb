''' <summary>
''' Tools / Adjust the budget: the prices are scaled so that the real total becomes the amount
''' typed. The CfgUser settings of the "Ajuste del presupuesto" tab apply: numVueltasAJP passes
''' of proportional scaling while the total is off by more than margenErrorAJP %; then, with
''' confUMA = "SI", an auxiliary material (_MATAUXn) in the last chapter takes up the rest.
''' </summary>
Public Class frmAdjust

    Private Sub frmAdjust_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lblImporteActual.Text = Format(pmt.totalReal, "#,##0.00")
            tbImporte.Text = ""
        Catch ex As Exception
            AddLog("frmAdjust.Load: " & ex.Message)
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
        End Try
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>The target must be a number greater than 0, and the budget must have a total.</summary>
    Public Function ImporteCorrecto(ByVal texto As String) As Boolean
        Return IsNumeric(texto) AndAlso TDec(texto) > 0
    End Function

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Try
            If Not ImporteCorrecto(tbImporte.Text) Then
                MessageBox.Show("Debe introducir un valor numérico positivo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                tbImporte.Focus()
                Exit Sub
            End If
            If pmt.totalReal = 0 Then
                MessageBox.Show("El presupuesto no tiene importe que ajustar.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            frmMain.Cursor = Cursors.WaitCursor
            Ajustar(TDec(tbImporte.Text))
            frmMain.Cursor = Cursors.Default
            Me.Close()
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmAdjust.btAceptar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub Ajustar(ByVal objetivo As Decimal)
        Dim margen As Decimal = TDec(GetSetting("NORNEDOR", "CfgUser", "margenErrorAJP", "0.01"))
        Dim vueltas As Integer = CInt(TDec(GetSetting("NORNEDOR", "CfgUser", "numVueltasAJP", "3")))
        Dim usar_materiales As Boolean = (GetSetting("NORNEDOR", "CfgUser", "confUMA", "SI") = "SI")
        Dim total As Decimal

        BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, False)
        NuevoCambio("frmGrid1")

        For v As Integer = 1 To Math.Max(vueltas, 1)
            total = pmt.totalReal
            If total = 0 Then Exit For
            If Math.Abs(total - objetivo) <= Math.Abs(objetivo) * margen / 100 Then Exit For
            pmt.Concepto(0).Descomposicion.Operar("*", objetivo / total)
            pmt.ActualizarPresupuesto()
        Next

        total = pmt.totalReal
        If usar_materiales And total <> objetivo Then AñadirDiferencia(objetivo - total)

        If isOpen("frmGrid1") Then frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
    End Sub

    ''' <summary>Adds the difference as an auxiliary material of the last (deepest) chapter.</summary>
    Private Sub AñadirDiferencia(ByVal diferencia As Decimal)
        Dim capitulo As clsConcepto = pmt.Concepto(0)
        Dim d As clsDescomposicion = capitulo.Descomposicion
        Do While d.numeroHijos > 0
            Dim ultimo As clsConcepto = pmt.Concepto(CLng(d.data_view(d.numeroHijos - 1)("hijo")))
            If Not ultimo.esCapitulo Then Exit Do
            capitulo = ultimo
            d = capitulo.Descomposicion
            If Not capitulo.contieneSubcapitulos Then Exit Do
        Loop
        If capitulo.GetDataLong("idx") = 0 Then Exit Sub

        Dim numero As Integer = 1
        Do While pmt.ExisteConcepto("_MATAUX" & numero)
            numero += 1
        Loop
        d.AñadirMaterialAuxiliar(diferencia, numero, capitulo.GetDataInteger("prof") + 1)
        pmt.UpdateDataSet("Conceptos")
        pmt.UpdateDataSet("Descomposiciones")
        pmt.Concepto("_MATAUX" & numero).SetDataBoolean("esNuevo", True)
        pmt.ActualizarPresupuesto()
    End Sub
End Class
