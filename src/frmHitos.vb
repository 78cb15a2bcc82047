' Shows the milestones of the "Hitos" table in a grid sorted by position, and lets the user add,
' modify or delete them. While the form is open it keeps frmTimePlanning disabled. On close it
' re-enables that form and makes it rebuild its preview. The form has two heights: 174 shows only
' the grid, and 258 also shows the edit panel. Add and Modify fill the panel and lock the grid and
' buttons until Apply or Cancel runs. Apply saves through pmt.SetHito, reorders the milestones and
' reloads the grid. Most handlers close the form and log the message when an exception occurs.
Imports System.Data.OleDb
Public Class frmHitos
    Public id_hito_actual As Long

    Private Sub frmHitos_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The planning form stays disabled from Load until this point, so it cannot change
        ' underneath the milestone list.
        frmTimePlanning.Enabled = True

        ' Forzamos al form de tiempos que lea la presentación de nuevo, por si ha habido cambios
        frmTimePlanning.tiemposHTML = Nothing
        frmTimePlanning.VistaPreliminar()
    End Sub

    Private Sub frmHitos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MdiParent = frmMain
        frmTimePlanning.Enabled = False

        ' This is the collapsed height, which hides the edit panel until Add or Modify opens it.
        Me.Height = 174

        LeerHitos(1) ' Este 1 es pq es la fila actual
        LeerCapitulos()
    End Sub

    Private Sub LeerCapitulos()
        ' Leer capitulos del presupuesto para poder asignar un capítulo a la finalización de un hito
        Dim i As Integer
        cbCapituloHito.Items.Clear()
        Dim cmd As OleDbCommand
        Dim sql As String
        ' Only concepts flagged as chapters are listed, ordered by code. The combo holds codes,
        ' and btAplicar turns the chosen code back into its idx.
        sql = "SELECT codigo FROM Conceptos WHERE [esCap]=True ORDER BY codigo"
        cmd = New OleDbCommand(sql, pmt.cnn)
        '
        Dim da As New OleDbDataAdapter(cmd)
        Dim cds As New DataSet
        da.Fill(cds, "Capitulos")
        Dim dv As DataView = New DataView(cds.Tables("Capitulos"))
        For i = 0 To dv.Count - 1
            cbCapituloHito.Items.Add(dv(i)("codigo"))
        Next
    End Sub

    ''' <summary>
    ''' fila_actual is the grid row to select after the refill. Row 0 is the header, so data starts
    ''' at row 1.
    ''' </summary>
    Private Sub LeerHitos(ByVal fila_actual As Integer)
        Dim i As Integer
        Dim obj As clsConcepto
        Dim n As Integer
        Try
            ' Cutting the grid back to the header row clears old data before it is refilled.
            FlexGrid.Rows.Count = 1
            Dim dv As New DataView(pmt.dataset.Tables("Hitos"))
            dv.Sort = "[posicion]"
            Dim num As Long, desc As String, fecha As String, cap As Long, itm As String
            FlexGrid.Rows.Count = dv.Count + 1
            ' The grid always has at least nine data rows. With 3 milestones, Rows.Count would be
            ' 4, so it is raised to 10.
            If FlexGrid.Rows.Count < 10 Then FlexGrid.Rows.Count = 10
            ' With no milestones, Modify and Delete stay off until a row with a milestone is
            ' chosen.
            If dv.Count = 0 Then
                btModificar.Enabled = False
                btEliminar.Enabled = False
            End If
            For i = 0 To dv.Count - 1
                n = i + 1
                num = dv(i)("num")
                FlexGrid.SetData(n, "num", num)
                ' posicion is the 1-based display order, not the stored num. Delete shows it in
                ' its confirmation.
                FlexGrid.SetData(n, "posicion", n)
                desc = dv(i)("descripcion").ToString
                FlexGrid.SetData(n, "descripcion", desc)
                fecha = dv(i)("fecha").ToString
                Dim D As Date
                ' A date that cannot be converted leaves D at Nothing, so the fecha cell stays
                ' empty.
                Try
                    D = fecha
                Catch ex As Exception
                    D = Nothing
                End Try
                If D <> Nothing Then FlexGrid.SetData(n, "fecha", D)
                cap = TLng(dv(i)("capitulo").ToString)
                ' A chapter id of 0 means no chapter, and the cell is left blank. Otherwise the
                ' chapter's code is shown.
                If cap <> 0 Then
                    obj = pmt.Concepto(cap)
                    itm = obj.GetDataCodigo
                    FlexGrid.SetData(n, "capitulo", itm)
                End If
            Next

            ' Relleno el resto de filas, para que si se crea un nuevo hito, añadir directamente
            For i = dv.Count To 8
                n = i + 1
                FlexGrid.SetData(n, "num", 0)
            Next
            FlexGrid.Rows(fila_actual).Selected = True
            FlexGrid.Row = fila_actual
            FlexGrid.Col = 0
            FlexGrid.Focus()
        Catch ex As Exception
            Me.Close()
            AddLog("frmHitos.LeerHitos: " & ex.Message)
        End Try
    End Sub

    Private Sub btAñadir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAñadir.Click
        ' Leemos el id más pequeño disponible
        Try
            Dim i As Integer = 1

            Dim dv As New DataView(pmt.dataset.Tables("Hitos"))
            dv.RowFilter = "[num]='" & i & "'"
            Do While dv.Count > 0
                i += 1
                dv.RowFilter = "[num]='" & i & "'"
            Loop
            id_hito_actual = i
            '
            gbModificarHito.Text = "Nuevo hito"
            tbDescripcionHito.Text = ""
            tbFechaHito.Text = ""
            cbCapituloHito.SelectedIndex = -1
            '
            btAsignarFechaHito.Text = "Asignar"
            ' The date button sits at 67 when there is no date and moves to 155 when a date is
            ' shown. Modify follows the same rule.
            btAsignarFechaHito.Left = 67
            '
            FlexGrid.Enabled = False
            btAñadir.Enabled = False
            btModificar.Enabled = False
            btEliminar.Enabled = False
            Me.Height = 258
            '
            tbDescripcionHito.Focus()
        Catch ex As Exception
            Me.Close()
            AddLog("frmHitos.btAñadir_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub btModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btModificar.Click
        Dim n As Long
        Try
            If FlexGrid.Row < 1 Then Exit Sub
            '
            Dim valor As String
            valor = FlexGrid.GetDataDisplay(FlexGrid.Row, "num")
            gbModificarHito.Text = "Modificar hito"
            ' The grid's num text becomes the id that btAplicar saves under.
            Me.id_hito_actual = valor

            Dim dv As New DataView(pmt.dataset.Tables("Hitos"))
            dv.RowFilter = "[num]='" & valor & "'"
            ' dv(0) needs a Hitos row with this num. If none exists, it throws and the catch
            ' closes the form.
            tbDescripcionHito.Text = dv(0)("descripcion").ToString
            Dim fecha As String = dv(0)("fecha").ToString
            Try
                tbFechaHito.Text = fecha
                ' An empty or invalid fecha throws here. The catch then clears the text box and
                ' puts the button back in its Assign state.
                dtpFechaHito.Value = fecha
                btAsignarFechaHito.Text = "Modificar"
                btAsignarFechaHito.Left = 155
            Catch ex As Exception
                tbFechaHito.Text = ""
                btAsignarFechaHito.Text = "Asignar"
                btAsignarFechaHito.Left = 67
            End Try
            ' As in LeerHitos, a chapter id of 0 or less shows an empty combo.
            n = TLng(dv(0)("capitulo").ToString)
            If n > 0 Then
                cbCapituloHito.Text = pmt.Concepto(n).GetDataCodigo
            Else
                cbCapituloHito.Text = ""
            End If
            '
            FlexGrid.Enabled = False
            btAñadir.Enabled = False
            btModificar.Enabled = False
            btEliminar.Enabled = False
            Me.Height = 258
            '
            tbDescripcionHito.Focus()
        Catch ex As Exception
            Me.Close()
            AddLog("frmHitos.btModificar_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub btEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminar.Click
        Try
            Dim num As Long, posicion As Integer
            If FlexGrid.Row < 1 Then Exit Sub
            '
            num = FlexGrid.GetDataDisplay(FlexGrid.Row, "num")

            posicion = FlexGrid.GetDataDisplay(FlexGrid.Row, "posicion")

            If MessageBox.Show("Está seguro de que desea borrar el hito " & posicion, "NORNEDOR", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                '
                Dim dv As New DataView(pmt.dataset.Tables("Hitos"))
                dv.RowFilter = "[num]='" & num & "'"
                ' The row is found by num, but the user confirmed it by its position.
                dv(0).Delete()
                pmt.UpdateDataSet("Hitos")

                ' After deleting, the row above is selected, so row 5 becomes 4. Row 1 stays on 1.
                If FlexGrid.Row = 1 Then
                    LeerHitos(1)
                Else
                    LeerHitos(FlexGrid.Row - 1)
                End If
            End If
        Catch ex As Exception
            Me.Close()
            AddLog("frmHitos.btEliminar_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub btAplicar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAplicar.Click
        Try
            ' Convertir el capitulo seleccionado a su id
            Dim id_capitulo As Long
            ' An empty combo stores chapter 0, meaning no chapter. A code is turned into the
            ' concept's idx.
            If cbCapituloHito.Text <> "" Then
                id_capitulo = pmt.Concepto(cbCapituloHito.Text).GetDataLong("idx")
            Else
                id_capitulo = 0
            End If

            ' Grabar en el array el hito con todas sus propiedades (esto hace un update)
            pmt.SetHito(id_hito_actual, tbDescripcionHito.Text.Replace("'", "."), tbFechaHito.Text, id_capitulo)

            Me.Height = 174
            '
            FlexGrid.Enabled = True
            btAñadir.Enabled = True
            btModificar.Enabled = True
            btEliminar.Enabled = True
            '
            pmt.OrdenarHitos()
            '
            LeerHitos(FlexGrid.Row)
            '
        Catch ex As Exception
            ' Unlike the other handlers, this one keeps the form open on error and shows a message
            ' instead.
            AddLog("frmHitos.btAplicar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Height = 174
        '
        FlexGrid.Enabled = True
        btAñadir.Enabled = True
        ' Nothing is saved; Modify and Delete come back on only for a data row that holds a milestone.
        btModificar.Enabled = FlexGrid.Row > 0 AndAlso TLng(FlexGrid.GetDataDisplay(FlexGrid.Row, "num")) <> 0
        btEliminar.Enabled = btModificar.Enabled
    End Sub

    Private Sub btAsignarFechaHito_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAsignarFechaHito.Click
        ' tipo_fecha is set to "HITO" before frmDate opens.
        tipo_fecha = "HITO"
        frmDate.Show()

        ' When dtpFechaHito is visible, its value seeds frmDate's calendar and selected date, so
        ' editing starts from the stored date.
        If dtpFechaHito.Visible Then
            ' Cambiar de fecha
            frmDate.MonthCalendar1.SetDate(dtpFechaHito.Value)
            frmDate.fecha_seleccionada = dtpFechaHito.Value
        End If
    End Sub

    Private Sub FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyDown
        ' The Down handlers clear every row selection, and the Up handlers reselect only the
        ' cursor row. This keeps exactly one whole row highlighted.
        For i As Integer = 1 To (FlexGrid.Rows.Count - 1)
            FlexGrid.Rows(i).Selected = False
        Next
    End Sub

    Private Sub FlexGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyUp
        FlexGrid.Rows(FlexGrid.Row).Selected = True
    End Sub

    Private Sub FlexGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseDown
        For i As Integer = 1 To (FlexGrid.Rows.Count - 1)
            FlexGrid.Rows(i).Selected = False
        Next
    End Sub

    Private Sub FlexGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseUp
        For i As Integer = 1 To (FlexGrid.Rows.Count - 1)
            FlexGrid.Rows(i).Selected = False
        Next
        ' Forcing column 0 keeps the cursor off the other cells, matching RowColChange.
        FlexGrid.Col = 0
        FlexGrid.Rows(FlexGrid.Row).Selected = True
    End Sub

    Private Sub FlexGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.RowColChange
        If FlexGrid.Row < 1 Then Exit Sub
        '
        FlexGrid.Col = 0
        Dim id As Long = TLng(FlexGrid.GetDataDisplay(FlexGrid.Row, "num"))
        ' Filler rows hold num 0, so Modify and Delete are only enabled on rows with a real
        ' milestone.
        If id = 0 Then
            btModificar.Enabled = False
            btEliminar.Enabled = False
        Else
            btModificar.Enabled = True
            btEliminar.Enabled = True
        End If
    End Sub

End Class
