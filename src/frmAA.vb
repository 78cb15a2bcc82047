Imports System.Data.OleDb

''' <summary>
''' Side panel of the MDI window: the notes of the current line (Descomposiciones.notas) and the
''' attachments (table Adjuntos) of the current concept id_textolargo.
''' </summary>
Public Class frmAA
    ' One entry per node of tvArchivosAdjuntos, same order: the url column of each attachment.
    Public url_archivos_adjuntos() As String
    ' idx of the Adjuntos row behind each node, same order.
    Private idx_adjuntos() As Long
    ''' <summary>
    ''' True only while ActualizarAdjuntos rebuilds the tree; it is reset in that method's Finally
    ''' block, so it returns to False even when loading fails.
    ''' </summary>
    Private cargando As Boolean = False

    Private Sub frmAA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' An empty name fills the tree for the current concept without selecting any node.
            ActualizarAdjuntos("")
        Catch ex As Exception
            AddLog("frmAA.Load: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The notes are saved before the close is judged, so they are written whether the form is
    ''' hidden or really closes.
    ''' </summary>
    Private Sub frmAA_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The panel is only hidden while the program runs: ColocarGrids shows it again.
        GuardarNotas()
        ' Only a close by the user is turned into a hide. For any other close reason the form
        ' closes normally, with the notes already saved above.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no project, when id_textolargo is not positive, or when pmt
    ''' has no concept with that id. Every path that adds an attachment checks this first.
    ''' </summary>
    Private Function ConceptoActual() As clsConcepto
        If pmt Is Nothing Or id_textolargo <= 0 Then Return Nothing
        If Not pmt.ExisteConcepto(id_textolargo) Then Return Nothing
        Return pmt.Concepto(id_textolargo)
    End Function

    ''' <summary>
    ''' Rebuilds the tree with the attachments of id_textolargo and selects the node whose text
    ''' is nombre (the file just added), if any.
    ''' </summary>
    Public Sub ActualizarAdjuntos(ByVal nombre As String)
        Dim j As Integer
        Try
            ' The tree and both arrays are emptied before the concept check, so with no concept
            ' all three agree at zero entries.
            cargando = True
            tvArchivosAdjuntos.Nodes.Clear()
            url_archivos_adjuntos = New String() {}
            idx_adjuntos = New Long() {}
            ' With no concept, disabling the group box stops its buttons from acting on a stale
            ' list.
            If ConceptoActual() Is Nothing Then
                gbArchivosAdjuntos.Enabled = False
                Exit Sub
            End If
            gbArchivosAdjuntos.Enabled = True

            ' Rows are ordered by posicion, and node j, url_archivos_adjuntos(j) and
            ' idx_adjuntos(j) all come from row j. Every later lookup by node Index depends on
            ' this.
            Dim cmd As New OleDbCommand("SELECT * FROM Adjuntos WHERE [id_concepto]=" & id_textolargo & " ORDER BY [posicion]", pmt.cnn)
            Dim da As New OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Adjuntos")
            Dim dv As New DataView(ds.Tables("Adjuntos"))
            ' For zero rows the upper bound is -1, which gives empty arrays and skips the loop.
            ' For 3 rows the arrays hold indices 0 to 2.
            ReDim url_archivos_adjuntos(dv.Count - 1)
            ReDim idx_adjuntos(dv.Count - 1)
            For j = 0 To dv.Count - 1
                ' Text = file name relative to rutaAdjuntos\id_referencia (what frmTransferFiles
                ' rebuilds), ToolTipText = id_referencia, blue = note ("#") entry.
                tvArchivosAdjuntos.Nodes.Add(dv(j)("nombre_archivo").ToString)
                ' id_referencia is read back from ToolTipText by RutaAdjunto to build the folder,
                ' and by the delete code to test ownership.
                tvArchivosAdjuntos.Nodes(j).ToolTipText = dv(j)("id_referencia").ToString
                ' The blue colour is the only note flag that RutaAdjunto and AbrirAdjunto test, so
                ' changing it changes how the node is treated.
                If dv(j)("titulo").ToString = "#" Then tvArchivosAdjuntos.Nodes(j).ForeColor = Color.Blue
                url_archivos_adjuntos(j) = dv(j)("url").ToString
                ' A link row keeps its address as nombre_archivo, with no url and no md5 (clsConcepto.AñadirArchivoAdjunto).
                If dv(j)("url").ToString = "" And dv(j)("md5").ToString = "" Then tvArchivosAdjuntos.Nodes(j).Tag = dv(j)("nombre_archivo").ToString
                ' idx is the key used to delete the row and to open its properties.
                idx_adjuntos(j) = CLng(dv(j)("idx"))
                ' Every node whose name matches becomes selected in turn, so with duplicate names
                ' the last match stays selected.
                If nombre <> "" And dv(j)("nombre_archivo").ToString = nombre Then
                    tvArchivosAdjuntos.SelectedNode = tvArchivosAdjuntos.Nodes(j)
                End If
            Next
        Catch ex As Exception
            ' After an error the arrays may be sized for more rows than the tree holds nodes.
            AddLog("frmAA.ActualizarAdjuntos: " & ex.Message)
        Finally
            cargando = False
        End Try
    End Sub

    ''' <summary>Full path of the file behind node j ("" for notes; for a link, a path built from its address, which names no file).</summary>
    Private Function RutaAdjunto(ByVal j As Integer) As String
        Dim nodo As TreeNode = tvArchivosAdjuntos.Nodes(j)
        If nodo.ForeColor = Color.Blue Then Return ""
        ' With rutaAdjuntos "R", id_referencia "12" and text "plano.pdf", the result is
        ' "R\12\plano.pdf".
        Return pmt.rutaAdjuntos & "\" & nodo.ToolTipText & "\" & nodo.Text
    End Function

    Private Sub AdjuntarArchivos(ByVal archivos As System.Collections.Specialized.StringCollection)
        Dim c As clsConcepto = ConceptoActual()
        Dim ultimo As String = ""
        If c Is Nothing Then
            MessageBox.Show("Seleccione antes la partida a la que desea adjuntar el archivo.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        frmMain.Cursor = Cursors.WaitCursor
        For Each archivo As String In archivos
            ' Paths that do not exist are skipped silently. ultimo keeps the file name of the last
            ' one added, so the refresh selects it.
            If ExisteArchivo(archivo) Then
                c.AñadirArchivoAdjunto(id_textolargo, archivo, 0, "", "")
                ultimo = System.IO.Path.GetFileName(archivo)
            End If
        Next
        ' This runs once after the loop, even when no file was added.
        NuevoCambio("")
        frmMain.Cursor = Cursors.Default
        ActualizarAdjuntos(ultimo)
    End Sub

    Private Sub btAA_AdjuntarArchivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAA_AdjuntarArchivo.Click
        Try
            ofdAdjuntar.Multiselect = True
            ' The name is cleared so the dialog does not offer the previous choice. Cancel leaves
            ' without any change.
            ofdAdjuntar.FileName = ""
            If ofdAdjuntar.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            Dim archivos As New System.Collections.Specialized.StringCollection
            archivos.AddRange(ofdAdjuntar.FileNames)
            AdjuntarArchivos(archivos)
        Catch ex As Exception
            ' The cursor is reset here because AdjuntarArchivos can throw after setting the wait
            ' cursor.
            frmMain.Cursor = Cursors.Default
            AddLog("frmAA.btAA_AdjuntarArchivo_Click: " & ex.Message)
            MessageBox.Show("No se pudo adjuntar el archivo. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub btAA_Pegar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAA_Pegar.Click
        ' Files come through the clipboard (frmMain drops them there); plain text becomes a note.
        Try
            ' The file list is tested before text, so a clipboard holding both attaches the files.
            If Clipboard.ContainsFileDropList Then
                AdjuntarArchivos(Clipboard.GetFileDropList)
            ElseIf Clipboard.ContainsText Then
                Dim c As clsConcepto = ConceptoActual()
                If c Is Nothing Then Exit Sub
                ' The title "#" makes this row a note. The refresh below selects it only if the
                ' clipboard text is stored as its nombre_archivo.
                c.AñadirArchivoAdjunto(id_textolargo, Clipboard.GetText, 0, "#", "")
                NuevoCambio("")
                ActualizarAdjuntos(Clipboard.GetText)
            End If
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmAA.btAA_Pegar_Click: " & ex.Message)
            MessageBox.Show("No se pudo adjuntar el archivo. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub btAA_Abrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAA_Abrir.Click
        AbrirAdjunto()
    End Sub

    Private Sub tvArchivosAdjuntos_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvArchivosAdjuntos.NodeMouseDoubleClick
        ' The clicked node is selected first, so AbrirAdjunto acts on it rather than on the
        ' previous selection.
        tvArchivosAdjuntos.SelectedNode = e.Node
        AbrirAdjunto()
    End Sub

    Private Sub AbrirAdjunto()
        Try
            If tvArchivosAdjuntos.SelectedNode Is Nothing Then Exit Sub
            Dim j As Integer = tvArchivosAdjuntos.SelectedNode.Index
            Dim ruta As String = RutaAdjunto(j)
            ' The cases are tried in order: show a note's text, run the local file, open the url,
            ' then open the address kept in Tag. A link row has no url, so it reaches the Tag case
            ' once its built path is not found.
            If tvArchivosAdjuntos.Nodes(j).ForeColor = Color.Blue Then
                MessageBox.Show(tvArchivosAdjuntos.Nodes(j).Text, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf ExisteArchivo(ruta) Then
                EjecutarArchivo(ruta)
            ElseIf url_archivos_adjuntos(j) <> "" Then
                Run_Explorer(url_archivos_adjuntos(j), "", "")
            ElseIf tvArchivosAdjuntos.Nodes(j).Tag IsNot Nothing Then
                Run_Explorer(tvArchivosAdjuntos.Nodes(j).Tag, "", "")
            Else
                MessageBox.Show("No se encuentra el archivo " & ruta, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            AddLog("frmAA.AbrirAdjunto: " & ex.Message)
        End Try
    End Sub

    Private Sub btAA_Eliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAA_Eliminar.Click
        ' Deletes the checked entries, or the selected one when none is checked. A file is removed
        ' from disk only when no other entry still refers to it.
        Try
            ' Checked nodes take precedence. The selected node is used only when none is checked.
            Dim borrar As New List(Of Integer)
            For j As Integer = 0 To tvArchivosAdjuntos.Nodes.Count - 1
                If tvArchivosAdjuntos.Nodes(j).Checked Then borrar.Add(j)
            Next
            If borrar.Count = 0 And tvArchivosAdjuntos.SelectedNode IsNot Nothing Then borrar.Add(tvArchivosAdjuntos.SelectedNode.Index)
            If borrar.Count = 0 Then Exit Sub
            If MessageBox.Show("¿Desea eliminar los archivos adjuntos seleccionados?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

            ' The tree is not rebuilt until after the loop, so the indices in borrar still point
            ' at the right nodes and array entries.
            For Each j As Integer In borrar
                ' The path is taken before the row is deleted. It is "" for notes, which skips the
                ' file step.
                Dim ruta As String = RutaAdjunto(j)
                Dim cmd As New OleDbCommand("DELETE FROM Adjuntos WHERE [idx]=?", pmt.cnn)
                cmd.Parameters.AddWithValue("@idx", idx_adjuntos(j))
                cmd.ExecuteNonQuery()
                If ruta <> "" Then
                    ' Only the owner's copy is removed, and only when no other concept shares it.
                    If CLng(tvArchivosAdjuntos.Nodes(j).ToolTipText) = id_textolargo AndAlso _
                       Not pmt.ExistenReferenciasAA(id_textolargo, tvArchivosAdjuntos.Nodes(j).Text) Then
                        EliminarArchivo(ruta)
                    End If
                End If
            Next
            ' This runs after the deletes made directly through pmt.cnn, before the change is
            ' recorded and the tree is rebuilt.
            pmt.ClearDataSet("Adjuntos")
            NuevoCambio("")
            ActualizarAdjuntos("")
        Catch ex As Exception
            AddLog("frmAA.btAA_Eliminar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub btAA_URL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAA_URL.Click
        ' This is the same concept check as the other add paths; without a concept the button does
        ' nothing.
        If ConceptoActual() Is Nothing Then Exit Sub
        frmDownloadURL.Show()
    End Sub

    Private Sub btAA_Transferir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAA_Transferir.Click
        ' The loop stops at the first checked node. The form is shown once and is not passed the
        ' checked entries.
        For j As Integer = 0 To tvArchivosAdjuntos.Nodes.Count - 1
            If tvArchivosAdjuntos.Nodes(j).Checked Then
                frmTransferFiles.Show()
                Exit Sub
            End If
        Next
        MessageBox.Show("Marque antes los archivos que desea copiar.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub btAA_Propiedades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAA_Propiedades.Click
        If tvArchivosAdjuntos.SelectedNode Is Nothing Then Exit Sub
        ' The form is shown before it is given the idx of the selected node's row.
        frmPropsAA.Show()
        frmPropsAA.CargarAdjunto(idx_adjuntos(tvArchivosAdjuntos.SelectedNode.Index))
    End Sub

    '----- Notas de la partida actual
    Private Sub tbObservaciones_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbObservaciones.TextChanged
        ' Text set by the grids when the row changes is not an edit.
        If tbObservaciones.Focused And Not Me.Text.EndsWith("*") Then Me.Text &= " *"
    End Sub

    ''' <summary>
    ''' Leaving the box saves the notes; closing the panel saves them too.
    ''' </summary>
    Private Sub tbObservaciones_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbObservaciones.Leave
        GuardarNotas()
    End Sub

    Private Sub GuardarNotas()
        Try
            ' The " *" suffix on the title is the unsaved-edit flag; without it nothing is
            ' written.
            If Not Me.Text.EndsWith("*") Then Exit Sub
            ' The flag is cleared before the line checks, so an edit made when there is no current
            ' line is dropped.
            Me.Text = Me.Text.Replace(" *", "")
            If pmt Is Nothing Or frmGrid1.id_linea_actual <= 0 Then Exit Sub
            If Not pmt.ExistePartida(frmGrid1.id_linea_actual) Then Exit Sub
            Dim pt As clsPartida = pmt.Partida(frmGrid1.id_linea_actual)
            ' The notes are written only when they differ from the stored ones.
            ' NuevoCambio("frmGrid1") is called before the value changes, and UpdateDataSet then
            ' saves the Descomposiciones data.
            If pt.GetDataString("notas") <> tbObservaciones.Text Then
                NuevoCambio("frmGrid1")
                pt.SetDataString("notas", tbObservaciones.Text)
                pmt.UpdateDataSet("Descomposiciones")
            End If
        Catch ex As Exception
            AddLog("frmAA.GuardarNotas: " & ex.Message)
        End Try
    End Sub
End Class
