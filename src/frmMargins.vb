''' <summary>
''' Page margins (cm) of the current listing, numero_listado. They are stored in CfgImp as
''' margSup/margInf/margIzq/margDer plus the listing number, the keys that
''' frmReportViewer.ConfigurarMargenes reads, with the MARGEN_* lists as defaults.
''' </summary>
Public Class frmMargins

    ''' <summary>
    ''' Each of the four boxes reads a key named by the side plus the listing number, such as
    ''' "margSup3" for listing 3. When that key is missing, the entry of the matching MARGEN_* list
    ''' is used instead.
    ''' </summary>
    Private Sub frmMargins_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = "Márgenes del listado nº " & numero_listado
            tbSuperior.Text = GetSetting("NORNEDOR", "CfgImp", "margSup" & numero_listado, MargenDefecto(MARGEN_SUP))
            tbInferior.Text = GetSetting("NORNEDOR", "CfgImp", "margInf" & numero_listado, MargenDefecto(MARGEN_INF))
            tbIzquierdo.Text = GetSetting("NORNEDOR", "CfgImp", "margIzq" & numero_listado, MargenDefecto(MARGEN_IZQ))
            tbDerecho.Text = GetSetting("NORNEDOR", "CfgImp", "margDer" & numero_listado, MargenDefecto(MARGEN_DER))
        Catch ex As Exception
            AddLog("frmMargins.Load: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The entry of one MARGEN_* list for the current listing.
    ''' </summary>
    Private Function MargenDefecto(ByVal lista As String) As String
        ' Each MARGEN_* list holds one margin per listing, separated by spaces. numero_listado
        ' picks an entry counting from 0, so for a list "2 1.5 3" and listing 1 the result is
        ' "1.5". It must be a valid index into the list.
        Return Split(lista, " ")(numero_listado)
    End Function

    ''' <summary>
    ''' Only the boxes are reset to the defaults. Nothing is written until Aceptar.
    ''' </summary>
    Private Sub btRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRestaurar.Click
        tbSuperior.Text = MargenDefecto(MARGEN_SUP)
        tbInferior.Text = MargenDefecto(MARGEN_INF)
        tbIzquierdo.Text = MargenDefecto(MARGEN_IZQ)
        tbDerecho.Text = MargenDefecto(MARGEN_DER)
    End Sub

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        ' The boxes are checked in order, and the first invalid one gets focus. Nothing is saved
        ' until all four pass.
        For Each tb As TextBox In New TextBox() {tbSuperior, tbInferior, tbIzquierdo, tbDerecho}
            ' Both "." and "," are replaced by simbolo_decimal, so either separator passes
            ' IsNumeric. Negative values are refused, and zero is accepted.
            If Not IsNumeric(tb.Text.Replace(".", simbolo_decimal).Replace(",", simbolo_decimal)) OrElse TDec(tb.Text) < 0 Then
                MessageBox.Show("Compruebe que los márgenes introducidos son correctos.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                tb.Focus()
                Exit Sub
            End If
        Next
        ' The text is saved exactly as typed, without normalising the decimal separator.
        SaveSetting("NORNEDOR", "CfgImp", "margSup" & numero_listado, tbSuperior.Text)
        SaveSetting("NORNEDOR", "CfgImp", "margInf" & numero_listado, tbInferior.Text)
        SaveSetting("NORNEDOR", "CfgImp", "margIzq" & numero_listado, tbIzquierdo.Text)
        SaveSetting("NORNEDOR", "CfgImp", "margDer" & numero_listado, tbDerecho.Text)
        Me.Close()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub
End Class
