''' <summary>
''' Form that updates the catalog for a wildcard code mask and, when the BC3 box is checked,
''' generates BC3 and HTML files for that mask. Loading calls DesactivarEntorno and FormClosed calls
''' ActivarEntorno, so every way of closing restores the environment.
''' </summary>
Public Class frmWeb

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        Dim i As Integer
        Dim codigo_catalogo As String


        Me.Enabled = False
        ' Uppercases the mask and converts wildcards, e.g. "d0?" becomes "D0_" and "d*" becomes
        ' "D%".
        Dim mascara As String = tbMascara.Text.ToUpper.Replace("*", "%").Replace("?", "_")
        codigo_catalogo = pmt.GetOtrosDatos("codigo_catalogo", "AAA")

        ' Only "SNU" passes False; any other code, including the default "AAA", passes True.
        If codigo_catalogo = "SNU" Then
            ActualizarCatalogo(codigo_catalogo, mascara, False)
        Else
            ActualizarCatalogo(codigo_catalogo, mascara, True)
        End If


        If cbBC3.Checked Then
            ' The exact mask "D%" becomes 50 runs, "D01%" through "D50%"; any other mask runs
            ' once.
            If mascara = "D%" Then
                For i = 1 To 50
                    GenerarArchivosBC3("D" & i.ToString("00") & "%")
                    GenerarArchivosHTML("D" & i.ToString("00") & "%")
                Next
            Else '// Enviar archivos BC3 con uno solo código
                GenerarArchivosBC3(mascara)
                GenerarArchivosHTML(mascara)

            End If

        End If


        MessageBox.Show("Finalizado", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Enabled = True

        ' An empty mask closes the form, which also triggers ActivarEntorno.
        If mascara = "" Then Me.Close()

    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub frmWeb_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ActivarEntorno()
    End Sub

    Private Sub frmWeb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MdiParent = frmMain
        DesactivarEntorno()

        ' BC3 output stays available only when the catalog code is "AAA" or unset.
        If pmt.GetOtrosDatos("codigo_catalogo", "AAA") <> "AAA" Then cbBC3.Enabled = False

        If pmt.esBasePrecios Then
            Dim objConcepto As clsConcepto
            ' Otherwise the last node of ruta_grid1 is a concept ID, and that concept's code plus
            ' "*" becomes the default mask.
            If ruta_grid1 <> "/" Then
                Dim hIDC As Long = CLng(GetLastNode(ruta_grid1))
                objConcepto = pmt.Concepto(hIDC)
                tbMascara.Text = objConcepto.GetDataCodigo & "*"
            End If

        End If
        Me.Show()

    End Sub


    Private Sub tsbCerrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCerrar.Click
        Me.Close()
    End Sub
End Class
