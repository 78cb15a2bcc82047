''' <summary>
''' MDI editor of the long text (Conceptos.textolargo) of concept id_textolargo. It follows the
''' grid selection through CargarTexto; an edit puts "*" in the caption until it is saved.
''' </summary>
Public Class frmLongText
    ' Concept and budget whose text is shown: the edit is saved there even after
    ' id_textolargo has moved on.
    Private id_cargado As Long = 0
    Private pmt_texto As clsPMTv8
    Private cargando As Boolean = False

    Private Sub frmLongText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CargarTexto()
        Catch ex As Exception
            AddLog("frmLongText.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmLongText_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GuardarTexto()
    End Sub

    Private Sub frmLongText_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        GuardarTexto()
    End Sub

    ''' <summary>Saves a pending edit, then shows the text of id_textolargo.</summary>
    Public Sub CargarTexto()
        Try
            GuardarTexto()
            cargando = True
            ' The base window shows concepts of the source base, which are read only here.
            If frmMain.ActiveMdiChild IsNot Nothing AndAlso frmMain.ActiveMdiChild.Name = "frmViewBase" Then
                pmt_texto = db_pmt
            Else
                pmt_texto = pmt
            End If
            id_cargado = 0
            tbTexto.Text = ""
            Me.Text = "Texto de la partida"
            If pmt_texto Is Nothing Or id_textolargo <= 0 Then Exit Sub
            If Not pmt_texto.ExisteConcepto(id_textolargo) Then Exit Sub
            Dim c As clsConcepto = pmt_texto.Concepto(id_textolargo)
            id_cargado = id_textolargo
            tbTexto.Text = c.GetDataTextoLargo()
            tbTexto.ReadOnly = (pmt_texto Is db_pmt) And (db_pmt IsNot pmt)
            Me.Text = "Texto de la partida: " & c.GetDataCodigo
        Catch ex As Exception
            AddLog("frmLongText.CargarTexto: " & ex.Message)
        Finally
            cargando = False
        End Try
    End Sub

    Private Sub GuardarTexto()
        Try
            If Not Me.Text.EndsWith("*") Then Exit Sub
            Me.Text = Me.Text.Replace(" *", "")
            If id_cargado <= 0 Or pmt_texto Is Nothing Then Exit Sub
            Dim c As clsConcepto = pmt_texto.Concepto(id_cargado)
            If c.GetDataTextoLargo() <> tbTexto.Text Then
                NuevoCambio("frmGrid1")
                c.SetDataString("textolargo", tbTexto.Text)
                pmt_texto.UpdateDataSet("Conceptos")
                frmMain.ActualizarBarraEstado(c.GetDataCodigo, tbTexto.Text)
            End If
        Catch ex As Exception
            AddLog("frmLongText.GuardarTexto: " & ex.Message)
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

    ''' <summary>Moves the main grid one data row and shows that row's text.</summary>
    Private Sub Mover(ByVal salto As Integer)
        Try
            If Not isOpen("frmGrid1") Then Exit Sub
            Dim fila As Integer = frmGrid1.FlexGrid.Row + salto
            ' Rows 0-1 are headers and the last row is the blank entry row.
            If fila < 2 Or fila > frmGrid1.FlexGrid.Rows.Count - 2 Then Exit Sub
            GuardarTexto()
            frmGrid1.FlexGrid.Row = fila
            Dim id As Long = TLng(CStr(frmGrid1.FlexGrid.GetData(fila, "hijo")))
            If id > 0 Then id_textolargo = id
            CargarTexto()
            Me.Focus()
        Catch ex As Exception
            AddLog("frmLongText.Mover: " & ex.Message)
        End Try
    End Sub
End Class
