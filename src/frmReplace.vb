Imports System.Data.OleDb
Imports System.Text.RegularExpressions

''' <summary>
''' Edit / Replace: replaces a text in the short and/or long texts of every concept of the open
''' budget (the same controls as frmSpecialView's replace panel).
''' </summary>
Public Class frmReplace
    ' The separators modTools.ContienePalabraCompleta accepts around a whole word.
    Private Const SEPARADORES As String = " .,\@/¿?()<>[]-*:¡!&+;"""

    Private Sub frmReplace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The item order is the ambito that Reemplazar expects: 0 short text, 1 long text, 2 both.
        ' Index 2 is the default.
        cbbAmbito.Items.Clear()
        cbbAmbito.Items.Add("Resumen")
        cbbAmbito.Items.Add("Texto largo")
        cbbAmbito.Items.Add("Resumen y texto largo")
        cbbAmbito.SelectedIndex = 2
    End Sub

    Private Sub btCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCerrar.Click
        Me.Close()
    End Sub

    Private Sub btReemplazar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReemplazar.Click
        Try
            If tbBuscar.Text = "" Then
                MessageBox.Show("Introduzca el texto que desea reemplazar", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            frmMain.Cursor = Cursors.WaitCursor
            Dim n As Integer = Reemplazar(tbBuscar.Text, tbReemplazar.Text, cbbAmbito.SelectedIndex, cbPalabrasCompletas.Checked)
            frmMain.Cursor = Cursors.Default
            ' The grid is redrawn at its current cell so it shows the new texts.
            If isOpen("frmGrid1") Then frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
            MessageBox.Show("Se han modificado " & n & " conceptos.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmReplace.btReemplazar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces buscar by reemplazo in the concepts of pmt. ambito 0 = short text, 1 = long
    ''' text, 2 = both. Returns how many concepts changed.
    ''' </summary>
    Public Function Reemplazar(ByVal buscar As String, ByVal reemplazo As String, ByVal ambito As Integer, ByVal completas As Boolean) As Integer
        Dim total As Integer = 0
        ' The LIKE query only preselects concepts whose short or long text contains buscar,
        ' whatever the ambito or whole-word setting. ReemplazarTexto decides the real change, so
        ' the count returned can be lower than the number of rows found.
        Dim cmd As New OleDbCommand("SELECT idx FROM Conceptos WHERE [textocorto] LIKE ? OR [textolargo] LIKE ?", pmt.cnn)
        cmd.Parameters.AddWithValue("@textocorto", "%" & buscar & "%")
        cmd.Parameters.AddWithValue("@textolargo", "%" & buscar & "%")
        Dim da As New OleDbDataAdapter(cmd)
        Dim ds As New DataSet
        da.Fill(ds, "Conceptos")
        Dim dv As New DataView(ds.Tables("Conceptos"))
        ' When nothing matches, the method returns before the backup and before a change is
        ' recorded.
        If dv.Count = 0 Then Return 0

        ' The backup and NuevoCambio are done once, before the first concept is modified.
        BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, False)
        NuevoCambio("frmGrid1")
        For i As Integer = 0 To dv.Count - 1
            Dim c As clsConcepto = pmt.Concepto(CLng(dv(i)("idx")))
            Dim cambiado As Boolean = False
            ' Ambito 0 and 2 touch the short text; ambito 1 and 2 touch the long text.
            If ambito <> 1 Then
                Dim corto As String = c.GetDataTextoCorto()
                Dim nuevo As String = ReemplazarTexto(corto, buscar, reemplazo, completas)
                If nuevo <> corto Then
                    c.SetDataString("textocorto", nuevo)
                    cambiado = True
                End If
            End If
            If ambito <> 0 Then
                Dim largo As String = c.GetDataTextoLargo()
                Dim nuevo As String = ReemplazarTexto(largo, buscar, reemplazo, completas)
                If nuevo <> largo Then
                    c.SetDataString("textolargo", nuevo)
                    cambiado = True
                End If
            End If
            ' A concept is counted once even if both of its texts changed.
            If cambiado Then total += 1
        Next
        ' All the edits are written to the data set in one call after the loop.
        pmt.UpdateDataSet("Conceptos")
        Return total
    End Function

    Private Function ReemplazarTexto(ByVal texto As String, ByVal buscar As String, ByVal reemplazo As String, ByVal completas As Boolean) As String
        ' An empty or Nothing text returns "", so the caller's comparison finds no change.
        If texto Is Nothing OrElse texto = "" Then Return ""
        ' Without whole words this is a plain, case-sensitive replacement of every occurrence.
        If Not completas Then Return texto.Replace(buscar, reemplazo)
        ' Regex.Escape leaves "]" and "-" alone. Inside a character class an unescaped "-" would
        ' form a range, so both are escaped by hand.
        Dim sep As String = "[" & Regex.Escape(SEPARADORES).Replace("]", "\]").Replace("-", "\-") & "]"
        ' The lookarounds require the start, the end or a separator on each side without consuming
        ' it, and "$" is doubled so the replacement stays literal. With buscar "mm", "10 mm.(mmx)"
        ' changes only the first "mm".
        Return Regex.Replace(texto, "(?<=^|" & sep & ")" & Regex.Escape(buscar) & "(?=$|" & sep & ")", reemplazo.Replace("$", "$$"))
    End Function
End Class
