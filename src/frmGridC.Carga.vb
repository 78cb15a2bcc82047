Partial Public Class frmGridC
    Inherits System.Windows.Forms.Form

    Private Sub frmGridC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            InicializarFormatoRejilla()
            ActualizarVista(2, FlexGrid.Cols("descripcion").Index)
        Catch ex As Exception
            AddLogReload("frmGridC", "Load", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the certification lines of the item on frmGrid1's current line and puts the cursor on
    ''' (fila, columna); a columna left of "descripcion" falls back to it.
    ''' </summary>
    Public Sub ActualizarVista(ByVal fila As Integer, ByVal columna As Integer)
        Try
            If frmGrid1.id_linea_actual <= 0 Then Exit Sub
            VistaCertificaciones(frmGrid1.id_linea_actual, fila)
            FlexGrid.Visible = True
            flpSubirNivel.Visible = True
            If fila < 2 Then fila = 2
            If fila > FlexGrid.Rows.Count - 1 Then fila = FlexGrid.Rows.Count - 1
            If columna <= FlexGrid.Cols("posicion").Index Then columna = FlexGrid.Cols("descripcion").Index
            FlexGrid.Row = fila
            FlexGrid.Col = columna
            row_actual = fila
            col_actual = columna
            id_linea_actual = CLng(FlexGrid.GetData(fila, "idx"))
            texto_anterior = FlexGrid.GetDataDisplay(fila, columna)
            ConfigurarAnchoColumnas()
        Catch ex As Exception
            AddLogReload("frmGridC", "ActualizarVista", ex.Message)
        End Try
    End Sub

End Class
