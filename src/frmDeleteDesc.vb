' Deletes budget decompositions in one of three scopes chosen on the form: all of them, those
' under one chapter, or those of the rows selected in frmGrid1. Load fills the chapter list and
' picks the default scope from the grid's current selection. Continue runs the chosen deletion
' through modVarTypes.pmt. For the chapter and selection scopes it first makes a backup, then
' removes concepts no longer used by any decomposition, clears the Conceptos and Descomposiciones
' datasets and refreshes the grid.
Imports System.Data.OleDb


Public Class frmDeleteDesc
    Private isOpening As Boolean = True

    Private Sub frmDeleteDesc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden while the lists are filled, so it only appears once
            ' CargarCapitulos has finished.
            Me.Visible = False
            CargarCapitulos()
            isOpening = False

            Me.Show()
        Catch ex As Exception
            ' Close is queued with BeginInvoke, so it runs after the Load handler has returned.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            AddLog("frmDeleteDesc.Load: " + ex.Message)
        End Try
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub CargarCapitulos()
        ' The chapter list holds only concept codes whose esCap flag is true, in code order.
        Dim sSQL As String = "SELECT codigo FROM Conceptos WHERE [esCap]=True ORDER BY codigo"
        Dim objComm As New OleDbCommand(sSQL, modVarTypes.pmt.cnn)
        Dim objDtAd As New OleDbDataAdapter(objComm)
        Dim dsDataSet As New DataSet()
        Dim dvDataView As DataView
        objDtAd.Fill(dsDataSet, "Capitulos")
        dvDataView = New DataView(dsDataSet.Tables("Capitulos"))

        Dim cod As String

        For i As Integer = 0 To dvDataView.Count - 1
            cod = CStr(dvDataView(i)("codigo"))
            cbDesde.Items.Add(cod)
        Next
        ' The first chapter is preselected only when there is at least one chapter.
        If cbDesde.Items.Count > 0 Then
            cbDesde.SelectedIndex = 0
        End If

        'Ocultamos el botón de selección / todos
        frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.Rows.Count - 1).Selected = False
        ' The grid's last row is deselected first so it is never counted. If no row is left
        ' selected, the selection option is disabled and the all option is checked instead.
        If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then
            Me.rbSeleccion.Enabled = False
            Me.rbTodos.Checked = True
        Else
            Me.rbSeleccion.Checked = True
        End If
    End Sub

    Private Sub tsbCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        Try
            Dim objComm As OleDbCommand
            Dim objDtAd As OleDbDataAdapter
            Dim dsDataSet As DataSet
            Dim dvDataView As DataView


            Dim sSQL As String = ""

            Dim oConcepto As clsConcepto
            Dim codDesde As String

            ' The all branch returns early, so it does not run the backup, the orphan cleanup or
            ' the grid refresh below.
            If Me.rbTodos.Checked Then
                modVarTypes.pmt.EliminarDescomposiciones()
                Me.Close()
                Return

            Else
                frmMain.Cursor = Cursors.WaitCursor
                frmMain.ActivarBarraProgreso()
                frmMain.txtInfo.Text = "Eliminando..."
                ' The backup is taken before any chapter or selection deletion starts.
                BackupArchivo(modVarTypes.pmt.titulo, modVarTypes.pmt.rutaPresupuesto, False, False)

                If Me.rbCapitulos.Checked Then
                    codDesde = cbDesde.Text
                    ' The chapter is looked up by the code text shown in the combo box.
                    oConcepto = modVarTypes.pmt.Concepto(codDesde)
                    oConcepto.EliminarDescomposiciones()
                End If

                If Me.rbSeleccion.Checked Then

                    'Si es la partida de nivel superior, el padre es nulo
                    Dim idParent As Long
                    ' The path "/" maps to parent 0. Any other path uses the last node id taken
                    ' from it.
                    If ruta_grid1 = "/" Then
                        'Estamos en la partida de nivel superior (descomposiciones que no cuelgan de ninguna partida)
                        idParent = 0
                    Else
                        idParent = GetLastNode(ruta_grid1)
                    End If


                    'El -2 es xq siempre hay una última fila vacía
                    sSQL = "SELECT idx FROM Descomposiciones WHERE ([padre]=" & idParent & ") AND (False"

                    'La primera fila es la cabecera
                    For i As Integer = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                        If frmGrid1.FlexGrid.Rows(i).Selected Then
                            ' Grid row i maps to posicion i - 1. For example, with rows 2 and 4
                            ' selected the filter becomes "(False OR ([posicion]=1) OR
                            ' ([posicion]=3))". With no rows selected only False remains, so no
                            ' rows match.
                            sSQL += " OR ([posicion]=" & i - 1 & ")"
                        End If
                    Next
                    sSQL += ") ORDER BY posicion"

                    frmMain.DesactivarBarraProgreso()
                    objComm = New OleDbCommand(sSQL, modVarTypes.pmt.cnn)
                    objDtAd = New OleDbDataAdapter(objComm)
                    dsDataSet = New DataSet()
                    objDtAd.Fill(dsDataSet, "Capitulos")
                    dvDataView = New DataView(dsDataSet.Tables("Capitulos"))
                    Dim oPartida As clsPartida

                    Dim idDesde As Long
                    Dim idHijo As Long


                    frmMain.IniciarBarraProgreso(dvDataView.Count)
                    For i As Integer = 0 To dvDataView.Count - 1
                        frmMain.AsignarPorcentajeProgreso(i)
                        idDesde = CLng(dvDataView(i)("idx"))
                        ' Each matching line is loaded by its idx, and its "hijo" concept loses
                        ' its decompositions. The line itself is left in place.
                        oPartida = modVarTypes.pmt.Partida(idDesde)
                        idHijo = oPartida.GetDataLong("hijo")
                        oConcepto = modVarTypes.pmt.Concepto(idHijo)
                        oConcepto.EliminarDescomposiciones()
                    Next
                End If

            End If

            'Eliminamos los conceptos que ya no pertenezcan a ninguna descomposición
            modVarTypes.pmt.Ejecutar("DELETE * FROM Conceptos WHERE (NOT [idx] IN (SELECT [hijo] FROM Descomposiciones))")
            ' Both datasets are cleared after the direct SQL delete on Conceptos.
            modVarTypes.pmt.ClearDataSet("Conceptos")
            modVarTypes.pmt.ClearDataSet("Descomposiciones")


            frmMain.DesactivarBarraProgreso()
            ' The grid is redrawn at the cell that was current before the deletion.
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
            frmGrid1.ActualizarDescomposicion()
            frmMain.Cursor = Cursors.Default
            Me.Close()
        Catch ex As Exception
            ' On any error the progress bar and cursor are reset before closing, so the main form
            ' is not left showing a busy state. The error is then logged and reported.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            Me.Close()
            AddLog("frmDeleteDesc.btContinuar: " + ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub
End Class
