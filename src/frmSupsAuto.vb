''' <summary>
''' First step of the H03 automatic budget (after frmOptionsAuto): the useful surface of each
''' room listed in Superficies.xml. It fills superficies(1 To total_superficies), in the
''' "codigo" order frmQuestionsAuto uses (surface i is letter Chr(96 + i)), respuestas(0) with
''' their sum, and the SUPERFICIES section of opciones_auto; then frmWorksAuto follows.
''' </summary>
Public Class frmSupsAuto

    Private Sub frmSupsAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ds As DataSet

        Me.Visible = False
        ' Paired with ActivarEntorno in FormClosed.
        modTools.DesactivarEntorno()

        Try
            Dim request As System.Net.WebRequest
            If version_desarrolladores Then
                request = System.Net.WebRequest.Create(pmt.rutaDirectorio & "\Superficies.xml")
            Else
                request = System.Net.WebRequest.Create("http://www.budget-data.example/v9/2017/" & codigo_indice & "/" & base_tipo & "/" & codigo_opciones & "/Superficies.xml")
            End If
            ds = New DataSet
            Using rs As IO.Stream = request.GetResponse.GetResponseStream
                ds.ReadXml(rs)
            End Using
        Catch ex As Exception
            AddLog("frmSupsAuto.Load: " & ex.Message)
            MessageBox.Show("Error de conexión con el servidor (Superficies.xml)")
            Me.Close()
            Return
        End Try

        ' The developer test starts here without frmOptionsAuto, so there is no way back.
        If version_desarrolladores Then btAnterior.Enabled = False
        If opciones_auto Is Nothing Then opciones_auto = ""

        Dim dv As New DataView(ds.Tables("Superficies"), "", "codigo", DataViewRowState.Added)
        ' Values entered before (going back from a later step) are shown again.
        Dim anteriores() As String = superficies
        total_superficies = dv.Count

        dgSuperficies.Columns.Clear()
        dgSuperficies.Columns.Add("texto", "Dependencia")
        dgSuperficies.Columns.Add("superficie", "Superficie (m²)")
        dgSuperficies.Columns(0).ReadOnly = True
        dgSuperficies.Columns(0).Width = 360
        dgSuperficies.Columns(1).Width = 100
        For i As Integer = 0 To dv.Count - 1
            Dim valor As String = ""
            If anteriores IsNot Nothing AndAlso anteriores.Length > i + 1 Then
                If TDec(anteriores(i + 1)) > 0 Then valor = anteriores(i + 1)
            End If
            dgSuperficies.Rows.Add(dv(i)("texto").ToString, valor)
        Next

        Me.Show()
    End Sub

    Private Sub frmSupsAuto_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    Private Sub btSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSiguiente.Click
        Dim total As Decimal = 0
        Dim valor As String

        dgSuperficies.EndEdit()
        For i As Integer = 0 To dgSuperficies.Rows.Count - 1
            valor = CStr(dgSuperficies.Rows(i).Cells(1).Value)
            If valor <> "" AndAlso Not IsNumeric(valor.Replace(".", simbolo_decimal).Replace(",", simbolo_decimal)) Then
                MessageBox.Show("Revise la superficie de: " & CStr(dgSuperficies.Rows(i).Cells(0).Value), "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            total += TDec(valor)
        Next
        If total <= 0 Then
            MessageBox.Show("Debe introducir una superficie para continuar.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Surfaces are indexed from 1, slot 0 stays unused. An empty box counts as 0, and the
        ' listing of options leaves out the lines ending in ": 0".
        ReDim superficies(total_superficies)
        For i As Integer = 1 To total_superficies
            superficies(i) = TDec(CStr(dgSuperficies.Rows(i - 1).Cells(1).Value)).ToString
            SetValueXML(opciones_auto, "/SUPERFICIES/SUPERFICIE " & i & "/", "   " & CStr(dgSuperficies.Rows(i - 1).Cells(0).Value) & ": " & superficies(i))
        Next

        ' GenerarPresupuestoAutomatico reads respuestas(0) as the surface of the whole work.
        ReDim respuestas(0)
        respuestas(0) = total.ToString

        ' Hidden, not closed: frmQuestionsAuto and frmQualitiesAuto close it at the end.
        Me.Hide()
        If isOpen("frmWorksAuto") Then frmWorksAuto.Close()
        frmWorksAuto.Show()
    End Sub

    ''' <summary>
    ''' Back to frmOptionsAuto, replaying the stored choices as frmDetailsAuto does.
    ''' </summary>
    Private Sub btAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAnterior.Click
        Me.Close()
        frmOptionsAuto.Show()
        frmMain.Cursor = Cursors.WaitCursor
        For i As Integer = 1 To total_opciones - 1
            Dim items As New List(Of ToolStripItem)
            For Each item As ToolStripItem In frmOptionsAuto.tsOpciones1.Items
                items.Add(item)
            Next
            For Each item As ToolStripItem In frmOptionsAuto.tsOpciones2.Items
                items.Add(item)
            Next
            For Each item As ToolStripItem In items
                If CStr(item.Tag) = opciones(i) Then
                    item.PerformClick()
                    Exit For
                End If
            Next
        Next
        frmMain.Cursor = Cursors.Default
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub
End Class
