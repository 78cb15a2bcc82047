''' <summary>
''' Lets the user pick one choice for each quality listed in Calidades.xml, then saves the picks and
''' starts the automatic budget. Load reads the XML into a DataSet and builds a label and a
''' drop-down for each Label row. It splits these between tsCalidades1 and tsCalidades2 and resizes
''' the form when there are more than 12 qualities. btSiguiente walks the same split to read each
''' selection back into calidades and opciones_auto before calling CrearPresupuestoAutomatico.
''' btAnterior returns to the previous step, chosen by base_tipo, and FormClosed calls
''' ActivarEntorno to pair with DesactivarEntorno in Load.
''' </summary>
Public Class frmQualitiesAuto

    Private Sub frmQualitiesAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dv As DataView
        Dim i As Integer : Dim ij As Integer : Dim k As Integer
        Dim n As Integer : Dim txt As String
        Dim font_titulo As New Font("Arial", 9, FontStyle.Bold) : Dim font_tabla As New Font("Tahoma", 9, FontStyle.Regular)
        Dim req As Net.WebRequest
        Dim resp As Net.WebResponse
        Dim rs As IO.Stream
        Dim ds As DataSet

        Visible = False
        Me.MdiParent = frmMain
        modTools.DesactivarEntorno()

        frmMain.Cursor = Cursors.WaitCursor

        ' The file is read from pmt.rutaDirectorio when version_desarrolladores is set, otherwise
        ' from a remote path built from codigo_indice, base_tipo and codigo_opciones; a failure to
        ' open it is logged, shown to the user and ends loading.
        Try
            'ABRIR fichero---------------------------------------------------------------------------------------
            If version_desarrolladores Then
                req = Net.WebRequest.Create(pmt.rutaDirectorio & "\Calidades.xml")
            Else
                req = Net.WebRequest.Create("http://www.downloads.example/v9/2017/" & codigo_indice & "/" & base_tipo & "/" & codigo_opciones & "/Calidades.xml")
            End If
            resp = req.GetResponse
            rs = resp.GetResponseStream
        Catch ex As Exception
            modTools.AddLog("frmQualitiesAuto.Load: " & ex.Message)
            MessageBox.Show("Error de conexión con el servidor (Calidades.xml)")
            Me.Close()
            Return
        End Try

        ds = New System.Data.DataSet
        ' Finally closes both streams even when ReadXml throws; a parse error still propagates out
        ' of Load.
        Try
            ds.ReadXml(rs)
        Finally
            rs.Close()
            resp.Close()
        End Try

        ' ReadXml leaves loaded rows in the Added state, so this filter sees every row read; each
        ' quality has one row with codigo 'Label', so the count gives the number of qualities.
        dv = New DataView(ds.Tables("Calidades"), "[codigo]='Label'", "", DataViewRowState.Added)
        total_calidades = dv.Count

        ' With n = Over(total_calidades / 2), each row takes 48 px, the buttons sit 36 px below
        ' the group box, and Top + Height / 2 stays at 301, so the form's vertical centre does not
        ' move whatever n is.
        If total_calidades > 12 Then
            gbCalidades.Height = 48 * Over(total_calidades / 2) + 21
            Me.Height = 48 * Over(total_calidades / 2) + 116
            btAnterior.Top = 48 * Over(total_calidades / 2) + 57
            btCancelar.Top = 48 * Over(total_calidades / 2) + 57
            btSiguiente.Top = 48 * Over(total_calidades / 2) + 57
            Top = 243 - 24 * Over(total_calidades / 2)
        End If

        tsCalidades1.Items.Clear()
        tsCalidades2.Items.Clear()
        ' Expects opcion values 1 to total_calidades, each with a Label row and at least one
        ' choice row; otherwise Item(0) or SelectedIndex = 0 throws.
        For i = 1 To total_calidades

            dv = New DataView(ds.Tables("Calidades"), "[opcion]=" & i & " AND [codigo]='Label'", "", DataViewRowState.Added)

            Dim tsl As New ToolStripLabel
            Dim tscb As New ToolStripComboBox

            ij = (i - 1) * 2

            tsl.Text = dv.Item(0).Item("opcion").ToString & ". " & dv.Item(0).Item("texto").ToString
            tsl.Font = font_titulo
            tsl.TextAlign = ContentAlignment.BottomLeft
            tsl.AutoSize = False
            tsl.Width = 420

            tscb.Font = font_tabla
            tscb.FlatStyle = FlatStyle.Standard
            tscb.DropDownStyle = ComboBoxStyle.DropDownList
            tscb.AutoSize = False
            tscb.Width = 400

            ' Choices are sorted by codigo as text and shown as "codigo. texto", the format
            ' btSiguiente later cuts apart.
            dv = New DataView(ds.Tables("Calidades"), "[opcion]=" & i & " AND [codigo]<>'Label'", "codigo", DataViewRowState.Added)

            For k = 0 To dv.Count - 1
                txt = dv.Item(k).Item("codigo").ToString & ". " & dv.Item(k).Item("texto").ToString
                tscb.Items.Add(txt)
            Next
            tscb.SelectedIndex = 0

            If total_calidades > 12 Then
                n = Over(total_calidades / 2)
            Else
                n = 6
            End If

            ' The first n qualities go to tsCalidades1 and the rest to tsCalidades2, always as a
            ' label followed by its combo. Example: 9 qualities give n = 6, so quality 8 has its
            ' label at index 2 and its combo at index 3 of tsCalidades2.
            If i < n + 1 Then
                tsCalidades1.Items.Add(tsl)
                tsCalidades1.Items.Add(tscb)
            Else
                tsCalidades2.Items.Add(tsl)
                tsCalidades2.Items.Add(tscb)
            End If
        Next

        frmMain.Cursor = Cursors.Default
        Me.Show()
    End Sub

    Private Sub frmQualitiesAuto_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    Private Sub btAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAnterior.Click
        Me.Close()
        If base_tipo = "H03" Then
            If isOpen("frmQuestionsAuto") Then
                frmQuestionsAuto.Show()
            Else
                frmWorksAuto.Show()
            End If
        Else
            frmDetailsAuto.Show()

            ' respuestas(0) holds the surface and respuestas(k + 1) the answer for tbRespuesta k,
            ' restored only for the first total_preguntas boxes, up to 10.
            frmDetailsAuto.tbSuperficie.Text = respuestas(0)
            If total_preguntas > 0 Then frmDetailsAuto.tbRespuesta0.Text = respuestas(1)
            If total_preguntas > 1 Then frmDetailsAuto.tbRespuesta1.Text = respuestas(2)
            If total_preguntas > 2 Then frmDetailsAuto.tbRespuesta2.Text = respuestas(3)
            If total_preguntas > 3 Then frmDetailsAuto.tbRespuesta3.Text = respuestas(4)
            If total_preguntas > 4 Then frmDetailsAuto.tbRespuesta4.Text = respuestas(5)
            If total_preguntas > 5 Then frmDetailsAuto.tbRespuesta5.Text = respuestas(6)
            If total_preguntas > 6 Then frmDetailsAuto.tbRespuesta6.Text = respuestas(7)
            If total_preguntas > 7 Then frmDetailsAuto.tbRespuesta7.Text = respuestas(8)
            If total_preguntas > 8 Then frmDetailsAuto.tbRespuesta8.Text = respuestas(9)
            If total_preguntas > 9 Then frmDetailsAuto.tbRespuesta9.Text = respuestas(10)

        End If
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        frmDetailsAuto.Close()
        Me.Close()
    End Sub

    Private Sub btSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSiguiente.Click
        Dim n As Integer : Dim i As Integer : Dim j As Integer : Dim txt As String

        ' Sized total_calidades + 1 so qualities use indices 1 to total_calidades; index 0 stays
        ' unset.
        ReDim calidades(total_calidades)

        For i = 1 To total_calidades

            If total_calidades > 12 Then
                n = Over(total_calidades / 2)
            Else
                n = 6
            End If

            If i < n + 1 Then
                j = (i - 1) * 2
                txt = tsCalidades1.Items(j).Text
                ' Example: label "3. Walls" and combo "B. Brick" give " 3. Walls: Brick"; the
                ' leading space aligns one-digit numbers with two-digit ones, and Substring(3)
                ' drops a one-character code plus ". ".
                If i < 10 Then txt = " " & txt
                j = j + 1
                txt = txt & ": " + tsCalidades1.Items(j).Text.Substring(3)

                calidades(i) = TLeft(tsCalidades1.Items(j).Text, 1)
            Else
                j = (i - (n + 1)) * 2
                txt = tsCalidades2.Items(j).Text
                If i < 10 Then txt = " " & txt
                j = j + 1
                txt = txt & ": " + tsCalidades2.Items(j).Text.Substring(3)

                calidades(i) = TLeft(tsCalidades2.Items(j).Text, 1)
            End If

            SetValueXML(opciones_auto, "/CALIDADES/CALIDAD " & i & "/", txt)
        Next

        ' CrearPresupuestoAutomatico runs only after calidades and opciones_auto are filled and
        ' the wizard forms are closed.
        If base_tipo = "H03" Then
            frmSupsAuto.Close()
            frmWorksAuto.Close()
            Me.Close()
            modTDB.CrearPresupuestoAutomatico()
        Else
            frmDetailsAuto.Close()
            Me.Close()
            modTDB.CrearPresupuestoAutomatico()
        End If
    End Sub
End Class
