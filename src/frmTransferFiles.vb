' Copies the attachments checked in frmAA's tree onto other concepts: siblings listed from the
' grid, children from the current concept's breakdown, its parent, and concepts picked by a code
' pattern. Load fills the two check trees from frmGrid1 and pmt and disables the environment and
' the edit menus, and FormClosed turns them back on, so the two must stay paired.
' btTrasmitir_Click runs the same per-node routine for each target group and filters targets by
' the short-text mask, either in memory through CumpleMascara or in a LIKE query. The
' transfiriendo flag, set only during the query-driven loop, blocks closing and a second click
' while DoEvents lets the window keep working.
Imports System.Data.OleDb

Public Class frmTransferFiles

    ''' <summary>
    ''' True only while the code-pattern loop runs. FormClosing cancels any close and
    ''' btTrasmitir_Click returns at once while it is set, because that loop calls DoEvents and the
    ''' form keeps receiving input.
    ''' </summary>
    Private transfiriendo As Boolean = False

    ''' <summary>
    ''' Reverses what Load set up: re-enables the three edit menu entries, reactivates the
    ''' environment and returns focus to the grid.
    ''' </summary>
    Private Sub frmTransferFiles_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        frmMain.mnuEditCut.Enabled = True
        frmMain.mnuEditCopy.Enabled = True
        frmMain.mnuEditPaste.Enabled = True
        ActivarEntorno()
        frmGrid1.FlexGrid.Focus()
    End Sub

    Private Sub frmTransferFiles_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused only while transfiriendo is set; the error path of btTrasmitir_Click
        ' clears it before calling Close so that call is not cancelled.
        If transfiriendo Then e.Cancel = True
    End Sub

    Private Sub frmTransferFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.MdiParent = frmMain
            ' Placement depends on the user setting confRellenarVacios, read with "NO" as default.
            ' With "NO" the form sits at the left edge just below the last visible grid row; for
            ' example BottomRow 5 whose row Top is 120 gives Top 170. Past row 20 it is fixed at
            ' 200 instead. Any other value puts it at a fixed spot to the right.
            If GetSetting("NORNEDOR", "CfgUser", "confRellenarVacios", "NO") = "NO" Then
                If frmGrid1.FlexGrid.BottomRow > 20 Then
                    Me.Top = 200
                Else
                    Me.Top = frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.BottomRow).Top + 50
                End If
                Me.Left = 15
            Else
                Me.Top = 30
                Me.Left = 440
            End If
            ' The environment and the cut, copy and paste menus stay disabled while the form is
            ' open; FormClosed undoes each of these steps.
            DesactivarEntorno()
            frmMain.mnuEditCut.Enabled = False
            frmMain.mnuEditCopy.Enabled = False
            frmMain.mnuEditPaste.Enabled = False

            ' Both lists are rebuilt on each load, so their contents follow the grid and breakdown
            ' as they are at that moment.
            tvHermanos.Nodes.Clear()
            tvHijos.Nodes.Clear()

            Dim cdgConcepto, cdgHermano, cdgHijo As String
            Dim pmtConcepto As clsConcepto
            Dim pmtConcepto_descomposicion As clsDescomposicion
            'hermanos
            Dim idxHijo As Long
            Dim i As Integer

            ' The concept on the grid's current row is the source whose relatives are listed.
            cdgConcepto = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "codigo")
            ' Siblings are the codes in grid rows 2 to Count-2, so the first two rows and the last
            ' row are never offered; empty codes and the current concept's own code are skipped.
            ' Duplicate codes in the grid give duplicate nodes.
            For i = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                cdgHermano = frmGrid1.FlexGrid.GetDataDisplay(i, "codigo")
                If cdgHermano <> "" And cdgHermano <> cdgConcepto Then
                    tvHermanos.Nodes.Add(cdgHermano)
                End If
            Next
            '-------------------------
            'hijos
            pmtConcepto = pmt.Concepto(cdgConcepto)
            ' Children come from the current concept's breakdown: each row's "hijo" value is a
            ' concept index, turned into its code so the node text matches the lookups by code in
            ' btTrasmitir_Click. With zero children the list stays empty.
            pmtConcepto_descomposicion = pmtConcepto.Descomposicion
            If pmtConcepto_descomposicion.numeroHijos > 0 Then
                For i = 0 To pmtConcepto_descomposicion.numeroHijos - 1
                    ' The "hijo" value goes through ToString and is implicitly converted back to
                    ' Long, so a non-numeric value raises an error that ends in the Catch below.
                    idxHijo = pmtConcepto_descomposicion.data_view(i).Item("hijo").ToString
                    cdgHijo = pmt.Concepto(idxHijo).GetDataCodigo
                    tvHijos.Nodes.Add(cdgHijo)
                Next
            End If
            '---------------------------
            'padre
            If ruta_grid1 = "/" Then
                ' A path of "/" means the grid shows the top level, where there is no parent, so
                ' the parent option cannot be checked.
                cbPadre.Enabled = False
            Else
                ' The last node of the grid path is the parent's index; its code goes into the
                ' checkbox caption so the user sees which concept will receive the files.
                Dim idxConceptoPadre As Long = GetLastNode(ruta_grid1)
                Dim cdgPadre As String = pmt.Concepto(idxConceptoPadre).GetDataCodigo
                cbPadre.Text = "Padre (" & cdgPadre & ")"
            End If
            '------------------
        Catch ex As Exception
            ' Any failure while filling the lists closes the form and logs the message.
            Me.Close()
            AddLog("frmTransferFiles.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btTrasmitir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTrasmitir.Click
        ' Ignores clicks that arrive through DoEvents while the code-pattern loop is still
        ' running.
        If transfiriendo Then Exit Sub
        Try
            Dim idx_ca_str As String
            Dim pmtConcepto As clsConcepto
            Dim dtvLista As DataView
            Dim ok As Boolean
            Dim i As Integer
            Dim idx As Long
            Dim ruta_archivo, ruta_rel As String
            Dim mascara_codigo, codigoConcepto, sql As String
            Dim idxConcepto As Long
            Dim j As Integer
            Dim mascara As String
            Dim posicion As Integer
            Dim args() As String
            Dim url_rel As String
            Dim ord_alf As String
            Dim textocorto As String
            ' posicion is passed unchanged to every AñadirArchivoAdjunto call of this click: 1
            ' when cbPosicion1 is checked, otherwise 0.
            If cbPosicion1.Checked Then
                posicion = 1
            Else
                posicion = 0
            End If
            ' Wildcards become SQL LIKE wildcards, for example "mur*" becomes "MUR%". Outside the
            ' LIKE query the mask is matched with the same wildcards against the upper-cased short text.
            mascara = tbMascara.Text.ToUpper.Replace("*", "%").Replace("?", "_")

            ' Called once, before any attachment is added, so every addition made by this click
            ' comes after it.
            NuevoCambio("")

            idx_ca_str = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "codigo")

            ' Each checked sibling is a target. Its short text is upper-cased before
            ' CumpleMascara, which also upper-cases the pattern, so the mask check ignores case;
            ' an empty mask lets every checked target through.
            For i = 0 To tvHermanos.Nodes.Count - 1
                If tvHermanos.Nodes.Item(i).Checked Then
                    codigoConcepto = tvHermanos.Nodes.Item(i).Text
                    pmtConcepto = pmt.Concepto(codigoConcepto)
                    idxConcepto = pmtConcepto.GetDataLong("idx")
                    textocorto = pmtConcepto.GetDataTextoCorto.ToUpper
                    If mascara <> "" Then
                        ok = CumpleMascara(textocorto)
                    Else
                        ok = True
                    End If
                    If ok Then
                        ' Every checked node of frmAA's attachment tree is added to the target, in
                        ' tree order. idx starts as the number held in the node's ToolTipText,
                        ' which CLng must be able to parse, and it names the folder in the file
                        ' path.
                        For j = 0 To frmAA.tvArchivosAdjuntos.Nodes.Count - 1
                            If frmAA.tvArchivosAdjuntos.Nodes.Item(j).Checked Then
                                idx = CLng(frmAA.tvArchivosAdjuntos.Nodes.Item(j).ToolTipText)
                                ruta_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Text
                                ' A blue node is an "#" entry. It is attached under the target's
                                ' own index, with its text used as is and no URL. A link node
                                ' (frmAA keeps its address in the Tag) goes as the same link: no
                                ' path, and the address as URL. Any other node becomes a path such
                                ' as rutaAdjuntos "C:\Adj", index 42, "plano.pdf" giving
                                ' "C:\Adj\42\plano.pdf".
                                If frmAA.tvArchivosAdjuntos.Nodes.Item(j).ForeColor = Color.Blue Then
                                    ord_alf = "#"
                                Else
                                    ord_alf = ""
                                End If
                                If ord_alf = "#" Then
                                    idx = idxConcepto
                                    url_rel = ""
                                    ruta_archivo = ruta_rel
                                ElseIf frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag IsNot Nothing Then
                                    ruta_archivo = ""
                                    url_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag
                                Else
                                    ' args mixes the Long idx with strings; it is converted to
                                    ' text when stored in the String array, and Concat then joins
                                    ' the pieces with backslashes.
                                    args = {pmt.rutaAdjuntos, "\", idx, "\", ruta_rel}
                                    ruta_archivo = String.Concat(args)
                                    url_rel = frmAA.url_archivos_adjuntos(j)
                                End If
                                ' The same values are built the same way in each of the five
                                ' target groups of this method, so a change to how a node maps to
                                ' an attachment has to be made in all five places.
                                pmtConcepto.AñadirArchivoAdjunto(idx, ruta_archivo, posicion, ord_alf, url_rel)
                            End If
                        Next
                    End If
                End If
            Next
            '-------------------------
            'hijos
            For i = 0 To tvHijos.Nodes.Count - 1
                ' Children are handled exactly like siblings; a concept listed and checked in both
                ' trees is passed to AñadirArchivoAdjunto once for each.
                If tvHijos.Nodes.Item(i).Checked Then
                    codigoConcepto = tvHijos.Nodes.Item(i).Text
                    pmtConcepto = pmt.Concepto(codigoConcepto)
                    idxConcepto = pmtConcepto.GetDataLong("idx")
                    textocorto = pmtConcepto.GetDataTextoCorto.ToUpper
                    If mascara <> "" Then
                        ok = CumpleMascara(textocorto)
                    Else
                        ok = True
                    End If
                    If ok Then
                        For j = 0 To frmAA.tvArchivosAdjuntos.Nodes.Count - 1
                            If frmAA.tvArchivosAdjuntos.Nodes.Item(j).Checked Then
                                idx = CLng(frmAA.tvArchivosAdjuntos.Nodes.Item(j).ToolTipText)
                                ruta_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Text
                                If frmAA.tvArchivosAdjuntos.Nodes.Item(j).ForeColor = Color.Blue Then
                                    ord_alf = "#"
                                Else
                                    ord_alf = ""
                                End If
                                If ord_alf = "#" Then
                                    idx = idxConcepto
                                    url_rel = ""
                                    ruta_archivo = ruta_rel
                                ElseIf frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag IsNot Nothing Then
                                    ruta_archivo = ""
                                    url_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag
                                Else
                                    args = {pmt.rutaAdjuntos, "\", idx, "\", ruta_rel}
                                    ruta_archivo = String.Concat(args)
                                    url_rel = frmAA.url_archivos_adjuntos(j)
                                End If
                                pmtConcepto.AñadirArchivoAdjunto(idx, ruta_archivo, posicion, ord_alf, url_rel)
                            End If
                        Next
                    End If
                End If
            Next
            '---------------------------
            'padre
            If cbPadre.Checked And ruta_grid1 <> "/" Then
                ' The index from the path is turned into a code and then back into a concept and
                ' its index, so the parent goes through the same code-based lookup as the other
                ' targets.
                idxConcepto = CLng(GetLastNode(ruta_grid1))
                codigoConcepto = pmt.Concepto(idxConcepto).GetDataCodigo
                pmtConcepto = pmt.Concepto(codigoConcepto)
                idxConcepto = pmtConcepto.GetDataLong("idx")
                textocorto = pmtConcepto.GetDataTextoCorto.ToUpper
                If mascara <> "" Then
                    ok = CumpleMascara(textocorto)
                Else
                    ok = True
                End If
                If ok Then
                    For j = 0 To frmAA.tvArchivosAdjuntos.Nodes.Count - 1
                        If frmAA.tvArchivosAdjuntos.Nodes.Item(j).Checked Then
                            idx = CLng(frmAA.tvArchivosAdjuntos.Nodes.Item(j).ToolTipText)
                            ruta_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Text
                            If frmAA.tvArchivosAdjuntos.Nodes.Item(j).ForeColor = Color.Blue Then
                                ord_alf = "#"
                            Else
                                ord_alf = ""
                            End If
                            If ord_alf = "#" Then
                                idx = idxConcepto
                                url_rel = ""
                                ruta_archivo = ruta_rel
                            ElseIf frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag IsNot Nothing Then
                                ruta_archivo = ""
                                url_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag
                            Else
                                args = {pmt.rutaAdjuntos, "\", idx, "\", ruta_rel}
                                ruta_archivo = String.Concat(args)
                                url_rel = frmAA.url_archivos_adjuntos(j)
                            End If
                            pmtConcepto.AñadirArchivoAdjunto(idx, ruta_archivo, posicion, ord_alf, url_rel)
                        End If
                    Next
                End If
            End If
            '------------------------
            'concepto determinado
            mascara_codigo = tbCodigo.Text.Replace("*", "%").Replace("?", "_")
            ' tbCodigo picks targets by code. A '*' or a literal '%' sends it to the database
            ' query; otherwise the text as typed must name an existing concept. Unlike the
            ' short-text mask, the code pattern is not upper-cased.
            If mascara_codigo <> "" Then
                If mascara_codigo.Contains("%") Then
                    If mascara <> "" Then
                        ' The mask is applied here by the database, not by the in-memory
                        ' check used elsewhere.
                        sql = "SELECT idx FROM Conceptos WHERE ([codigo] LIKE ?) AND ([textocorto] LIKE ?) ORDER BY codigo"
                    Else
                        sql = "SELECT idx FROM Conceptos WHERE ([codigo] LIKE ?) ORDER BY codigo"
                    End If
                    ' OleDb binds the ? placeholders by position, not by name, so the parameters
                    ' are added in the order they appear in the SQL: the code pattern first, then
                    ' the short-text pattern only when the second placeholder exists.
                    Dim cmd As New OleDbCommand(sql, pmt.cnn)
                    cmd.Parameters.AddWithValue("@codigo", mascara_codigo)
                    If mascara <> "" Then
                        ' The mask gets '%' on both sides so it matches anywhere in the short
                        ' text, as the surrounding '*' does in CumpleMascara; for example "MUR%"
                        ' becomes "%MUR%%".
                        cmd.Parameters.AddWithValue("@textocorto", "%" & mascara & "%")
                    End If
                    Dim da As New OleDbDataAdapter(cmd)
                    Dim ds As New DataSet
                    da.Fill(ds, "Conceptos")
                    ' Rows come ordered by codigo, so attachments are added to the matching
                    ' concepts in code order.
                    dtvLista = New DataView(ds.Tables("Conceptos"))
                    frmMain.Cursor = Cursors.WaitCursor
                    ' The flag and wait cursor cover only this loop; the Catch resets both if an
                    ' error ends it early.
                    transfiriendo = True
                    For i = 0 To dtvLista.Count - 1
                        ' Targets from the query are looked up by index and not checked again with
                        ' CumpleMascara, because the query has already applied the mask.
                        idxConcepto = CLng(dtvLista.Item(i).Item("idx"))
                        pmtConcepto = pmt.Concepto(idxConcepto)
                        For j = 0 To frmAA.tvArchivosAdjuntos.Nodes.Count - 1
                            If frmAA.tvArchivosAdjuntos.Nodes.Item(j).Checked Then
                                idx = CLng(frmAA.tvArchivosAdjuntos.Nodes.Item(j).ToolTipText)
                                ruta_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Text
                                If frmAA.tvArchivosAdjuntos.Nodes.Item(j).ForeColor = Color.Blue Then
                                    ord_alf = "#"
                                Else
                                    ord_alf = ""
                                End If
                                If ord_alf = "#" Then
                                    idx = idxConcepto
                                    url_rel = ""
                                    ruta_archivo = ruta_rel
                                ElseIf frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag IsNot Nothing Then
                                    ruta_archivo = ""
                                    url_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag
                                Else
                                    args = {pmt.rutaAdjuntos, "\", idx, "\", ruta_rel}
                                    ruta_archivo = String.Concat(args)
                                    url_rel = frmAA.url_archivos_adjuntos(j)
                                End If
                                pmtConcepto.AñadirArchivoAdjunto(idx, ruta_archivo, posicion, ord_alf, url_rel)
                            End If
                        Next
                        ' DoEvents lets the window repaint and handle input between concepts,
                        ' which is why transfiriendo must block closing and re-entry.
                        My.Application.DoEvents()
                    Next
                    transfiriendo = False
                    frmMain.Cursor = Cursors.Default
                Else
                    ' Without a '%' the code must match an existing concept exactly; an unknown
                    ' code adds nothing and raises no error.
                    If pmt.ExisteConcepto(tbCodigo.Text) Then
                        pmtConcepto = pmt.Concepto(tbCodigo.Text)
                        idxConcepto = pmtConcepto.GetDataLong("idx")
                        textocorto = pmtConcepto.GetDataTextoCorto.ToUpper
                        If mascara <> "" Then
                            ok = CumpleMascara(textocorto)
                        Else
                            ok = True
                        End If
                        If ok Then
                            For j = 0 To frmAA.tvArchivosAdjuntos.Nodes.Count - 1
                                If frmAA.tvArchivosAdjuntos.Nodes.Item(j).Checked Then
                                    idx = CLng(frmAA.tvArchivosAdjuntos.Nodes.Item(j).ToolTipText)
                                    ruta_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Text
                                    If frmAA.tvArchivosAdjuntos.Nodes.Item(j).ForeColor = Color.Blue Then
                                        ord_alf = "#"
                                    Else
                                        ord_alf = ""
                                    End If
                                    If ord_alf = "#" Then
                                        idx = idxConcepto
                                        url_rel = ""
                                        ruta_archivo = ruta_rel
                                    ElseIf frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag IsNot Nothing Then
                                        ruta_archivo = ""
                                        url_rel = frmAA.tvArchivosAdjuntos.Nodes.Item(j).Tag
                                    Else
                                        args = {pmt.rutaAdjuntos, "\", idx, "\", ruta_rel}
                                        ruta_archivo = String.Concat(args)
                                        url_rel = frmAA.url_archivos_adjuntos(j)
                                    End If
                                    pmtConcepto.AñadirArchivoAdjunto(idx, ruta_archivo, posicion, ord_alf, url_rel)
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            '----------------------------

            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
            ' Closing after the grid refresh above runs FormClosed, which re-enables the
            ' environment and moves focus back to the grid.
            Me.Close()

        Catch ex As Exception
            ' The flag is cleared before Close so FormClosing does not cancel it, and the cursor
            ' is reset in case the error struck inside the code-pattern loop. Nothing added before
            ' the error is undone here.
            transfiriendo = False
            frmMain.Cursor = Cursors.Default
            Me.Close()
            AddLog("frmMultiply.btTrasmitir_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Tests the short-text mask as the user typed it with the Like operator, so '*' and '?' keep
    ''' their wildcard meaning. In Like, '[' opens a character list and '#' matches a digit, so both
    ''' are bracketed to match literally; for example "A#1" becomes "A[#]1" and matches "XA#1Y". The
    ''' surrounding '*' makes it a contains test. Callers pass upper-cased text.
    ''' </summary>
    Private Function CumpleMascara(ByVal texto As String) As Boolean
        Dim patron As String = tbMascara.Text.ToUpper.Replace("[", "[[]").Replace("#", "[#]")
        Return texto Like "*" & patron & "*"
    End Function


    Private Sub tvHermanos_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvHermanos.AfterSelect
        Dim i As Integer

        ' Shift selects a range: it starts at the first checked node, or index 0 when none is
        ' checked, clears all checks and then checks every node between that start and the clicked
        ' one, inclusive. For example first checked 2 and a click on 5 leaves 2 to 5 checked.
        If My.Computer.Keyboard.ShiftKeyDown Then
            Dim i_first As Integer = 0
            For i = 0 To Me.tvHermanos.Nodes.Count - 1
                If Me.tvHermanos.Nodes(i).Checked Then
                    i_first = i
                    Exit For
                End If
            Next
            For i = 0 To Me.tvHermanos.Nodes.Count - 1
                Me.tvHermanos.Nodes(i).Checked = False
            Next
            If i_first = e.Node.Index Then
                e.Node.Checked = True
            ElseIf i_first < e.Node.Index Then
                For i = i_first To e.Node.Index
                    Me.tvHermanos.Nodes(i).Checked = True
                Next
            Else
                For i = e.Node.Index To i_first
                    Me.tvHermanos.Nodes(i).Checked = True
                Next
            End If
        Else
            ' Ctrl adds the clicked node to the existing checks; a plain click leaves it as the
            ' only checked node.
            If Not My.Computer.Keyboard.CtrlKeyDown Then
                For i = 0 To Me.tvHermanos.Nodes.Count - 1
                    Me.tvHermanos.Nodes(i).Checked = False
                Next
            End If
            e.Node.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Same selection rules as tvHermanos_AfterSelect, applied to the children list.
    ''' </summary>
    Private Sub tvHijos_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvHijos.AfterSelect
        Dim i As Integer

        If My.Computer.Keyboard.ShiftKeyDown Then
            Dim i_first As Integer = 0
            For i = 0 To Me.tvHijos.Nodes.Count - 1
                If Me.tvHijos.Nodes(i).Checked Then
                    i_first = i
                    Exit For
                End If
            Next
            For i = 0 To Me.tvHijos.Nodes.Count - 1
                Me.tvHijos.Nodes(i).Checked = False
            Next
            If i_first = e.Node.Index Then
                e.Node.Checked = True
            ElseIf i_first < e.Node.Index Then
                For i = i_first To e.Node.Index
                    Me.tvHijos.Nodes(i).Checked = True
                Next
            Else
                For i = e.Node.Index To i_first
                    Me.tvHijos.Nodes(i).Checked = True
                Next
            End If
        Else
            If Not My.Computer.Keyboard.CtrlKeyDown Then
                For i = 0 To Me.tvHijos.Nodes.Count - 1
                    Me.tvHijos.Nodes(i).Checked = False
                Next
            End If
            e.Node.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Toggles all siblings: if any node is unchecked, all become checked; only when every node is
    ''' already checked are they all cleared. An empty list is left as it is.
    ''' </summary>
    Private Sub checkHermanos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkHermanos.Click
        Dim selectUnchecked As Boolean = False
        Dim i As Integer

        For i = 0 To tvHermanos.Nodes.Count - 1
            If Not tvHermanos.Nodes.Item(i).Checked Then
                selectUnchecked = True
            End If
        Next

        If Not selectUnchecked Then
            For i = 0 To tvHermanos.Nodes.Count - 1
                tvHermanos.Nodes.Item(i).Checked = False
            Next
        Else
            For i = 0 To tvHermanos.Nodes.Count - 1
                tvHermanos.Nodes.Item(i).Checked = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as checkHermanos_Click, applied to the children list.
    ''' </summary>
    Private Sub checkHijos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkHijos.Click
        Dim selectUnchecked As Boolean = False
        Dim i As Integer

        For i = 0 To tvHijos.Nodes.Count - 1
            If Not tvHijos.Nodes.Item(i).Checked Then
                selectUnchecked = True
            End If
        Next

        If Not selectUnchecked Then
            For i = 0 To tvHijos.Nodes.Count - 1
                tvHijos.Nodes.Item(i).Checked = False
            Next
        Else
            For i = 0 To tvHijos.Nodes.Count - 1
                tvHijos.Nodes.Item(i).Checked = True
            Next
        End If
    End Sub
End Class
