''' <summary>
''' MDI editor of the notes (Descomposiciones.notas) of the current line of the main grid, the
''' same text frmAA.tbObservaciones shows. It follows the grid selection through CargarTexto.
''' </summary>
Public Class frmNotes
    ''' <summary>
    ''' Id of the line whose notes are in the box. A value of 0 means no line is loaded, and typing
    ''' is then not marked as an edit.
    ''' </summary>
    Private id_cargado As Long = 0
    ''' <summary>
    ''' True while code fills the box, so TextChanged does not mark the load as a user edit.
    ''' </summary>
    Private cargando As Boolean = False

    Private Sub frmNotes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CargarTexto()
        Catch ex As Exception
            AddLog("frmNotes.Load: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pending edits are saved when the window closes. They are also saved on Deactivate, so
    ''' switching to another window commits them too.
    ''' </summary>
    Private Sub frmNotes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GuardarTexto()
    End Sub

    Private Sub frmNotes_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        GuardarTexto()
    End Sub

    Private Function LineaActual() As Long
        ' Returns 0 when there is no budget or the main grid is closed. CargarTexto then shows an
        ' empty box.
        If pmt Is Nothing Or Not isOpen("frmGrid1") Then Return 0
        Return frmGrid1.id_linea_actual
    End Function

    ''' <summary>Saves a pending edit, then shows the notes of the current line.</summary>
    Public Sub CargarTexto()
        Try
            ' A pending edit of the previous line is saved first, because id_cargado and the box
            ' are cleared just below.
            GuardarTexto()
            cargando = True
            id_cargado = 0
            tbTexto.Text = ""
            Me.Text = "Observaciones"
            Dim id As Long = LineaActual()
            ' With no valid line, the box stays empty and the title shows no code. id_cargado
            ' remains 0.
            If id <= 0 OrElse Not pmt.ExistePartida(id) Then Exit Sub
            id_cargado = id
            tbTexto.Text = pmt.Partida(id).GetDataString("notas")
            ' The title shows the code of the line's child concept.
            Me.Text = "Observaciones: " & pmt.Concepto(pmt.Partida(id).GetDataLong("hijo")).GetDataCodigo
        Catch ex As Exception
            AddLog("frmNotes.CargarTexto: " & ex.Message)
        Finally
            ' Runs on an early exit or an error too, so the flag is never left set.
            cargando = False
        End Try
    End Sub

    Private Sub GuardarTexto()
        Try
            ' A trailing " *" in the title marks unsaved text. Without it, there is nothing to
            ' save.
            If Not Me.Text.EndsWith("*") Then Exit Sub
            ' The mark is removed before the line checks, so it is cleared even if the line no
            ' longer exists.
            Me.Text = Me.Text.Replace(" *", "")
            If id_cargado <= 0 OrElse Not pmt.ExistePartida(id_cargado) Then Exit Sub
            Dim pt As clsPartida = pmt.Partida(id_cargado)
            ' A write and a change record happen only when the text differs from the stored notes.
            If pt.GetDataString("notas") <> tbTexto.Text Then
                NuevoCambio("frmGrid1")
                pt.SetDataString("notas", tbTexto.Text)
                pmt.UpdateDataSet("Descomposiciones")
                ' frmAA's copy is updated only while the saved line is still the grid's current
                ' line.
                If id_cargado = LineaActual() Then frmAA.tbObservaciones.Text = tbTexto.Text
            End If
        Catch ex As Exception
            AddLog("frmNotes.GuardarTexto: " & ex.Message)
        End Try
    End Sub

    Private Sub tbTexto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbTexto.TextChanged
        If cargando Or id_cargado <= 0 Then Exit Sub
        If Not Me.Text.EndsWith("*") Then Me.Text &= " *"
    End Sub

    Public Sub Cortar()
        tbTexto.Cut()
    End Sub

    Public Sub Copiar()
        tbTexto.Copy()
    End Sub

    Public Sub Pegar()
        tbTexto.Paste()
    End Sub

    Public Sub VerSiguiente()
        Mover(1)
    End Sub

    Public Sub VerAnterior()
        Mover(-1)
    End Sub

    ''' <summary>Moves the main grid one data row and shows that line's notes.</summary>
    Private Sub Mover(ByVal salto As Integer)
        Try
            If Not isOpen("frmGrid1") Then Exit Sub
            Dim fila As Integer = frmGrid1.FlexGrid.Row + salto
            ' Data rows run from 2 to Count-2. A step past either end does nothing.
            If fila < 2 Or fila > frmGrid1.FlexGrid.Rows.Count - 2 Then Exit Sub
            ' Saving happens before id_linea_actual changes, so GuardarTexto still sees the old
            ' line as current and refreshes frmAA.
            GuardarTexto()
            frmGrid1.FlexGrid.Row = fila
            ' The idx column holds the line id. If it is not positive, id_linea_actual keeps its
            ' old value.
            Dim id As Long = TLng(CStr(frmGrid1.FlexGrid.GetData(fila, "idx")))
            If id > 0 Then frmGrid1.id_linea_actual = id
            CargarTexto()
            Me.Focus()
        Catch ex As Exception
            AddLog("frmNotes.Mover: " & ex.Message)
        End Try
    End Sub
End Class
