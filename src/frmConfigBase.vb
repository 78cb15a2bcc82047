''' <summary>
''' Base / Configure: the OtrosDatos of the price base (the one open for editing, else the source
''' base db_pmt): catalogue code, unit mask, parametric DLL and decimals, as frmConfigPMT does for
''' a budget.
''' </summary>
Public Class frmConfigBase
    ''' <summary>
    ''' The base chosen at load; btAceptar writes to this same object.
    ''' </summary>
    Private base As clsPMTv8

    Private Sub frmConfigBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The open budget is used only when it is a price base and the main grid is open; in
            ' every other case the source base db_pmt is edited.
            If pmt IsNot Nothing AndAlso pmt.esBasePrecios AndAlso isOpen("frmGrid1") Then
                base = pmt
            Else
                base = db_pmt
            End If
            ' A db_pmt carrying null_pmt's rutaOriginal counts as no base loaded.
            If base Is Nothing OrElse (base Is db_pmt AndAlso db_pmt.rutaOriginal = null_pmt.rutaOriginal) Then
                MessageBox.Show("No hay ninguna base de precios cargada.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
                Exit Sub
            End If
            lblTitulo.Text = base.titulo
            tbCodigoCatalogo.Text = base.GetOtrosDatos("codigo_catalogo", "")
            tbMascaraUnitarios.Text = base.GetOtrosDatos("mascara_unitarios", "")
            tbDLL.Text = base.GetOtrosDatos("descripParamDLL", "")
            ' The DUO and DRS defaults of 2 and 3 are the same ones frmConfigPMT uses.
            tbDUO.Text = base.GetOtrosDatos("DUO", "2")
            tbDRS.Text = base.GetOtrosDatos("DRS", "3")
        Catch ex As Exception
            AddLog("frmConfigBase.Load: " & ex.Message)
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
        End Try
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub btDLL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDLL.Click
        ofdDLL.Filter = "Librerías (*.dll)|*.dll"
        ' The dialog starts from the current path, and cancelling it keeps that path.
        ofdDLL.FileName = tbDLL.Text
        If ofdDLL.ShowDialog() = Windows.Forms.DialogResult.OK Then tbDLL.Text = ofdDLL.FileName
    End Sub

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Try
            ' Both decimal boxes must hold a number from 0 to 4; for example 5 or -1 stops the
            ' save with focus on that box.
            For Each tb As TextBox In New TextBox() {tbDUO, tbDRS}
                If Not IsNumeric(tb.Text) Then
                    MessageBox.Show("Debe introducir un valor numérico")
                    tb.Focus()
                    Exit Sub
                End If
                If CInt(tb.Text) > 4 Or CInt(tb.Text) < 0 Then
                    MessageBox.Show("El número máximo permitido de decimales es 4.")
                    tb.Focus()
                    Exit Sub
                End If
            Next
            ' An empty DLL path is accepted; a non-empty one must name an existing file.
            If tbDLL.Text <> "" AndAlso Not ExisteArchivo(tbDLL.Text) Then
                MessageBox.Show("No se encuentra el archivo " & tbDLL.Text, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' Nothing is written until every check has passed, so a rejected entry leaves all five
            ' values as they were.
            base.SetOtrosDatos("codigo_catalogo", tbCodigoCatalogo.Text)
            base.SetOtrosDatos("mascara_unitarios", tbMascaraUnitarios.Text)
            base.SetOtrosDatos("descripParamDLL", tbDLL.Text)
            base.SetOtrosDatos("DUO", tbDUO.Text)
            base.SetOtrosDatos("DRS", tbDRS.Text)
            ' No stored amounts are rounded here; pmt.CargarNumeroDecimales runs after the new
            ' values are saved, and only when the edited base is the open budget.
            If base Is pmt Then pmt.CargarNumeroDecimales()
            Me.Close()
        Catch ex As Exception
            AddLog("frmConfigBase.btAceptar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub
End Class
