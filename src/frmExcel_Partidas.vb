''' <summary>
''' Collects the spreadsheet cells holding each budget item's code, units, short text, long text,
''' measurement, price and amount, and keeps them in the application's "CfgXLS" settings between
''' runs. Load fills the boxes from the stored settings, and every close writes them back, as
''' Continue also does before checking them. Continue checks that each entry looks like a cell
''' reference and that at least one identifying field is filled. It then closes this form and opens
''' the next step, while Back returns to the chapters form.
''' </summary>
Public Class frmExcel_Partidas

    ''' <summary>
    ''' Closing stores the current cell texts through FormClosed before the chapters form is shown
    ''' again.
    ''' </summary>
    Private Sub btAtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAtras.Click
        Me.Close()
        frmExcel_Capitulos.Show()
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        'Pasamos todo a mayúsculas
        With Me
            ' The upper-cased text is written back into the boxes, so the checks below and the
            ' stored settings both use that same text.
            .tbCodigo.Text = .tbCodigo.Text.ToUpper
            .tbUnidades.Text = .tbUnidades.Text.ToUpper
            .tbTextoCorto.Text = .tbTextoCorto.Text.ToUpper
            .tbTextoLargo.Text = .tbTextoLargo.Text.ToUpper
            .tbMedicion.Text = .tbMedicion.Text.ToUpper
            .tbPrecio.Text = .tbPrecio.Text.ToUpper
            .tbImporte.Text = .tbImporte.Text.ToUpper
        End With

        'Guardamos los ajustes
        SaveSetting("NORNEDOR", "CfgXLS", "celda_codigo_partida", Me.tbCodigo.Text.ToUpper)
        ' The settings are stored before any check, so an entry that the checks below reject is
        ' still kept and reloaded on the next Load.
        SaveSetting("NORNEDOR", "CfgXLS", "celda_unidades_partida", Me.tbUnidades.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_textocorto_partida", Me.tbTextoCorto.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_textolargo_partida", Me.tbTextoLargo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_medicion_partida", Me.tbMedicion.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_precio_partida", Me.tbPrecio.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_importe_partida", Me.tbImporte.Text.ToUpper)

        'Si hay datos mal introducidos o incompletos salta un Error
        If Me.tbCodigo.Text.Length = 1 Or Me.tbUnidades.Text.Length = 1 Or _
            Me.tbTextoCorto.Text.Length = 1 Or Me.tbTextoLargo.Text.Length = 1 Or _
            Me.tbMedicion.Text.Length = 1 Or Me.tbPrecio.Text.Length = 1 Or _
            Me.tbImporte.Text.Length = 1 Then

            ' Reached when any box holds exactly one character, such as "B" with no row. An empty
            ' box has length 0 and passes this test, and "B7" (length 2) goes on to esValidaCelda.
            MessageBox.Show("Error en los datos introducidos, recuerde que las celdas tienen el formato" & vbCrLf & _
                            "(columna)(fila), por ejemplo: B7", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            'Comprobamos si los datos son correctos
            If esValidaCelda(tbCodigo.Text) = False Then
                ' Boxes are checked in order, and the first one esValidaCelda rejects ends the
                ' handler with the form still open. This handler shows no message of its own.
                Exit Sub
            End If
            If esValidaCelda(tbUnidades.Text) = False Then
                Exit Sub
            End If
            If esValidaCelda(tbTextoCorto.Text) = False Then
                Exit Sub
            End If
            If esValidaCelda(tbTextoLargo.Text) = False Then
                Exit Sub
            End If
            If esValidaCelda(tbMedicion.Text) = False Then
                Exit Sub
            End If
            If esValidaCelda(tbPrecio.Text) = False Then
                Exit Sub
            End If
            If esValidaCelda(tbImporte.Text) = False Then
                Exit Sub
            End If

            'Hay al menos uno de los 4 primeros datos a comprobar
            If Me.tbCodigo.Text = "" And Me.tbUnidades.Text = "" And Me.tbTextoCorto.Text = "" And Me.tbTextoLargo.Text = "" Then
                ' Only code, units, short text and long text count here. Measurement, price and
                ' amount may all be empty as long as one of those four is filled.
                MessageBox.Show("Debe aparecer al menos uno de los siguientes campos" & vbCrLf & _
                                "(codigo, uds, texto corto, texto largo) para poder asignar las partidas.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                'Si llega aquí es que todo esta correcto
                Me.Close()
                'miramos si el presupuesto tiene líneas de descomposición.
                If Me.cbTieneDP.Checked Then
                    ' The checkbox chooses the next step: the decomposition-lines form when
                    ' ticked, otherwise the measurements form. Me.Close has already fired
                    ' FormClosed, which stored the settings again.
                    frmExcel_DPs.Show()
                Else
                    frmExcel_Mediciones.Show()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on every close, so the cell texts are stored even when the user leaves without pressing
    ''' Continue.
    ''' </summary>
    Private Sub frmExcel_Partidas_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Guardamos los ajustes
        SaveSetting("NORNEDOR", "CfgXLS", "celda_codigo_partida", Me.tbCodigo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_unidades_partida", Me.tbUnidades.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_textocorto_partida", Me.tbTextoCorto.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_textolargo_partida", Me.tbTextoLargo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_medicion_partida", Me.tbMedicion.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_precio_partida", Me.tbPrecio.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_importe_partida", Me.tbImporte.Text.ToUpper)
    End Sub

    Private Sub frmExcel_Partidas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Shows the form as a child window of the main form.
        Me.MdiParent = My.Forms.frmMain

        'Cargamos los ajustes guardados
        Me.tbCodigo.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_codigo_partida", "")
        ' Each box falls back to an empty string when no setting has been stored yet.
        Me.tbUnidades.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_unidades_partida", "")
        Me.tbTextoCorto.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_textocorto_partida", "")
        Me.tbTextoLargo.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_textolargo_partida", "")
        Me.tbMedicion.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_medicion_partida", "")
        Me.tbPrecio.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_precio_partida", "")
        Me.tbImporte.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_importe_partida", "")
        ' The code box's text is selected so that typing replaces it.
        tbCodigo.SelectAll()
    End Sub

    Private Sub btEliminarDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminarDatos.Click
        'Borramos los datos
        With Me
            ' Only the boxes are cleared. The stored settings keep their old values until Continue
            ' or a close stores the empty texts.
            .tbCodigo.Text = ""
            .tbUnidades.Text = ""
            .tbTextoCorto.Text = ""
            .tbTextoLargo.Text = ""
            .tbMedicion.Text = ""
            .tbPrecio.Text = ""
            .tbImporte.Text = ""
        End With

    End Sub

    Private Sub tsbCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActivarEntorno()
        ' Closing fires FormClosed, so the cell texts are stored after ActivarEntorno has run.
        Me.Close()
    End Sub

End Class
