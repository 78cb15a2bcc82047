''' <summary>
''' Dialog that moves the budget on to the next certification. Load refreshes the data, disables the
''' surrounding environment, restores the saved copy-previous preference and sizes the form from the
''' current certification's finished flag; closing re-enables the environment. Accepting can first
''' copy the budget file to a numbered attachment, then increments the shared num_cert, closes the
''' grid windows and backs up the file. It then processes each top-level item's certification lines
''' and recalculates the budget. The two checkboxes are linked so that summarizing always forces
''' line numbering.
''' </summary>
Public Class frmNextCert

#Region "Evento Load"
    Private Sub frmNextCert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            UpdateDataSetPMT()

            DesactivarEntorno()

            ' With no stored setting the default is "SI", so the box starts checked.
            cbCopiaAnterior.Checked = (GetSetting("NORNEDOR", "Settings", "CopiaSigCert", "SI") = "SI")

            'Veo si finalizó la certificación para comprobar si generó la hoja resumen
            If num_cert > 0 Then
                ' The form is 50 pixels taller only when a certification exists and its finalizado
                ' flag is still "NO"; otherwise it is 250.
                If pmt.GetOtrosDatos("finalizado_cert_" & num_cert, "NO") = "NO" Then
                    Me.Height = 300
                Else
                    Me.Height = 250
                End If
            Else
                Me.Height = 250
            End If

        Catch ex As Exception
            ' Close is queued with BeginInvoke rather than called directly, so it runs after the
            ' Load handler has returned.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            AddLog("frmNextCert.Load: " & ex.Message)
        End Try

    End Sub
#End Region

#Region "Evento FormClosed"
    Private Sub frmNextCert_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close, including the error paths, so it always undoes the
        ' DesactivarEntorno call made in Load.
        ActivarEntorno()
    End Sub
#End Region

#Region "Botones"

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click

        Try

            Dim idx As Long
            Dim partida As clsPartida
            Dim desc As clsDescomposicion

            If cbCopiaAnterior.Checked Then
                ' The name uses num_cert before the increment below, so the copy keeps the
                ' previous certification; for num_cert 3 it ends in " - Certificación [3].pm7".
                Dim ruta As String = pmt.rutaAdjuntos & " - Certificación [" & CStr(num_cert) & "].pm7"
                EliminarArchivo(ruta)
                ' If the file still exists after deletion, the delete failed (the file is open),
                ' so the copy is skipped rather than overwritten.
                If Not ExisteArchivo(ruta) Then
                    CopiarArchivo(pmt.rutaPresupuesto, ruta)
                    MessageBox.Show("La certificación anterior ha quedado guardada en el archivo: " & vbNewLine & ruta, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("No se ha podido hacer copia de la certificación anterior porque el archivo ya existía y está abierto")
                End If
            End If

            If Not frmMain.mnuViewColsTipo.Checked Then
                frmMain.mnuViewColsTipo.Checked = True
                pmt.UpdateOtrosDatos("con_columnas_tipo", "SI")
                con_columnas_tipo = True
            End If

            ' The new number is stored in the budget data immediately, before any quantities are
            ' transformed.
            num_cert += 1

            pmt.SetOtrosDatos("numCert", num_cert.ToString)

            frmMain.mnuToolsNextCert.Enabled = False

            Me.Enabled = False
            If isOpen("frmGridM") Then
                frmGridM.Close()
            End If
            If isOpen("frmGridC") Then
                frmGridC.Close()
            End If
            If isOpen("frmGrid2") Then
                frmGrid2.Close()
            End If

            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()

            frmMain.txtInfo.Text = "Copiando certif. anterior..."

            BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, False)

            ' The flag is cleared for the bulk loop and set back only after the dialog closes.
            grabar_deshacer = False
            desc = pmt.Concepto(0).Descomposicion

            ' Each row of concept 0's decomposition view supplies an idx that selects the item to
            ' process.
            For i As Integer = 0 To desc.numeroHijos - 1
                idx = CLng(desc.data_view(i)("idx"))
                partida = pmt.Partida(idx)
                partida.TransformarCantidades("CT", "Copiar", "Reemplazar", False)
                ' Summarize takes precedence. Checking it also checks the numbering box, so the
                ' ElseIf numbers lines only when summarizing is off.
                If cbResumir.Checked Then
                    partida.ResumirLineasCertificacion()
                ElseIf cbAñadirNumero.Checked Then
                    partida.AñadirNumeroCertificacion()
                End If

                ' Each item's certification lines are written and the table is cleared before the
                ' next item, so rows never carry over between items.
                pmt.UpdateDataSet("LineasCertificacion")
                pmt.ClearDataSet("LineasCertificacion")
            Next


            frmMain.DesactivarBarraProgreso()
            pmt.SetProfundidad()
            frmMain.txtInfo.Text = "Actualizando importes..."
            frmMain.ActivarBarraProgreso()
            ' The budget is recalculated once, after all items are transformed, and then the main
            ' grid is redrawn at its current cell.
            pmt.ActualizarPresupuesto()
            frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
            Me.Enabled = True ' Mono doesn't close a disabled window
            Me.Close()
            grabar_deshacer = True
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' The + is evaluated before &, so after moving to certification 4 the menu reads
            ' "Siguiente certificación (5ª)".
            frmMain.mnuToolsNextCert.Text = "Siguiente certificación (" & num_cert + 1 & "ª)"
            ' Runs after ActualizarPresupuesto, so the stored value is the recalculated total.
            pmt.SetOtrosDatos("DED", pmt.totalTipo.ToString)
            frmGrid1.Focus()

        Catch ex As Exception
            ' Restores the cursor and progress bar and re-enables the form so that Close works,
            ' matching the success path.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            Me.Enabled = True
            Me.Close()
            AddLog("frmNextCert.btAceptar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try

    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub cbResumir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbResumir.Click

        ' Unchecking summarize only unlocks the numbering box; it leaves its checked state as it
        ' was.
        If cbResumir.Checked Then
            cbAñadirNumero.Checked = True
            cbAñadirNumero.Enabled = False
        Else
            cbAñadirNumero.Enabled = True
        End If

    End Sub

    Private Sub cbResumir_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbResumir.MouseEnter
        ToolTip1.Show("Si selecciona esta opción se creará una nueva" & Environment.NewLine & _
                      "línea por cada certificación donde intervenga" & Environment.NewLine & _
                      "la partida a tratar, reemplazando los detalles" & Environment.NewLine & _
                      "de las anteriores.", Me, 60, 160)
    End Sub

    Private Sub cbResumir_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbResumir.MouseLeave
        ToolTip1.Hide(Me)
    End Sub

    Private Sub cbAñadirNumero_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAñadirNumero.MouseEnter
        ToolTip1.Show("Si selecciona esta opción se añadirá una" & Environment.NewLine & _
                      "indicación en el texto de cada línea con el" & Environment.NewLine & _
                      "número de certificación que le corresponda.", Me, 60, 180)
    End Sub

    Private Sub cbAñadirNumero_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAñadirNumero.MouseLeave
        ToolTip1.Hide(Me)
    End Sub

#End Region

End Class
