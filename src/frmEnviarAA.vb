' Shows the file names of the attachments stored for the concept selected in
' frmViewBase.tvPrecios, lets the user tick some of them, and on send inserts an item from that
' concept and attaches the ticked files to a concept looked up in pmt. Load fills tvAdjuntos from
' the Adjuntos rows ordered by posicion, and btEnviar_Click re-reads the same rows in the same
' order and pairs row i with node i, so both queries must keep the same filter and ordering.
' During the insert the user setting confCopiarAA is forced to "NO" and then restored, also in the
' error path.
Option Explicit On
Option Strict On
Imports C1.Win.C1FlexGrid

Imports System.Data
Imports System.Data.OleDb


Public Class frmEnviarAA

    ''' <summary>
    ''' Runs on every close, including those in both error handlers, so ActivarEntorno follows the
    ''' DesactivarEntorno call made in Load.
    ''' </summary>
    Private Sub frmEnviarAA_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call modTools.ActivarEntorno()
    End Sub
    ''' <summary>
    ''' The concept id comes from the Tag of the selected node in frmViewBase.tvPrecios; with no
    ''' selection the conversion throws, which is logged and closes the form.
    ''' </summary>
    Private Sub frmEnviarAA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try


            Me.MdiParent = frmMain
            DesactivarEntorno()

            Me.tvAdjuntos.Nodes.Clear()

            'ParId
            Dim id_concepto As Long = CLng(frmViewBase.tvPrecios.SelectedNode.Tag)


            'concepto con archivos adjuntos
            Dim concepto As clsConcepto = db_pmt.Concepto(id_concepto)


            'lista de archivos a adjuntar de destino
            Dim strSql As String = "SELECT nombre_archivo FROM Adjuntos WHERE  [id_concepto]=" & id_concepto & " ORDER BY [posicion];"
            Dim cmd As New OleDbCommand(strSql, db_pmt.cnn)
            Dim miAdaptador As New OleDbDataAdapter(cmd)
            Dim miDataSet As New DataSet()
            miAdaptador.Fill(miDataSet, "Adjuntos")

            ' Creo un nodo , le doy un valor y lo añado al nodo raìz
            Dim dv As New DataView(miDataSet.Tables("Adjuntos"))
            Dim index As Integer

            Dim nom_archivo As String
            ' One root node per row, in posicion order; the node index is the only link
            ' btEnviar_Click has back to its row.
            For index = 0 To dv.Count - 1

                nom_archivo = CStr(dv(index).Item("nombre_archivo"))
                Me.tvAdjuntos.Nodes.Add(nom_archivo)


            Next

            Me.Text = " " & concepto.GetDataCodigo

            Me.Show()
            ' Timer1_Tick switches the timer off on its first tick, so the form is brought to the
            ' front just once after showing.
            Timer1.Enabled = True

        Catch ex As Exception
            AddLog("frmEnviarAA.Load: " & ex.Message)

            Me.Close()
            Exit Sub
        End Try

    End Sub

    Private Sub btEnviar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEnviar.Click
        ' **** botón enviar  ****
        ' -----------------------
        Dim saveCopiarAA As String

        Try

            'leer configuración copiar AA al crear partidas
            saveCopiarAA = GetSetting("NORNEDOR", "CfgUser", "confCopiarAA", "SI")
            'desactivo temporalmente el copiar AA al crear nuevas partidas
            SaveSetting("NORNEDOR", "CfgUser", "confCopiarAA", "NO")

            '------------------------------------------------------
            If Me.cbTodos.Checked Then
                ' EnviarTodosAA is stored only when both boxes are ticked; nothing here ever sets
                ' it back.
                If Me.cbNoPreguntar.Checked = True Then
                    SaveSetting("NORNEDOR", "CfgUser", "EnviarTodosAA", "SI")
                End If
            End If

            'insert partida
            Dim id_concepto As Long = CLng(frmViewBase.tvPrecios.SelectedNode.Tag)
            ' Runs while confCopiarAA reads "NO"; the old value is written back right after,
            ' before the attachments are copied.
            frmViewBase.Insertar1(id_concepto)


            ' ****************
            'ultima partida
            Dim concepto_idx As clsConcepto = db_pmt.Concepto(id_concepto)
            Dim codigo As String = concepto_idx.GetDataCodigo
            'restaurar configuración copiar AA
            SaveSetting("NORNEDOR", "CfgUser", "confCopiarAA", saveCopiarAA)
            ' The code read from db_pmt is looked up in pmt, and that concept is the one receiving
            ' the attachments.
            Dim concepto As clsConcepto = pmt.Concepto(codigo)

            ' crear ruta destino
            Dim id_padre As Long = concepto.GetDataLong("idx")

            'resgistro activativo de la lista de archivos disponibles para el concepto enviar
            Dim strSql As String = "SELECT * FROM Adjuntos WHERE  [id_concepto]=" & id_concepto & " ORDER BY [posicion];"
            Dim cmd As New OleDbCommand(strSql, db_pmt.cnn)
            Dim miAdaptador As New OleDbDataAdapter(cmd)
            Dim miDataSet As New DataSet()
            miAdaptador.Fill(miDataSet, "Adjuntos")

            Dim dv As New DataView(miDataSet.Tables("Adjuntos"))

            Dim index As Integer
            Dim nom_archivo As String
            Dim origen As String
            Dim id_referencia As Long
            Dim tit_archivo As String
            Dim link As String

            ' Row index and node index are matched one to one; a row is copied only when the node
            ' at the same position is ticked.
            For index = 0 To dv.Count - 1

                If Me.tvAdjuntos.Nodes(index).Checked Then

                    nom_archivo = CStr(dv(index).Item("nombre_archivo"))
                    tit_archivo = CStr(dv(index).Item("titulo"))
                    id_referencia = CLng(dv(index).Item("id_referencia"))
                    '

                    If tit_archivo = "#" Then
                        'Archivos obtenidos de v9 versiones anteriores con id_referencia=0
                        origen = nom_archivo
                        link = ""
                    Else
                        origen = db_pmt.rutaAdjuntos & "\" & id_referencia & "\" & nom_archivo
                        link = CStr(dv(index).Item("url"))

                    End If

                    ' partida copia
                    Call concepto.AñadirArchivoAdjunto(0, origen, 0, tit_archivo, link)

                End If
            Next

            Dim visibleRectangle As Rectangle = My.Computer.Screen.WorkingArea

            ' On a working area 1024 pixels wide or less, the type columns are turned off in the
            ' menu, the stored option and con_columnas_tipo, but only if they were on.
            If visibleRectangle.Width <= 1024 Then
                If frmMain.mnuViewColsTipo.Checked Then
                    frmMain.mnuViewColsTipo.Checked = False
                    pmt.SetOtrosDatos("con_columnas_tipo", "NO")
                    con_columnas_tipo = False
                End If

            End If

            pmt.SetOtrosDatos("showAA", "SI")


            ' In chapter view only imp_tipo follows con_columnas_tipo; otherwise cant_tipo does as
            ' well. The column widths are recomputed afterwards.
            If frmGrid1.vista_capitulos Then
                frmGrid1.FlexGrid.Cols("imp_tipo").Visible = con_columnas_tipo
            Else
                frmGrid1.FlexGrid.Cols("cant_tipo").Visible = con_columnas_tipo
                frmGrid1.FlexGrid.Cols("imp_tipo").Visible = con_columnas_tipo
            End If

            frmGrid1.ConfigurarAnchoColumnas()

            Me.Close()

        Catch ex As Exception
            AddLog("frmEnviarAA.btEnviar_Click: " & ex.Message)
            'restaurar configuración copiar AA
            If saveCopiarAA IsNot Nothing Then
                SaveSetting("NORNEDOR", "CfgUser", "confCopiarAA", saveCopiarAA)
            End If
            Me.Close()

            MessageBox.Show("Se produjo un error al ejecutar la operación. Consulte al servicio técnico.")
            Exit Sub

        End Try

    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Every click resets cbTodos, and its CheckedChanged handler then clears and disables
    ''' cbNoPreguntar. With Shift, the checks become the inclusive range from the first ticked node
    ''' to the clicked node, in either direction. With no node ticked the range starts at 0. For
    ''' example, with node 2 ticked, a click on node 5 ticks nodes 2 to 5. With Ctrl, the clicked
    ''' node is added to the existing checks. A plain click leaves only the clicked node ticked.
    ''' </summary>
    Private Sub tvAdjuntos_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAdjuntos.AfterSelect

        Dim index1 As Integer
        Dim index As Integer
        Dim desde_index As Integer = 0

        Me.cbTodos.Checked = False

        'selecciona todos los nodos marcados de dentro al punto pulsado
        If My.Computer.Keyboard.ShiftKeyDown Then

            For index1 = 0 To Me.tvAdjuntos.Nodes.Count - 1
                If Me.tvAdjuntos.Nodes(index1).Checked Then
                    desde_index = index1
                    Exit For
                End If
            Next

            'deseleccionar todos
            For index1 = 0 To Me.tvAdjuntos.Nodes.Count - 1
                Me.tvAdjuntos.Nodes(index1).Checked = False
            Next

            'hasta donde está marcado
            If desde_index = e.Node.Index Then
                e.Node.Checked = True
            ElseIf desde_index < e.Node.Index Then
                'hacia abajo
                For index = desde_index To e.Node.Index
                    Me.tvAdjuntos.Nodes(index).Checked = True

                Next
            Else

                For index = e.Node.Index To desde_index
                    Me.tvAdjuntos.Nodes(index).Checked = True

                Next
            End If

        Else

            If Not My.Computer.Keyboard.CtrlKeyDown Then
                'deseleccionar todos
                For index1 = 0 To Me.tvAdjuntos.Nodes.Count - 1
                    Me.tvAdjuntos.Nodes(index1).Checked = False
                Next
            End If
            'multicheck
            e.Node.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the box state to every node, so ticking it selects all attachments and unticking it
    ''' clears them all.
    ''' </summary>
    Private Sub cbTodos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTodos.Click
        Dim index As Integer

        If Me.cbTodos.Checked Then
            For index = 0 To Me.tvAdjuntos.Nodes.Count - 1
                Me.tvAdjuntos.Nodes(index).Checked = True
            Next
        Else
            For index = 0 To Me.tvAdjuntos.Nodes.Count - 1
                Me.tvAdjuntos.Nodes(index).Checked = False
            Next
        End If
    End Sub


    ''' <summary>
    ''' The stored value is the inverse of the box: ticked stores "NO" and unticked stores "SI".
    ''' </summary>
    Private Sub cbEnviarAA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbEnviarAA.Click

        If Me.cbEnviarAA.Checked Then
            pmt.SetOtrosDatos("confEnviarAA", "NO")

        Else
            pmt.SetOtrosDatos("confEnviarAA", "SI")
        End If

    End Sub


    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' cbNoPreguntar can only be used while cbTodos is ticked, and unticking cbTodos clears it.
    ''' This keeps btEnviar_Click from saving EnviarTodosAA unless both boxes are ticked.
    ''' </summary>
    Private Sub cbTodos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTodos.CheckedChanged
        If Me.cbTodos.Checked Then
            Me.cbNoPreguntar.Enabled = True
        Else
            Me.cbNoPreguntar.Checked = False
            Me.cbNoPreguntar.Enabled = False
        End If
    End Sub
End Class
