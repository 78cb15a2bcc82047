' Shows one question step of an automatic wizard: a grid with one row per task and one percentage
' column per surface, filled from two XML files read either from a local folder or from a web
' server. LeerSuperficies must run before LeerTareas, because it builds the surface columns and
' the letras_sup string that LeerTareas uses to decide which cells each task may edit. Navy cell
' background is the shared marker for a disabled cell, and the edit, selection and Tab handlers
' all test it. btSiguiente_Click writes the entered fractions into valores and the options XML,
' then moves frmWorksAuto on to the next task index.
Imports System.IO
Imports C1.Win.C1FlexGrid

Public Class frmQuestionsAuto
    ''' <summary>
    ''' One letter per added surface column, in column order: the character at position d - 5
    ''' belongs to grid column d.
    ''' </summary>
    Dim letras_sup As String
    ''' <summary>
    ''' Indexed by letter position (a = 1, b = 2, ...), not by column, so it keeps gaps for surfaces
    ''' that got no column.
    ''' </summary>
    Dim texto_superficies() As String

    Dim deshabilitado, normal, fondo_titulo As CellStyle

    ''' <summary>
    ''' Stays True for the whole of Load so that BeforeRowColChange lets the loading code move the
    ''' cursor freely.
    ''' </summary>
    Dim isOpening As Boolean = True

    Dim ayuda_trabajo As String

    ''' <summary>
    ''' Cell of the most recent edit, set in AfterEdit and used by KeyUp as the starting point for
    ''' Tab.
    ''' </summary>
    Dim ultima_fila, ultima_columna As Integer

    Private Sub frmQuestionsAuto_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Undoes the DesactivarEntorno call made in Load.
        ActivarEntorno()
        frmSupsAuto.Close()
    End Sub

    Private Sub frmQuestionsAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = frmMain

        DesactivarEntorno()

        'Diferentes estilos de celda:
        deshabilitado = FlexGrid.Styles.Add("Deshabilitado", "Frozen")
        deshabilitado.BackColor = Color.Navy

        normal = FlexGrid.Styles.Add("Defecto", "Focus")
        normal.BackColor = Color.White

        fondo_titulo = FlexGrid.Styles.Add("FondoTitulo", "Fixed")
        fondo_titulo.TextAlign = TextAlignEnum.CenterCenter

        FlexGrid.Cols(0).Visible = False

        Dim sup, trab As Integer

        sup = LeerSuperficies()
        trab = LeerTareas()

        FlexGrid.Row = -1
        FlexGrid.Col = -1

        isOpening = False

        ' If there are no usable surfaces or no matching tasks, the step is skipped as though Next
        ' had been pressed. A failed download also returns 0 here.
        If trab = 0 Or sup = 0 Then
            btSiguiente_Click(btSiguiente, EventArgs.Empty)
        End If
    End Sub

    Private Function LeerSuperficies() As Integer
        Dim ds As DataSet
        Dim dv As DataView

        Try
            Dim request As System.Net.WebRequest

            If version_desarrolladores Then
                request = System.Net.WebRequest.Create(pmt.rutaDirectorio & "\Superficies.xml")
            Else
                request = System.Net.WebRequest.Create("http://www.budget-data.example/v9/2017/" & codigo_indice & "/" & base_tipo & "/" & codigo_opciones & "/Superficies.xml")
            End If

            Using response As System.Net.WebResponse = request.GetResponse()
                Using reader As System.IO.Stream = response.GetResponseStream()
                    ds = New DataSet
                    ds.ReadXml(reader)
                End Using
            End Using
        Catch ex As Exception
            Me.Close()
            frmMain.Cursor = Cursors.Default
            frmMain.txtInfo.Text = ""
            frmMain.DesactivarBarraProgreso()
            AddLog("frmQuestionsAuto.LeerSuperficies: " & ex.Message)
            MessageBox.Show("Error de conexión con el servidor (Superficies.xml)")
            Exit Function
        End Try

        ' Rows loaded by ReadXml are in the Added state, so this view holds every Superficies row,
        ' ordered by codigo.
        dv = New DataView(ds.Tables("Superficies"), "", "codigo", DataViewRowState.Added)

        Dim indice As Integer

        letras_sup = ""
        ' Resetting to 5 columns drops any earlier surface columns, so added ones always start at
        ' index 5.
        FlexGrid.Cols.Count = 5
        ReDim texto_superficies(dv.Count + 1)

        Dim dependicias_trabajo As String
        dependicias_trabajo = frmWorksAuto.dependicias_trabajo
        indice = 0

        ' CARGAMOS COLUMNAS
        For i As Integer = 0 To dv.Count - 1
            ' Surface i gets letter 'a' + i. For example, with i = 2 the letter is "c".
            Dim letra As String = Chr(97 + i)

            ' A surface gets a column only when it is not listed in the current work's
            ' dependencies and its superficies entry is positive. If "b" is skipped, letras_sup
            ' becomes "ac", so column 5 is a and column 6 is c.
            If (dependicias_trabajo = "" Or Not dependicias_trabajo.Contains(letra)) And superficies(1 + i) > 0 Then
                ' Increment Counter
                indice += 1
                ' Save column letters
                letras_sup &= letra
                ' Create column
                Dim c = FlexGrid.Cols.Add
                ' New columns copy type, format and alignment from the hidden "sup0" template
                ' column, so they show the same display format.
                c.DataType = FlexGrid.Cols("sup0").DataType
                c.Format = FlexGrid.Cols("sup0").Format
                c.TextAlign = FlexGrid.Cols("sup0").TextAlign
                ' Set column properties
                c.Caption = dv(i)("resumen")
                c.Width = 60
                ' Set column description
                texto_superficies(i + 1) = dv(i)("texto")
            End If
        Next

        ' STYLE COLUMNS
        For c As Integer = 1 To FlexGrid.Cols.Count - 1
            FlexGrid.SetCellStyle(0, c, fondo_titulo)
        Next

        FlexGrid.Cols("sup0").Visible = False

        Return indice
    End Function

    Function LeerTareas() As Integer
        Dim ds As DataSet
        Dim dv As DataView

        Try
            Dim request As System.Net.WebRequest

            If version_desarrolladores Then
                request = System.Net.WebRequest.Create(pmt.rutaDirectorio & "\Trabajos.xml")
            Else
                request = System.Net.WebRequest.Create("http://www.budget-data.example/v9/2017/" & codigo_indice & "/" & base_tipo & "/" & codigo_opciones & "/Trabajos.xml")
            End If

            Using response As System.Net.WebResponse = request.GetResponse()
                Using reader As System.IO.Stream = response.GetResponseStream()
                    ds = New DataSet
                    ds.ReadXml(reader)
                End Using
            End Using
        Catch ex As Exception
            AddLog("frmQuestionsAuto.LeerTareas: " & ex.Message)
            MessageBox.Show("Error de conexión con el servidor (Trabajos.xml)")
            Close()
            Exit Function
        End Try

        ' Keeps only tasks whose notas contain "(p<index>)" for the current work index, ordered by
        ' posicion.
        dv = New DataView(ds.Tables("Trabajos"), "([notas] LIKE '*(p" & frmWorksAuto.indice_trabajo & ")*')", "posicion", DataViewRowState.Added)

        Dim cod As String
        Dim items As String = 0

        ' First pass only counts the numeric tasks with a non-empty trabajos entry, so the grid
        ' can be sized before it is filled.
        For i As Integer = 0 To dv.Count - 1
            cod = dv(i)("codigo")
            If IsNumeric(cod) Then
                If trabajos(cod) <> "" Then items += 1
            End If
        Next

        Label1.Text = frmWorksAuto.Label2.Text
        tbAyuda.Text = vbCrLf & frmWorksAuto.ayuda_trabajo
        ' Dropping to the header row first clears any rows left from earlier data.
        FlexGrid.Rows.Count = 1
        FlexGrid.Rows.Count = items + 1

        Dim c As Integer
        For i As Integer = 0 To dv.Count - 1
            cod = dv(i)("codigo")
            If IsNumeric(cod) Then
                If trabajos(cod) <> "" Then
                    c += 1
                    FlexGrid.SetData(c, "codigo", cod)
                    FlexGrid.SetData(c, "texto", dv(i)("texto"))
                    FlexGrid.Styles.Normal.WordWrap = True
                    FlexGrid.AutoSizeRow(c)
                    FlexGrid.SetData(c, "posicion", "(" & cod & ")")

                    ' A cell becomes editable, starting at 0, only if the task's trabajos string
                    ' contains that column's surface letter. Otherwise it gets the Navy disabled
                    ' style and no value.
                    For d As Integer = 5 To FlexGrid.Cols.Count - 1
                        If trabajos(cod).Contains(letras_sup.Substring(d - 5, 1)) Then
                            FlexGrid.SetCellStyle(c, d, normal)
                            FlexGrid.SetData(c, d, 0)
                        Else
                            FlexGrid.SetCellStyle(c, d, deshabilitado)
                        End If
                    Next
                End If
            End If
        Next

        FlexGrid.Row = -1
        FlexGrid.Col = -1

        Return items
    End Function

    Private Sub btSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSiguiente.Click
        Dim msg As String
        Dim cod As String
        Dim sup, val_memoria As String
        Dim res As Decimal

        Dim huecovacio As Boolean = False

        For fila As Integer = 1 To FlexGrid.Rows.Count - 1
            ' Rows whose code contains "@" are passed over and write nothing.
            cod = FlexGrid.GetData(fila, "codigo").ToString()
            If Not cod.Contains("@") Then
                val_memoria = FlexGrid.GetData(fila, "texto")
                msg = ""
                For col As Integer = 5 To FlexGrid.Cols.Count - 1
                    ' Maps the column back to its surface letter. Asc(letter) - 96 then gives the
                    ' index used in texto_superficies and valores, for example "c" gives 99 - 96 =
                    ' 3.
                    sup = letras_sup(col - 5)
                    res = FlexGrid.GetData(fila, col)
                    ' A value of 0.25 is stored as-is and appears in the message as "25%".
                    If IsNumeric(cod) And res > 0 Then
                        msg &= " [" & texto_superficies(Asc(sup) - 96) & ": " & res * 100 & "%]"
                        valores(cod, Asc(sup) - 96) = res
                    ElseIf FlexGrid.GetDataDisplay(fila, col) = "0%" Then
                        huecovacio = True
                        Exit For
                    End If
                Next
                Dim cadena As String = "   " & cod & " " & val_memoria & ": " & msg
                ' The key number is work index × 100 + 50 + row. For example, index 2 and row 3
                ' give 253.
                SetValueXML(opciones_auto, "/TRABAJOS/TRABAJO " & frmWorksAuto.indice_trabajo * 100 + 50 + fila & "/", cadena)
            End If
        Next
        If huecovacio Then
            MessageBox.Show("Para continuar rellene todos los valores indicados")
            SendKeys.Send("{TAB}")
        Else
            ' Only when every enabled cell has a value does the wizard move on: it advances the
            ' work index, reloads the works form and closes this one.
            frmWorksAuto.indice_trabajo += 1
            frmWorksAuto.LeerTrabajos(frmWorksAuto.indice_trabajo)
            frmWorksAuto.Show()
            Me.Close()
        End If
    End Sub

    Private Sub btAnterior_Click(sender As Object, e As EventArgs) Handles btAnterior.Click
        Me.Close()
        frmWorksAuto.Show()
    End Sub

    Private Sub FlexGrid_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.AfterEdit
        Dim str As String
        Dim valor As Decimal
        Try
            ultima_fila = e.Row
            ultima_columna = e.Col

            str = FlexGrid.GetData(e.Row, e.Col)
            ' Entries from 1 to 100 are read as percents and divided by 100, so 50 becomes 0.5.
            ' Entries below 1 are kept as fractions. Text that cannot be converted falls to the
            ' Catch and becomes 0.
            valor = str
            ' Above 100 the cell is reset to 0 and the handler returns after the message, skipping
            ' the final write.
            If str > 100 Then
                valor = 0
                FlexGrid.SetData(e.Row, e.Col, valor)
                FlexGrid.Row = -1
                FlexGrid.Col = -1
                MessageBox.Show("No se permiten valores superiores al 100%")
                Exit Sub
            ElseIf str >= 1 Then
                valor = valor / 100
            End If
        Catch ex As Exception
            valor = 0
        End Try

        FlexGrid.SetData(e.Row, e.Col, valor)
        FlexGrid.Row = -1
        FlexGrid.Col = -1
    End Sub

    Private Sub FlexGrid_BeforeEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexGrid.BeforeEdit
        ' Columns below 4 are never edited. Editable columns are also refused when the cell has
        ' the Navy disabled style.
        If e.Col < 4 Then
            e.Cancel = True
        Else
            If FlexGrid.GetCellStyleDisplay(e.Row, e.Col).BackColor = Color.Navy Then
                e.Cancel = True
                FlexGrid.Row = -1
                FlexGrid.Col = -1
            End If
        End If
    End Sub

    Private Sub FlexGrid_BeforeRowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexGrid.BeforeRowColChange
        If Not isOpening Then

            ' Row 0 and column 0 are never checked, so moves into headers or the hidden column are
            ' not blocked here.
            If e.NewRange.r1 > 0 And e.NewRange.c1 > 0 Then
                If FlexGrid.GetCellStyleDisplay(e.NewRange.r1, e.NewRange.c1).BackColor = Color.Navy Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    Private Sub FlexGrid_BeforeSelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexGrid.BeforeSelChange
        If e.NewRange.c1 > 0 And e.NewRange.r1 > 0 Then
            ' Only single-cell selections outside the leading columns are allowed.
            If e.NewRange.c1 <> e.NewRange.c2 Or e.NewRange.r1 <> e.NewRange.r2 Then
                e.Cancel = True
            ElseIf e.NewRange.c1 < 4 Then
                e.Cancel = True
            ElseIf FlexGrid.GetCellStyleDisplay(e.NewRange.r1, e.NewRange.c1).BackColor = Color.DarkGray Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub pbAyudaLabel_MouseEnter(sender As Object, e As EventArgs)
        ToolTip1.Show(ayuda_trabajo, Me, 440, 44)
    End Sub

    Private Sub pbAyudaLabel_MouseLeave(sender As Object, e As EventArgs)
        ToolTip1.Hide(Me)
    End Sub

    Private Sub FlexGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyUp
        If e.KeyCode = Keys.Tab Then
            ' First looks for the next non-Navy cell to the right in the last edited row. Failing
            ' that, it scans later rows from column 5 and opens the first enabled cell for
            ' editing.
            Dim row As Integer = ultima_fila
            For col As Integer = ultima_columna + 1 To FlexGrid.Cols.Count - 1
                If FlexGrid.GetCellStyleDisplay(row, col).BackColor <> Color.Navy Then
                    FlexGrid.StartEditing(row, col, ChrW(0))
                    Exit Sub
                End If
            Next
            For row = ultima_fila + 1 To FlexGrid.Rows.Count - 1
                For col As Integer = 5 To FlexGrid.Cols.Count - 1
                    If FlexGrid.GetCellStyleDisplay(row, col).BackColor <> Color.Navy Then
                        FlexGrid.StartEditing(row, col, ChrW(0))
                        Exit Sub
                    End If
                Next
            Next

        End If
    End Sub
End Class
