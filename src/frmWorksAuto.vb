Imports System.Text.RegularExpressions

''' <summary>
''' H03 automatic budget, works step: one page of Trabajos.xml at a time (the tasks whose notas
''' carry "(p" & indice_trabajo & ")"), asking in which rooms each task is done. The rooms are the
''' surfaces of frmSupsAuto above zero, letter Chr(96 + i) for superficies(i). It fills
''' trabajos(codigo) with those letters (read by modExpressions and frmQuestionsAuto, which asks
''' next for the share of each room). frmQuestionsAuto then comes back with the next page; after
''' the last page frmQualitiesAuto follows.
''' The page's row whose codigo holds "@" is its heading: texto is the title (Label2), the letters
''' after "@" are the rooms that do not apply to the page (dependicias_trabajo), and its notas
''' without the page mark are the help text (ayuda_trabajo).
''' </summary>
Public Class frmWorksAuto

    Public indice_trabajo As Integer
    Public dependicias_trabajo As String = ""
    Public ayuda_trabajo As String = ""

    Private ds_trabajos As DataSet
    Private dv_superficies As DataView
    Private total_paginas As Integer

    Private Sub frmWorksAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        ' Paired with ActivarEntorno in FormClosed.
        modTools.DesactivarEntorno()

        Try
            Dim ds As New DataSet
            Using rs As IO.Stream = LeerArchivo("Superficies.xml")
                ds.ReadXml(rs)
            End Using
            dv_superficies = New DataView(ds.Tables("Superficies"), "", "codigo", DataViewRowState.Added)
            ds_trabajos = New DataSet
            Using rs As IO.Stream = LeerArchivo("Trabajos.xml")
                ds_trabajos.ReadXml(rs)
            End Using
        Catch ex As Exception
            AddLog("frmWorksAuto.Load: " & ex.Message)
            MessageBox.Show("Error de conexión con el servidor (Trabajos.xml)")
            Me.Close()
            Return
        End Try

        ' trabajos is indexed by the numeric task code, valores by code and room.
        Dim max_codigo As Integer = 0
        total_paginas = 0
        For Each fila As DataRow In ds_trabajos.Tables("Trabajos").Rows
            If IsNumeric(fila("codigo")) Then max_codigo = Math.Max(max_codigo, CInt(fila("codigo")))
            For Each m As Match In Regex.Matches(fila("notas").ToString, "\(p(\d+)\)")
                total_paginas = Math.Max(total_paginas, CInt(m.Groups(1).Value))
            Next
        Next
        ReDim trabajos(max_codigo)
        For i As Integer = 0 To max_codigo
            trabajos(i) = ""
        Next
        ReDim valores(max_codigo, total_superficies)
        total_trabajos = max_codigo

        indice_trabajo = 1
        LeerTrabajos(indice_trabajo)
        Me.Show()
    End Sub

    Private Function LeerArchivo(ByVal archivo As String) As IO.Stream
        Dim request As System.Net.WebRequest
        If version_desarrolladores Then
            request = System.Net.WebRequest.Create(pmt.rutaDirectorio & "\" & archivo)
        Else
            request = System.Net.WebRequest.Create("http://www.budget-data.example/v9/2017/" & codigo_indice & "/" & base_tipo & "/" & codigo_opciones & "/" & archivo)
        End If
        Return request.GetResponse.GetResponseStream
    End Function

    Private Sub frmWorksAuto_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        modTools.ActivarEntorno()
    End Sub

    ''' <summary>
    ''' Shows page indice. Past the last page it stays on the last one and hands over to
    ''' frmQualitiesAuto once the caller has finished (frmQuestionsAuto shows this form right after).
    ''' </summary>
    Public Sub LeerTrabajos(ByVal indice As Integer)
        Try
            If indice > total_paginas Then
                indice_trabajo = Math.Max(total_paginas, 1)
                If total_paginas > 0 Then LeerTrabajos(indice_trabajo)
                Me.BeginInvoke(New MethodInvoker(AddressOf IrACalidades))
                Exit Sub
            End If
            indice_trabajo = indice

            Dim dv As New DataView(ds_trabajos.Tables("Trabajos"), "([notas] LIKE '*(p" & indice & ")*')", "posicion", DataViewRowState.Added)
            ' A page number with no rows is skipped.
            If dv.Count = 0 Then
                LeerTrabajos(indice + 1)
                Exit Sub
            End If

            Label2.Text = ""
            dependicias_trabajo = ""
            ayuda_trabajo = ""
            For i As Integer = 0 To dv.Count - 1
                Dim codigo As String = dv(i)("codigo").ToString
                If codigo.Contains("@") Then
                    Label2.Text = dv(i)("texto").ToString
                    dependicias_trabajo = codigo.Substring(codigo.IndexOf("@") + 1)
                    ayuda_trabajo = Regex.Replace(dv(i)("notas").ToString, "\(p\d+\)", "").Trim
                End If
            Next
            tbAyuda.Text = ayuda_trabajo

            ' One check column per room with a surface that applies to this page.
            dgTrabajos.Rows.Clear()
            dgTrabajos.Columns.Clear()
            dgTrabajos.Columns.Add("codigo", "Código")
            dgTrabajos.Columns.Add("texto", "Trabajo")
            dgTrabajos.Columns(0).ReadOnly = True
            dgTrabajos.Columns(0).Width = 50
            dgTrabajos.Columns(1).ReadOnly = True
            dgTrabajos.Columns(1).Width = 260
            dgTrabajos.Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            For i As Integer = 0 To dv_superficies.Count - 1
                Dim letra As String = Chr(97 + i)
                If Not dependicias_trabajo.Contains(letra) AndAlso TDec(superficies(i + 1)) > 0 Then
                    Dim col As New DataGridViewCheckBoxColumn
                    col.Name = letra
                    col.HeaderText = dv_superficies(i)("resumen").ToString
                    col.ToolTipText = dv_superficies(i)("texto").ToString
                    col.Width = 60
                    dgTrabajos.Columns.Add(col)
                End If
            Next

            For i As Integer = 0 To dv.Count - 1
                Dim codigo As String = dv(i)("codigo").ToString
                If IsNumeric(codigo) Then
                    Dim f As Integer = dgTrabajos.Rows.Add()
                    dgTrabajos.Rows(f).Cells(0).Value = codigo
                    dgTrabajos.Rows(f).Cells(1).Value = dv(i)("texto").ToString
                    For c As Integer = 2 To dgTrabajos.Columns.Count - 1
                        dgTrabajos.Rows(f).Cells(c).Value = trabajos(CInt(codigo)).Contains(dgTrabajos.Columns(c).Name)
                    Next
                End If
            Next
        Catch ex As Exception
            AddLog("frmWorksAuto.LeerTrabajos: " & ex.Message)
        End Try
    End Sub

    Private Sub IrACalidades()
        Me.Hide()
        frmQualitiesAuto.Show()
    End Sub

    Private Sub btSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSiguiente.Click
        dgTrabajos.EndEdit()
        ' The rooms ticked for each task, as letters.
        For Each fila As DataGridViewRow In dgTrabajos.Rows
            Dim letras As String = ""
            For c As Integer = 2 To dgTrabajos.Columns.Count - 1
                If CBool(fila.Cells(c).Value) Then letras &= dgTrabajos.Columns(c).Name
            Next
            trabajos(CInt(fila.Cells(0).Value)) = letras
        Next
        ' The page title heads the page's lines in the options listing (frmQuestionsAuto writes
        ' them from indice_trabajo * 100 + 51 on).
        SetValueXML(opciones_auto, "/TRABAJOS/TRABAJO " & indice_trabajo * 100 & "/", Label2.Text)

        Me.Hide()
        frmQuestionsAuto.Show()
    End Sub

    Private Sub btAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAnterior.Click
        If indice_trabajo > 1 Then
            LeerTrabajos(indice_trabajo - 1)
        Else
            Me.Close()
            frmSupsAuto.Show()
        End If
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        If isOpen("frmSupsAuto") Then frmSupsAuto.Close()
        Me.Close()
    End Sub
End Class
