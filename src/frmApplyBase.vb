Imports System.Data.OleDb

''' <summary>
''' Tools / Apply data from the source base: for every item of the budget (or the selected rows
''' of the main grid) whose code exists in db_pmt, the price, texts and/or unit are taken from the
''' base, and the budget is recalculated.
''' </summary>
Public Class frmApplyBase

    Private Sub frmApplyBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The selection option is offered only when the main grid is open with at least one
            ' selected row, and it starts ticked whenever it is offered; a failure here is only
            ' logged and the window stays open.
            cbSeleccion.Enabled = isOpen("frmGrid1") AndAlso frmGrid1.FlexGrid.Rows.Selected.Count > 0
            cbSeleccion.Checked = cbSeleccion.Enabled
        Catch ex As Exception
            AddLog("frmApplyBase.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        Try
            ' A db_pmt whose rutaOriginal equals that of null_pmt counts as no source base loaded,
            ' the same test frmConfigBase uses.
            If db_pmt Is Nothing OrElse db_pmt.rutaOriginal = null_pmt.rutaOriginal Then
                MessageBox.Show("No hay ninguna base de precios fuente cargada.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' At least one of prices, texts or units must be ticked, otherwise Aplicar could never
            ' mark a concept as changed.
            If Not (cbPrecios.Checked Or cbTextos.Checked Or cbUnidades.Checked) Then
                MessageBox.Show("Seleccione los datos que desea aplicar", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            frmMain.Cursor = Cursors.WaitCursor
            ' The number shown afterwards counts concepts with at least one field changed, not
            ' every concept examined.
            Dim n As Integer = Aplicar(ConceptosElegidos(), cbPrecios.Checked, cbTextos.Checked, cbUnidades.Checked)
            frmMain.Cursor = Cursors.Default
            If isOpen("frmGrid1") Then frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
            MessageBox.Show("Se han actualizado " & n & " conceptos.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            ' The cursor is reset here because the exception may come from Aplicar after some
            ' fields have already been written.
            frmMain.Cursor = Cursors.Default
            AddLog("frmApplyBase.btContinuar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>Items of the selected grid rows, or every item of the budget.</summary>
    Private Function ConceptosElegidos() As List(Of Long)
        Dim lista As New List(Of Long)
        If cbSeleccion.Checked Then
            ' Rows below index 2 and the last row are never read; an id that is not positive or is
            ' already listed is skipped, so each concept appears at most once.
            For i As Integer = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                If frmGrid1.FlexGrid.Rows(i).Selected Then
                    Dim id As Long = TLng(CStr(frmGrid1.FlexGrid.GetData(i, "hijo")))
                    If id > 0 And Not lista.Contains(id) Then lista.Add(id)
                End If
            Next
        Else
            ' Without a selection, every non-chapter concept with idx above 0 is read straight
            ' from the Conceptos table.
            Dim cmd As New OleDbCommand("SELECT idx FROM Conceptos WHERE [esCap]=False AND [idx]>0", pmt.cnn)
            Dim da As New OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Conceptos")
            For Each fila As DataRow In ds.Tables("Conceptos").Rows
                lista.Add(CLng(fila("idx")))
            Next
        End If
        Return lista
    End Function

    ''' <summary>Takes the chosen data of each concept from db_pmt; returns how many changed.</summary>
    Public Function Aplicar(ByVal conceptos As List(Of Long), ByVal precios As Boolean, ByVal textos As Boolean, ByVal unidades As Boolean) As Integer
        Dim total As Integer = 0
        ' The backup and NuevoCambio run before any field is written, and they run even when no
        ' concept ends up changed.
        BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, False)
        NuevoCambio("frmGrid1")
        For Each id As Long In conceptos
            Dim c As clsConcepto = pmt.Concepto(id)
            ' Chapters are skipped even when the grid selection includes them, and a concept with
            ' an empty code or a code absent from db_pmt is left untouched.
            If c.esCapitulo Then Continue For
            Dim codigo As String = c.GetDataCodigo
            If codigo = "" OrElse Not db_pmt.ExisteConcepto(codigo) Then Continue For
            Dim b As clsConcepto = db_pmt.Concepto(codigo)
            Dim cambiado As Boolean = False
            ' Only a price change sets esNuevo; text and unit changes leave it as it was.
            If precios And c.GetDataPrecio <> b.GetDataPrecio Then
                c.SetDataDecimal("precio", b.GetDataPrecio)
                c.SetDataBoolean("esNuevo", True)
                cambiado = True
            End If
            If textos Then
                If c.GetDataTextoCorto <> b.GetDataTextoCorto Then c.SetDataString("textocorto", b.GetDataTextoCorto) : cambiado = True
                If c.GetDataTextoLargo <> b.GetDataTextoLargo Then c.SetDataString("textolargo", b.GetDataTextoLargo) : cambiado = True
            End If
            If unidades And c.GetDataUnidades <> b.GetDataUnidades Then
                c.SetDataString("ud", b.GetDataUnidades)
                cambiado = True
            End If
            ' A concept is counted once however many fields change, so a new price plus a new
            ' short text adds 1.
            If cambiado Then total += 1
        Next
        ' The budget is recalculated once, after the whole list, whether or not anything changed.
        pmt.ActualizarPresupuesto()
        Return total
    End Function
End Class
