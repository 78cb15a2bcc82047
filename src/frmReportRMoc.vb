''' <summary>
''' Lets the user edit the four caption texts and the contract title of frmReportRM, filling the
''' fields from pmt and the parent when it opens and, when it closes, writing them back to the
''' parent's labels and to pmt while the parent is disabled in between.
''' </summary>
Public Class frmReportRMoc

    Private Sub frmReportRMoc_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Undoes the disabling done in Load, so the parent is locked only while this form is open.
        frmReportRM.Enabled = True
        frmReportRM.lblGG.Text = tbGG.Text
        frmReportRM.lblBI.Text = tbBI.Text
        frmReportRM.lblBaja.Text = tbBaja.Text
        frmReportRM.lblIVA.Text = tbIVA.Text
        frmReportRM.cbTituloContrata.Text = tbTitulo.Text


        ' Apostrophes become periods in the copies stored in pmt, while the parent's labels keep
        ' the typed text.
        pmt.UpdateOtrosDatos("textoGG", frmReportRM.lblGG.Text.Replace("'", "."))
        pmt.UpdateOtrosDatos("textoBI", frmReportRM.lblBI.Text.Replace("'", "."))
        pmt.UpdateOtrosDatos("textoBaja", frmReportRM.lblBaja.Text.Replace("'", "."))
        pmt.UpdateOtrosDatos("textoIVA", frmReportRM.lblIVA.Text.Replace("'", "."))
        pmt.UpdateOtrosDatos("titulo_contrata", frmReportRM.cbTituloContrata.Text.Replace("'", "."))
        pmt.UpdateOtrosDatos("textoIVA", frmReportRM.lblIVA.Text)


    End Sub

    Private Sub frmReportRMoc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form stays hidden while its fields are filled and is shown only at the end of Load.
        Me.Visible = False
        frmReportRM.Enabled = False
        tbGG.Text = pmt.GetOtrosDatos("textoGG", "Gastos generales")
        tbBI.Text = pmt.GetOtrosDatos("textoBI", "Beneficio industrial")
        tbBaja.Text = pmt.GetOtrosDatos("textoBaja", "Baja por adjudicación")
        tbIVA.Text = pmt.GetOtrosDatos("textoIVA", "IVA de contrata")
        ' Unlike the other four fields, the title is copied from the parent's combo box rather
        ' than read from pmt.
        tbTitulo.Text = frmReportRM.cbTituloContrata.Text

        Me.Show()

    End Sub
End Class
